Imports System.Data.SqlClient
Public Class ConfirmDialog

    ''' <summary>
    ''' The caller reads this after the dialog closes. It stays False if the window is closed
    ''' without pressing either button.
    ''' </summary>
    Public Yes As Boolean = False

    Private Sub btnYes_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnYes.Click
        Yes = True
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNo.Click
        Yes = False
        Me.Close()
    End Sub
End Class
