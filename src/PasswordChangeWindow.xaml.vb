' Offers a password-change link, read from app settings and opened in Internet Explorer, plus a
' button that closes the window.
Imports System.Configuration
Imports System.Windows

Public Class PasswordChangeWindow
    Private Sub Hyperlink_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' A missing key yields Nothing, so ToString throws and the empty Catch ignores it.
            Dim url As String = ConfigurationManager.AppSettings.Item("changePasswordLink").ToString
            Process.Start("IExplore", url)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As RoutedEventArgs) Handles Button1.Click
        Close()
    End Sub
End Class
