Imports Xunit

Public Class MKDCultureInfoTests
    <Fact>
    Public Sub DayFirstDatesAndTwentyFourHourTimes()
        Dim culture As New MKDCultureInfo
        Dim moment As New Date(2000, 12, 31, 23, 5, 9)

        Assert.Equal(moment.Date, Convert.ToDateTime("31.12.2000", culture))
        Assert.Equal("31.12.2000", moment.ToString("d", culture))
        ' The long date pattern is expected to carry the 24-hour time as well.
        Assert.Equal("31.12.2000 23:05", moment.ToString("D", culture))
        Assert.Equal("23:05", moment.ToString("t", culture))
        Assert.Equal("23:05:09", moment.ToString("T", culture))
        ' Parsing follows the day-first pattern, so this reads as month 31 and fails.
        Assert.Throws(Of FormatException)(Function() Convert.ToDateTime("12/31/2000", culture))
    End Sub
End Class
