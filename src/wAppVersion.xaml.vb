''' <summary>
''' The administrator's version window: shows both versions and records the client's version as
''' the system's.
''' </summary>
Public Class VersionCheckWindow
    Public verClient As String = ""
    Public verSystem As String = ""

    Public Sub New(ByVal callerWindow As Window, ByVal _verClient As String, ByVal _verSystem As String)
        ' This call is required by the designer.
        InitializeComponent()

        verClient = _verClient
        verSystem = _verSystem
    End Sub

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        MessageLabel.Content = "Верзијата на " & "NorbeVio" & " е " & verClient & ", а на " & "OFI системот" & " " & verSystem & "."
    End Sub

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnUpdate.Click
        ' The service's reply takes the label's place.
        MessageLabel.Content = MainWindow.proxy.UpdAppVersion(My.Application.Info.ProductName, verClient, MainWindow.originator)
    End Sub
End Class
