' Shows a dialog saying the client's version differs from the system version, with a link to the
' address in the OFIweb app setting. Clicking the link sets DialogResult to True and opens that
' address in Internet Explorer; the buttons close the dialog without that result.
Imports System.Windows
Imports System.Configuration

Public Class VersionMessageWindow
    Dim callerWindow As Window
    Private Sub btn_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        DialogResult = False
        Me.Close()
    End Sub
    Dim verClient As String = ""
    Dim verSystem As String = ""
    Dim downloadUrl As String = ""

    Public Sub New(ByVal callerWindow As Window, ByVal _verClient As String, ByVal _verSystem As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.callerWindow = callerWindow
        verClient = _verClient
        verSystem = _verSystem

    End Sub


    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' If the OFIweb setting is absent, Item returns Nothing and ToString throws.
        downloadUrl = ConfigurationManager.AppSettings.Item("OFIweb").ToString
        MessageLabel.Content = "Верзијата на " & "NorbeVio" & " (" & verClient & ") е РАЗЛИЧНА од последната верзија на " & "OFI системот" & " (" & verSystem & ")."
        DownloadLink.NavigateUri = New Uri(downloadUrl)
        Me.WindowStartupLocation = WindowStartupLocation.CenterScreen
    End Sub

    Private Sub Hyperlink_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs)
        ' When the window was opened with ShowDialog, setting DialogResult also closes it.
        DialogResult = True
        Process.Start("IExplore", downloadUrl)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
