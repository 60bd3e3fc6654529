Imports System.Data.SqlClient
Public Class CloseDialog

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button2.Click
        ' Shuts down the whole application, not just this dialog, so every other open window
        ' closes too.
        Application.Current.Shutdown()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button1.Click
        ' Closes only this dialog and leaves the application running.
        Me.Close()
    End Sub
End Class
