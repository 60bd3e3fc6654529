Imports System.IO
Imports Xunit

Public Class dbGateTests
    Private ReadOnly gate As New dbGate("", "")

    <Fact>
    Public Sub USDateIsMonthFirstWithDots()
        Assert.Equal(New Date(2000, 12, 31), gate.GetUSDateTime("12.31.2000"))
        Assert.Null(gate.GetUSDateTime("  "))
        ' Blank input gives Nothing rather than an exception, yet a space before a real date is
        ' rejected, so the parse is exact and untrimmed.
        Assert.Throws(Of FormatException)(Function() gate.GetUSDateTime("31.12.2000"))
        Assert.Throws(Of FormatException)(Function() gate.GetUSDateTime(" 12.31.2000"))
    End Sub

    <Fact>
    Public Sub MKDDateIsDayFirst()
        Assert.Equal(New Date(2000, 12, 31), gate.GetMKDDateTime("31.12.2000"))
        Assert.Null(gate.GetMKDDateTime(""))
        ' Month 13 shows that the day-first reading is checked, not rolled over.
        Assert.Throws(Of FormatException)(Function() gate.GetMKDDateTime("31.13.2000"))
    End Sub

    <Fact>
    Public Sub FormatMKDDateTurnsInvariantIntoDayFirst()
        ' Input is the invariant month-first form, and its time is dropped. Here 31/12/2000 fails
        ' because month 31 does not exist.
        Assert.Equal("31.12.2000", gate.FormatMKDDateTime("12/31/2000 14:30"))
        Assert.Equal("", gate.FormatMKDDateTime(" "))
        Assert.Throws(Of FormatException)(Function() gate.FormatMKDDateTime("31/12/2000"))
    End Sub

    <Fact>
    Public Sub SigFileNameIsNowToTheSecond()
        Dim before As Date = Now.AddSeconds(-1)
        Dim name As String = gate.SigFileName

        ' The name is local time as yyyy-MM-dd-HHmmss, so it must parse back to no earlier than
        ' one second before the call.
        Assert.Matches("^\d{4}-\d{2}-\d{2}-\d{6}$", name)
        Dim stamp As Date = Date.ParseExact(name, "yyyy-MM-dd-HHmmss", Globalization.CultureInfo.InvariantCulture)
        Assert.InRange(stamp, before, Now)
    End Sub

    <Fact>
    Public Sub WriteSignedFileReplacesTheFile()
        Dim path As String = IO.Path.GetTempFileName()
        Try
            ' The old content is longer than the new, so a leftover tail would show the file was
            ' not truncated.
            File.WriteAllText(path, "<old>a longer text than the new one</old>")
            gate.WriteSignedFile("<xmlDataSet Id=""Data"">ДА</xmlDataSet>", path)

            Assert.Equal("<xmlDataSet Id=""Data"">ДА</xmlDataSet>", File.ReadAllText(path))
        Finally
            File.Delete(path)
        End Try
        ' A path under a file cannot exist, and the gate wraps the IOException in a plain
        ' Exception.
        Dim ex As Exception = Assert.Throws(Of Exception)(Sub() gate.WriteSignedFile("x", IO.Path.Combine(path, "missing", "file.xml")))
        Assert.IsAssignableFrom(Of IOException)(ex.InnerException)
    End Sub

    <Fact>
    Public Sub SettingsComeFromTheProgramsAppSettings()
        ' The tests run with the program's App.config, where an empty certificate name means
        ' the certificate picker.
        Assert.Equal("", gate.DefaultCertificate1)
        Assert.Throws(Of InvalidOperationException)(Function() gate.serverCert)
    End Sub
End Class
