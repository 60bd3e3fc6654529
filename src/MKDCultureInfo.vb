' Builds on the US English culture but replaces its date and time patterns with day-first dotted
' dates and 24-hour times.
Imports System.Globalization

Public Class MKDCultureInfo
    Inherits CultureInfo
    Public Sub New()
        MyBase.New("en-US")
        DateTimeFormat.ShortDatePattern = "dd.MM.yyyy"
        DateTimeFormat.LongDatePattern = "dd.MM.yyyy HH:mm"
        DateTimeFormat.ShortTimePattern = "HH:mm"
        DateTimeFormat.LongTimePattern = "HH:mm:ss"
    End Sub
End Class
