' Lets the user pick an institution and a date, and builds a report for it through reportOFI1.
' Window_Loaded fills the list from the OFI service when prior is 1, or from MainWindow.instnaziv
' otherwise. lboxInst_SelectionChanged stores the chosen code and name in IKODNBRM and
' NazivIKODNBRM. btnRpt_Click passes those values, the credentials copied from MainWindow and the
' parsed date to the report, so a selection must be made before the click. The click checks
' SelectedIndex and shows a red message when nothing is chosen.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media

Partial Public Class ReportsWindow
    Public prior As Byte = MainWindow.prior
    Dim ds As New DataSet
    Dim IKODNBRM, NazivIKODNBRM As String
    Public pwd As String = MainWindow.pwd
    Public uname As String = MainWindow.uname
    Public domain As String = MainWindow.domain

    Public paramMenu As Short

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        Dim proxy As New OFIServiceReference.OFIServiceClient
        If prior = 1 Then
            ' Using disposes the client right after SelInst, so every load creates its own client.
            Using proxy
                ds = proxy.SelInst(MainWindow.originator)
            End Using
            If ds.Tables.Count > 0 Then
                Me.lboxInst.DataContext = ds.Tables(0)
                Me.lboxInst.DisplayMemberPath = "назив"
            End If
        Else
            Me.lboxInst.DataContext = MainWindow.instnaziv
            Me.lboxInst.DisplayMemberPath = "nazivIKODNBRM"
        End If
    End Sub

    Private Sub lboxInst_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lboxInst.SelectionChanged
        IKODNBRM = lboxInst.SelectedItem(0)
        If prior = 1 Then
            NazivIKODNBRM = lboxInst.SelectedItem(1).ToString
        Else
            ' For the MainWindow list, Mid(..., 11) keeps the text from position 11 on. For
            ' example, "ABCDEFGHIJName" becomes "Name".
            NazivIKODNBRM = Mid(lboxInst.SelectedItem(1).ToString, 11)
        End If
    End Sub

    Private Sub btnRpt_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnRpt.Click
        If Validation.GetErrors(txtDatum).Count = 0 Then
            lblContent.Content = ""
            If lboxInst.SelectedIndex = -1 Then
                lblContent.Content = "Одберете институција"
                lblContent.Foreground = Brushes.Red
                Exit Sub
            End If

            ' Only paramMenu 0 builds a report. Any other value just clears the label.
            Select Case paramMenu
                Case 0 '"Терет на институции" 'кон трезор
                    ' The date text is parsed with MKDCultureInfo, so that culture's rules decide
                    ' how txtDatum must be written.
                    Dim report As New reportOFI1(uname, pwd, domain, Me.IKODNBRM, Me.NazivIKODNBRM, Convert.ToDateTime(Me.txtDatum.Text, New MKDCultureInfo))
                    report.CreateReport()
            End Select
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Button2.Click
        Me.Close()
    End Sub
End Class
