' Lists not-sent data or reports for MainWindow.originator, filtered by the txtDatum and txtRpt
' values. Each button first checks txtDatum for binding errors, clears the status label, then
' binds the grid to the first returned table.
Imports System.Windows
Imports System.Windows.Controls

Public Class NotSentWindow

    Public prior As Byte = MainWindow.prior
    '-----------------------------WCF--------------------------
    Dim proxy As New OFIServiceReference.OFIServiceClient
    Dim IKODNBRM As String
    Dim NazivIKODNBRM As String
    Dim uname As String = ""
    Dim pwd As String = ""
    Dim domain As String = ""
    Public paramMenu As Int16


    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        Dim ds As New DataSet

        If ds.Tables.Count > 0 Then

            ds = proxy.SelInst(MainWindow.originator)

        End If

    End Sub


    Private Sub btnData_Click(sender As Object, e As RoutedEventArgs) Handles btnData.Click

        ' If txtDatum has validation errors, no query runs and the grid keeps its earlier rows.
        If Validation.GetErrors(txtDatum).Count = 0 Then
            lblContent.Content = ""
            Dim lista As DataSet
            lista = proxy.ListNepreneseniPodatoci(txtDatum.Text, txtRpt.Text, MainWindow.originator)
            ResultsGrid.DataContext = lista.Tables(0)

        End If
    End Sub

    Private Sub btnReport_Click(sender As Object, e As RoutedEventArgs) Handles btnReport.Click
        ' Works the same way as btnData_Click, but asks the service for the reports list instead
        ' of the data list.
        If Validation.GetErrors(txtDatum).Count = 0 Then
            lblContent.Content = ""
            Dim lista As DataSet
            lista = proxy.ListNepreneseniIzvestai(txtDatum.Text, txtRpt.Text, MainWindow.originator)
            ResultsGrid.DataContext = lista.Tables(0)

        End If

    End Sub

End Class
