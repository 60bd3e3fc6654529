' Lets the user pick an institution and a date, then asks the OFI service for transfer rows and
' shows them in a grid with each row coloured. When prior is 1 the institution list comes from the
' service; otherwise it comes from MainWindow.instnaziv. The show button sends the selected row's
' first column together with the date text, the report text and MainWindow.originator. As the grid
' loads, each row is coloured by its fourth column.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class ReportOverviewWindow
    Public prior As Byte = MainWindow.prior
    ''' <summary>
    ''' One client is kept for the window's whole life and is shared by Window_Loaded and
    ''' btnShow_Click.
    ''' </summary>
    Dim proxy As New OFIServiceReference.OFIServiceClient
    Dim ds As DataSet
    Dim IKODNBRM, NazivIKODNBRM As String
    Dim pwd = MainWindow.pwd
    Dim uname = MainWindow.uname
    Dim domain = MainWindow.domain

    Public paramMenu As Short

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        If prior = 1 Then
            Me.ds = proxy.SelInst(MainWindow.originator)
            If ds.Tables.Count > 0 Then
                Me.lboxInst.DataContext = ds.Tables(0)
                Me.lboxInst.DisplayMemberPath = "назив"
            End If
        Else
            Me.lboxInst.DataContext = MainWindow.instnaziv
            Me.lboxInst.DisplayMemberPath = "nazivIKODNBRM"
        End If
    End Sub

    Private Sub btnShow_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnShow.Click
        ' The handler runs only when the date box has no validation errors. Otherwise the click
        ' does nothing and the grid keeps its previous rows.
        If Validation.GetErrors(txtDatum).Count = 0 Then
            Dim ds1 As DataSet
            If lboxInst.SelectedIndex = -1 Then
                Me.lblContent.Content = "Одберете институција"
                Me.lblContent.Foreground = Brushes.Red
                Exit Sub
            End If
            Me.lblContent.Content = ""
            ' Column 0 of the selected row is sent as the institution key.
            ds1 = proxy.InstReportTransfer(txtDatum.Text, lboxInst.SelectedItem(0), txtRpt.Text, MainWindow.originator)
            Me.grid.DataContext = ds1.Tables(0)
        End If
    End Sub

    Private Sub grid_LoadingRow(ByVal sender As Object, ByVal e As DataGridRowEventArgs) Handles grid.LoadingRow
        If Not e.Row Is Nothing Then
            Dim dr As DataRowView = CType(e.Row.DataContext, DataRowView)
            If Not e.Row.DataContext Is Nothing Then
                ' Column index 3 decides the colour. A value such as "012", which starts with "0",
                ' gives CadetBlue. Anything else, including an empty value, gives IndianRed.
                If Strings.Left(dr.Row(3).ToString, 1) = "0" Then
                    e.Row.Background = Brushes.CadetBlue
                Else
                    e.Row.Background = Brushes.IndianRed
                End If
            End If
        End If
    End Sub
End Class
