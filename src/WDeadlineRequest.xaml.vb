' Lets the user file a deadline-extension request through the OFI service client and shows stored
' requests in two grids. On load the institution list is bound and both grids are filled. Confirm
' checks the date field and the institution choice, looks up an e-mail address, then submits
' through InsDLrequest and refreshes the grids. The grid handlers format the date column and
' colour the rows of the second grid.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Imports NorbeVio.MainWindow
Imports System.Globalization

Public Class DeadlineRequestWindow
    ''' <summary>
    ''' These four values are read once, when the window is created, so later changes to the
    ''' MainWindow values are not seen here.
    ''' </summary>
    Public pwd As String = NorbeVio.MainWindow.pwd
    Public uname As String = NorbeVio.MainWindow.uname
    Public domain As String = NorbeVio.MainWindow.domain
    Public prior As Byte = NorbeVio.MainWindow.prior
    Public ParamMenu As Int16
    Public IKODNBRM As String = ""
    Public NazivIKODNBRM As String = ""
    Public datum As Date

    ''' <summary>
    ''' A single client instance serves every service call made by this window.
    ''' </summary>
    Dim proxy As New OFIServiceReference.OFIServiceClient

    Public reportdata As New System.Data.DataSet()
    Public StatusMessage As String = ""
    ''' <summary>
    ''' Set to 1 only after the first grid fill in Window_Loaded has completed.
    ''' </summary>
    Public flag As Byte = 0

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        lboxInst.DataContext = instnaziv
        lboxInst.DisplayMemberPath = "nazivIKODNBRM"
        FillGrid()
        flag = 1
    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As RoutedEventArgs) Handles btnConfirm.Click
        ' When the date field has a validation error, nothing happens and the label keeps its
        ' previous text.
        If (Validation.GetErrors(txtDatumZa).Count = 0) Then
            lblContent.Content = ""
            If lboxInst.SelectedIndex = -1 Then
                lblContent.Content = "Одберете институција"
                lblContent.Foreground = Brushes.Red
                Exit Sub
            End If
            ' An empty address stops the submission and shows the message in the Else branch
            ' below.
            Dim e_mail As String = proxy.FindMail(originator, lboxInst.SelectedItem(0).ToString(), originator)
            If e_mail <> "" Then
                Dim result As String = Nothing
                Try
                    ' The date goes to the service as raw text, and an unselected permit-type list
                    ' sends -1.
                    result = proxy.InsDLrequest(lboxInst.SelectedItem(0).ToString(), "OFI1", txtDatumZa.Text, Convert.ToInt16(lboxViddozvola.SelectedIndex), txtZab.Text, UserDetail, e_mail, "OFIadmin@bank.example", "eOFI - Барање за продолжување на рок", "Испратено е ново барање за продолжување на рок од " + UserDetail + " .", originator)
                    ' The grids refresh before the service result is checked, so they update even
                    ' when the service returns error text. After a failed refresh of a stored
                    ' request, the service result below is still shown.
                    FillGrid()
                Catch ex As Exception
                    lblContent.Content = ex.Message
                    lblContent.Foreground = Brushes.Red
                    ' If InsDLrequest itself throws, result is still Nothing, so the exception
                    ' message stays on screen.
                    If result Is Nothing Then Exit Sub
                End Try

                ' The service signals success with empty text; any other text is shown as the
                ' error.
                If Len(result) < 1 Then
                    lblContent.Content = "Успешно поднесено барање"
                    lblContent.Foreground = Brushes.DarkGreen
                Else
                    lblContent.Content = result
                    lblContent.Foreground = Brushes.Red
                End If

            Else
                lblContent.Content = "За Вашиот сертификат не е дефинирана e-mail адреса во регистарот на известувачи. Контактирајте ги OFI администраторите"
                lblContent.Foreground = Brushes.Red
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only the date, the institution choice and the note are cleared; the permit type and the
    ''' status label stay as they are.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        txtDatumZa.Text = ""
        lboxInst.SelectedIndex = -1
        txtZab.Text = ""
    End Sub
    Private Sub FillGrid()
        ' SelDL runs twice per grid, once for the check and once for the binding. Mode 1 fills
        ' grid and mode 2 fills grid2, and a grid keeps its old data when no table comes back.
        If proxy.SelDL(1, prior, originator).Tables.Count > 0 Then

            grid.DataContext = proxy.SelDL(1, prior, originator).Tables(0)
        End If

        If proxy.SelDL(2, prior, originator).Tables.Count > 0 Then
            grid2.DataContext = proxy.SelDL(2, prior, originator).Tables(0)
        End If

    End Sub
    Private Sub grid2_LoadingRow(ByVal sender As Object, ByVal e As System.Windows.Controls.DataGridRowEventArgs) Handles grid2.LoadingRow
        If (Not (e.Row Is Nothing)) Then
            Dim rowview As DataRowView = e.Row.DataContext
            If (Not (e.Row.DataContext Is Nothing)) Then
                ' Only a value whose first character is "1" gives CadetBlue. "0", an empty value
                ' or DBNull (whose ToString is empty) gives IndianRed.
                If Strings.Left(rowview.Row(6).ToString, 1) = "1" Then
                    e.Row.Background = Brushes.CadetBlue
                Else
                    e.Row.Background = Brushes.IndianRed
                End If
            End If
        End If
    End Sub
    Private Sub grid_AutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs) Handles grid.AutoGeneratingColumn
        ' Only the column headed "датум" is formatted; under the en-US culture, for example, the
        ' format becomes "{0:M/d/yyyy}".
        If (e.Column.Header = "датум") Then
            Dim dataColumn As DataGridTextColumn = TryCast(e.Column, DataGridTextColumn)
            If (Not (dataColumn Is Nothing)) Then
                Dim dateFormat As String = DateTimeFormatInfo.CurrentInfo.ShortDatePattern
                dataColumn.Binding.StringFormat = "{0:" + dateFormat + "}"
            End If
        End If
    End Sub

    Private Sub grid2_AutoGeneratingColumn(sender As Object, e As DataGridAutoGeneratingColumnEventArgs) Handles grid2.AutoGeneratingColumn
        ' This matches the grid handler, so dates in both grids use the current culture's short
        ' date pattern.
        If (e.Column.Header = "датум") Then
            Dim dataColumn As DataGridTextColumn = TryCast(e.Column, DataGridTextColumn)
            If (Not (dataColumn Is Nothing)) Then
                Dim dateFormat As String = DateTimeFormatInfo.CurrentInfo.ShortDatePattern
                dataColumn.Binding.StringFormat = "{0:" + dateFormat + "}"
            End If
        End If
    End Sub
End Class
