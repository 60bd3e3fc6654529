' Shows two grids of deadline-extension requests fetched from the OFI service and lets a user
' answer the selected one. Window_Loaded calls FillGrid, which asks SelDL for list 1 and list 2
' and binds the first table of each result to grid and grid2. Selecting a row in grid copies its
' columns into the text boxes. btnOK_Click reads those boxes back, builds the reply e-mail text
' and sends everything through UpdDLrequest before refreshing both grids. The decision comes from
' the index chosen in lboxStat.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports NorbeVio.OFIServiceReference
Imports System.Data

Public Class DeadlineReplyWindow : Inherits System.Windows.Window

    ''' <summary>
    ''' These four values are copied from MainWindow's shared fields when the window is constructed,
    ''' so later reassignments on MainWindow are not seen here.
    ''' </summary>
    Public pwd As String = MainWindow.pwd
    Public uname As String = MainWindow.uname
    Public domain As String = MainWindow.domain
    Public prior As Byte = MainWindow.prior

    Public ParamMenu As Int16
    Public IKODNBRM As String = ""
    Public NazivIKODNBRM As String = ""
    Public datum As Date

    Private proxy As New OFIServiceClient

    Public reportdata As New DataSet
    Public Message As String = ""
    ''' <summary>
    ''' Set to 1 once the first FillGrid in Window_Loaded has run.
    ''' </summary>
    Public flag As Byte = 0

    Private row As DataRowView

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        FillGrid()
        flag = 1
    End Sub

    Private Sub FillGrid()

        Dim ds As DataSet
        Dim ds2 As DataSet
        If flag = 0 Then
        End If
        ' SelDL mode 1 feeds grid and mode 2 feeds grid2. A result with no tables leaves that
        ' grid's previous binding in place.
        ds = proxy.SelDL(1, prior, MainWindow.originator)
        If ds.Tables.Count > 0 Then
            grid.DataContext = ds.Tables(0)
        End If

        ds2 = proxy.SelDL(2, prior, MainWindow.originator)
        If ds2.Tables.Count > 0 Then
            grid2.DataContext = ds2.Tables(0)
        End If

    End Sub

    Private Sub grid_SelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles grid.SelectionChanged
        ' When nothing is selected, rowSelect is Nothing and the resulting exception is caught and
        ' ignored, so the text boxes keep the last row's values. Column 6 is not copied; columns 0
        ' to 5 and 7 to 9 map to the boxes in order.
        Dim rowSelect As DataRowView = grid.SelectedItem
        Try
            txtIKODNBRM.Text = rowSelect.Row.Item(0).ToString
            txtRpt.Text = rowSelect.Row.Item(1).ToString
            txtDatum.Text = rowSelect.Row.Item(2).ToString
            txtDatumBaranje.Text = rowSelect.Row.Item(3).ToString
            txtVidDozvola.Text = rowSelect.Row.Item(4).ToString
            txtDatumDozvolaDo.Text = rowSelect.Row.Item(5).ToString
            txtZabeleska.Text = rowSelect.Row.Item(7).ToString
            tbZabNORVANIA.Text = rowSelect.Row.Item(8).ToString
            txtBaratel.Text = rowSelect.Row.Item(9).ToString

        Catch ex As Exception
        End Try
    End Sub
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnOK.Click
        Dim result, recipient, mailsave, mailSign, dozvola As String
        ' If the date box reports any validation error, the click does nothing and lblContent is
        ' left unchanged.
        If Controls.Validation.GetErrors(txtDatumDozvolaDo).Count = 0 Then

            Me.lblContent.Content = ""

            dozvola = ""
            ' Index 0 builds the rejection wording from the note in tbZabNORVANIA, and index 1
            ' builds the approval wording from the end date. With no selection (index -1) the user
            ' is asked to choose and nothing is sent. The same index is passed to UpdDLrequest as
            ' the decision.
            If lboxStat.SelectedIndex = 0 Then
                dozvola = "не е одобрено поради " + tbZabNORVANIA.Text + " ."
            ElseIf lboxStat.SelectedIndex = 1 Then
                dozvola = "е одобрено до " + txtDatumDozvolaDo.Text + "."
            Else
                lblContent.Content = "Одберете одлука"
                lblContent.Foreground = Brushes.Red
                Exit Sub
            End If


            mailSign = vbCrLf + vbCrLf + vbCrLf & "Со почит," & vbCrLf & "Дирекција за статистика" & vbCrLf & "Централна финансиска институција"

            ' InStr is 1-based while Substring is 0-based, so Substring(separatorPos + 1) starts
            ' just after the two-character separator. For "ab<>xy", InStr gives 3 and Substring(4)
            ' gives "xy". Without a separator the recipient stays empty and nothing is sent.
            Dim separatorPos As Integer = InStr(txtBaratel.Text, "<>")
            If separatorPos > 0 Then
                recipient = txtBaratel.Text.Substring(separatorPos + 1)
            Else
                recipient = ""
            End If

            If recipient <> "" Then
                mailsave = "Почитувани, " & vbCrLf & "Во врска со Вашето барање од  " + txtDatumBaranje.Text + ", поднесено од корисникот " + txtBaratel.Text + ", Ве известуваме дека истото " + dozvola + vbCrLf & "За повеќе информации можете да се обратите кај администраторите на eOFI." + mailSign
                ' The permission type is the first character of txtVidDozvola, so "2 ..." sends 2.
                ' A non-numeric first character makes Convert.ToInt16 throw.
                result = proxy.UpdDLrequest(txtIKODNBRM.Text, txtRpt.Text, txtDatum.Text, txtDatumBaranje.Text, System.Convert.ToInt16(Strings.Left(txtVidDozvola.Text, 1)), txtDatumDozvolaDo.Text, lboxStat.SelectedIndex, MainWindow.UserDetail, "OFIadmin@reports.example", recipient, "eOFI - Одговор на барањето за продолжување на рок од " + txtDatumBaranje.Text, mailsave, tbZabNORVANIA.Text, MainWindow.originator)
                FillGrid()
                ' An empty string from the service means success. Any other text is shown in red
                ' as the message.
                If Len(result) < 1 Then
                    lblContent.Content = "Успешен одговор"
                    lblContent.Foreground = Brushes.DarkGreen
                Else
                    lblContent.Content = result
                    lblContent.Foreground = Brushes.Red
                End If

            Else
                lblContent.Content = "Не постои e-mail адреса за барателот"
                lblContent.Foreground = Brushes.Red

            End If
        End If
    End Sub

    Private Sub grid2_LoadingRow(ByVal sender As System.Object, ByVal e As System.Windows.Controls.DataGridRowEventArgs) Handles grid2.LoadingRow
        If Not e.Row Is Nothing Then
            Dim rowSelect As DataRowView = e.Row.DataContext
            If Not e.Row.DataContext Is Nothing Then
                ' Rows whose column 6 starts with "1" get one background colour, and every other
                ' row gets the other.
                If Strings.Left(rowSelect.Row.Item(6).ToString, 1) = "1" Then
                    e.Row.Background = Brushes.CadetBlue
                Else
                    e.Row.Background = Brushes.IndianRed
                End If

            End If
        End If
    End Sub

    Private Sub grid_AutoGeneratingColumn(ByVal sender As Object, ByVal e As System.Windows.Controls.DataGridAutoGeneratingColumnEventArgs) Handles grid.AutoGeneratingColumn
        If e.Column.Header = "датум" Then
            Dim dataColumn = TryCast(e.Column, DataGridTextColumn)
            If Not dataColumn Is Nothing Then
                Dim dateFormat As String = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
                dataColumn.Binding.StringFormat = "{0:" & dateFormat & "}"
            End If
        Else
        End If
    End Sub

    Private Sub grid2_AutoGeneratingColumn(ByVal sender As Object, ByVal e As System.Windows.Controls.DataGridAutoGeneratingColumnEventArgs) Handles grid2.AutoGeneratingColumn
        If e.Column.Header = "датум" Then
            Dim dataColumn = TryCast(e.Column, DataGridTextColumn)
            If Not dataColumn Is Nothing Then
                Dim dateFormat As String = Globalization.DateTimeFormatInfo.CurrentInfo.ShortDatePattern
                dataColumn.Binding.StringFormat = "{0:" & dateFormat & "}"
            End If
        Else
        End If
    End Sub
End Class
