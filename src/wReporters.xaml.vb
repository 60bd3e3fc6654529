' Maintains institutions and their users through service calls: on load it fills cbSektor and dg,
' a dg selection copies that row into the edit fields, and the confirm and delete buttons send
' those fields back before reloading dg. Selecting an institution also loads its users into
' dgPerson, whose selection fills a second set of fields used by the user insert, update, delete
' and mail buttons. IKODNBRMtemp, DatOd and DatDo keep the key values of the last selected row, so
' an update can find the record after the fields are edited. flag and flag_dgPerson mute the
' selection handlers while a grid is rebound.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports System.Windows.Controls
Imports System.Windows.Media
Partial Public Class ReportersWindow
    Public pwd As String = MainWindow.pwd
    Public uname As String = MainWindow.uname
    Public domain As String = MainWindow.domain
    ''' <summary>
    ''' DatOd and DatDo hold columns 10 and 11 of the last dg selection as loaded, so later edits to
    ''' tbDatumOd and tbDatumDo do not change them.
    ''' </summary>
    Private DatOd, DatDo, PDatOd, PDatDo As String
    ''' <summary>
    ''' Column 0 of the last dg selection; an empty value makes RefreshGridPerson skip reloading
    ''' dgPerson, and Empty resets it.
    ''' </summary>
    Private IKODNBRMtemp As String = ""
    ''' <summary>
    ''' Set to MainWindow.originator on every dgPerson selection and passed to UpdUsers, InsUsers
    ''' and DelUsers.
    ''' </summary>
    Private Id As String = ""
    ''' <summary>
    ''' A separate client for user calls and mail; institution calls go through MainWindow.proxy.
    ''' </summary>
    Private proxy As New OFIServiceReference.OFIServiceClient
    ''' <summary>
    ''' RefreshGrid sets this to 1 while it rebinds dg, and dg_SelectionChanged only copies fields
    ''' while it is 0.
    ''' </summary>
    Public flag As Byte = 0
    Public flag_dgPerson As Byte = 0
    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        ' Items show their "opis" column; btnConfirm's insert branch reads the "kod" column of the
        ' selected item.
        cbSektor.DataContext = MainWindow.proxy.ListSectors(MainWindow.originator)
        cbSektor.DisplayMemberPath = "opis"

        Dim dat As DataSet
        dat = MainWindow.proxy.SelInst(MainWindow.originator)
        ' dg is bound only when SelInst returns at least one table.
        If dat.Tables.Count > 0 Then
            dg.DataContext = dat.Tables(0)
        End If

    End Sub

    Private Sub tbDrustvoUprav_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbDrustvoUprav.LostFocus
        tbDrustvoUpravNaziv.Text = MainWindow.proxy.MatBrDetail(tbDrustvoUprav.Text, MainWindow.originator)
    End Sub

    Private Sub tbIzvestuvac_LostFocus(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles tbIzvestuvac.LostFocus
        ' The number is also copied to tbPIzvestuvac for user calls, and users are reloaded
        ' because RefreshGridPerson filters by tbIzvestuvac.Text.
        tbIzvestuvacNaziv.Text = MainWindow.proxy.MatBrDetail(tbIzvestuvac.Text, MainWindow.originator)
        tbPIzvestuvac.Text = tbIzvestuvac.Text
        RefreshGridPerson()
    End Sub

    Private Sub btnConfirm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnConfirm.Click
        ' With a validation error on tbEMail, tbDatumDo or tbDatumOd the click does nothing and
        ' shows no message.
        If Validation.GetErrors(tbEMail).Count = 0 And Validation.GetErrors(tbDatumDo).Count = 0 And Validation.GetErrors(tbDatumOd).Count = 0 Then
            lblContent.Content = ""
            ' A filled tbIKODNBRM means an existing row is edited, so UpdInst is called; an empty
            ' one means a new institution, so InsInst is called with a sector code instead.
            If Len(tbIKODNBRM.Text) > 0 Then
                ' Besides the edited fields, the values loaded from the selected row are passed:
                ' IKODNBRMtemp, column 8 and DatOd/DatDo. This lets the server find the record
                ' even when ИКОД, reporter or dates were changed in the form. An institution row
                ' must still be selected.
                MainWindow.proxy.UpdInst(tbIKODNBRM.Text, tbMatBrOFI.Text, tbNaziv.Text, tbAdresa.Text, tbKonLice.Text, tbEMail.Text, tbTel.Text, tbDrustvoUprav.Text, tbIzvestuvac.Text, tbDatumOd.Text, tbDatumDo.Text, IKODNBRMtemp, dg.SelectedItem(8).ToString, DatOd, DatDo, MainWindow.originator)
            Else
                ' The sector code comes from cbSektor's selected item, so a sector must be chosen
                ' before inserting.
                MainWindow.proxy.InsInst(cbSektor.SelectedItem("kod").ToString, tbMatBrOFI.Text, tbNaziv.Text, tbAdresa.Text, tbKonLice.Text, tbEMail.Text, tbTel.Text, tbDrustvoUprav.Text, tbIzvestuvac.Text, tbDatumOd.Text, tbDatumDo.Text, MainWindow.originator)
            End If
            RefreshGrid()
        End If
    End Sub
    Private Sub btnDel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDel.Click
        Dim w As New ConfirmDialog
        w.ShowDialog()
        If w.Yes = True Then
            If Validation.GetErrors(tbEMail).Count = 0 And Validation.GetErrors(tbDatumDo).Count = 0 And Validation.GetErrors(tbDatumOd).Count = 0 Then
                lblContent.Content = ""
                ' The delete key is read from the form fields rather than from IKODNBRMtemp, DatOd
                ' and DatDo, so editing those fields first changes which record is targeted.
                MainWindow.proxy.DelInst(tbIKODNBRM.Text, tbIzvestuvac.Text, tbDatumOd.Text, tbDatumDo.Text, MainWindow.originator)
                RefreshGrid()
                RefreshGridPerson()
                ' Empty runs after both reloads and clears IKODNBRMtemp, so dgPerson is not
                ' reloaded again until a new row is selected.
                Empty()
            End If
        End If
    End Sub

    Private Sub dg_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles dg.SelectionChanged
        If flag = 0 Then
            ' Column map: 0 key, 1 to 6 text fields, 7 and 9 names for columns 6 and 8, 8
            ' tbIzvestuvac, 10 and 11 dates, 12 tbMatBrOFI.
            tbIKODNBRM.Text = dg.SelectedItem(0).ToString
            IKODNBRMtemp = dg.SelectedItem(0).ToString
            tbNaziv.Text = dg.SelectedItem(1).ToString
            tbAdresa.Text = dg.SelectedItem(2).ToString
            tbKonLice.Text = dg.SelectedItem(3).ToString
            tbEMail.Text = dg.SelectedItem(4).ToString
            tbTel.Text = dg.SelectedItem(5).ToString
            tbDrustvoUprav.Text = dg.SelectedItem(6).ToString
            tbIzvestuvac.Text = dg.SelectedItem(8).ToString
            tbDatumOd.Text = dg.SelectedItem(10).ToString
            tbDatumDo.Text = dg.SelectedItem(11).ToString
            tbMatBrOFI.Text = dg.SelectedItem(12).ToString
            tbDrustvoUpravNaziv.Text = dg.SelectedItem(7).ToString
            tbIzvestuvacNaziv.Text = dg.SelectedItem(9).ToString
            ' The sector is found from the first 7 characters of column 0; a key "ABCDEFG12" looks
            ' up "ABCDEFG", and a shorter key is passed whole.
            cbSektor.Text = (Findsektor(Strings.Left(dg.SelectedItem(0).ToString, 7)))
            tbPIzvestuvac.Text = dg.SelectedItem(8).ToString
            DatOd = dg.SelectedItem(10).ToString
            DatDo = dg.SelectedItem(11).ToString
            RefreshGridPerson()
        End If
    End Sub
    Public Sub RefreshGrid()
        ' Setting DataContext can raise SelectionChanged; raising flag first stops the handler
        ' from copying SelectedItem while dg is rebound.
        flag = 1
        dg.DataContext = MainWindow.proxy.SelInst(MainWindow.originator).Tables(0)
        flag = 0
    End Sub

    Public Function Findsektor(ByVal kod As String) As String
        ' The first argument is always empty; only kod and originator vary.
        Return MainWindow.proxy.FindSektor("", kod, MainWindow.originator)
    End Function

    Private Sub btnPConfirm_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPConfirm.Click
        lblContent.Content = ""
        ' A status must be chosen first, or only the message is shown.
        If (rbNo.IsChecked = False And rbYes.IsChecked = False) Then
            lblContent.Content = "Мора да одберете статус на барањето пред да биде внесено"
        Else
            ' CheckExistUser picks update or insert; status 1 means rbYes and 2 rbNo, passed
            ' second to UpdUsers but last to InsUsers.
            If proxy.CheckExistUser(IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, MainWindow.originator) = True Then
                If rbYes.IsChecked = True Then : proxy.UpdUsers(tbPtel.Text, 1, IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, Id)
                ElseIf rbNo.IsChecked = True Then : proxy.UpdUsers(tbPtel.Text, 2, IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, Id)
                End If
            Else
                If rbYes.IsChecked = True Then : proxy.InsUsers(IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, tbPtel.Text, Id, 1)
                ElseIf rbNo.IsChecked = True Then : proxy.InsUsers(IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, tbPtel.Text, Id, 2)
                End If
            End If
            RefreshGridPerson()
        End If

    End Sub

    Private Sub btnPDelete_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPDelete.Click
        Dim w As New ConfirmDialog
        w.ShowDialog()
        If w.Yes = True Then
            lblContent.Content = ""
            ' The user is deleted by IKODNBRMtemp, tbPIzvestuvac, tbPUsername and Id, and EMptyP
            ' then clears the user fields.
            proxy.DelUsers(IKODNBRMtemp, tbPIzvestuvac.Text, tbPUsername.Text, Id)
            RefreshGridPerson()
            EMptyP()
        End If

    End Sub
    Public Sub RefreshGridPerson()
        flag_dgPerson = 1
        ' Skips reloading when no institution is selected; the filter uses tbIzvestuvac.Text, not
        ' tbPIzvestuvac.
        If IKODNBRMtemp <> "" Then
            dgPerson.DataContext = proxy.SelUsers(IKODNBRMtemp, tbIzvestuvac.Text, MainWindow.originator).Tables(0)
            ' Makes dgPerson re-read its items from the newly bound table.
            dgPerson.Items.Refresh()
        End If
        flag_dgPerson = 0
    End Sub

    Private Sub dgPerson_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles dgPerson.SelectionChanged
        If flag_dgPerson = 0 Then
            ' Column map: 1 tbPLice, 2 tbPemail, 3 tbPtel, 4 tbPUsername; dgPerson_LoadingRow
            ' colours by column 6.
            tbPLice.Text = dgPerson.SelectedItem(1).ToString
            tbPUsername.Text = dgPerson.SelectedItem(4).ToString
            tbPemail.Text = dgPerson.SelectedItem(2).ToString
            tbPtel.Text = dgPerson.SelectedItem(3).ToString
            Id = MainWindow.originator
        End If
    End Sub

    Private Sub btnEMail_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEMail.Click
        Dim rez As String
        lblContent.Content = ""
        Dim mailSign As String = vbCrLf + vbCrLf + vbCrLf + "Со почит," + vbCrLf + "Дирекција за статистика" + vbCrLf + "Примерна Институција"
        ' The message is built from the current text of tbNaziv, tbIKODNBRM and tbEMail, not from
        ' saved values.
        rez = proxy.SendOnlyMail("OFiadmin@ofi-reports.example", tbEMail.Text, "eOFI - Доделување ИКОД ", "Почитувани, " + vbCrLf + "Ве известуваме дека на Вашата институција (" + tbNaziv.Text + ") и е доделен " + vbCrLf + tbIKODNBRM.Text + " како ИКОД за работа во eOFI системот." + vbCrLf + "Истиот се користи за идентификација на корисниците од Вашата институција во eOFI системот." + vbCrLf + "За повеќе информации можете да се обратите кај администраторите на eOFI." + mailSign, MainWindow.originator)
        ' A result longer than one character is shown in red as an error; an empty or
        ' one-character result counts as success.
        If Len(rez) > 1 Then
            lblContent.Content = (rez)
            lblContent.Foreground = Brushes.Red
        Else
            lblContent.Content = ("Успешно испратен e-mail")
            lblContent.Foreground = Brushes.DarkGreen
        End If
    End Sub

    Private Sub btnPCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnPCancel.Click
        EMptyP()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnCancel.Click
        Empty()
    End Sub
    ''' <summary>
    ''' Clears the institution fields, IKODNBRMtemp and the sector choice; tbMatBrOFI,
    ''' tbPIzvestuvac, DatOd and DatDo keep their values.
    ''' </summary>
    Public Sub Empty()
        tbIKODNBRM.Text = ""
        tbNaziv.Text = ""
        tbAdresa.Text = ""
        tbKonLice.Text = ""
        tbEMail.Text = ""
        tbTel.Text = ""
        tbDrustvoUprav.Text = ""
        tbIzvestuvac.Text = ""
        tbDatumOd.Text = ""
        tbDatumDo.Text = ""
        IKODNBRMtemp = ""
        tbDrustvoUpravNaziv.Text = ""
        tbIzvestuvacNaziv.Text = ""
        cbSektor.SelectedIndex = -1
    End Sub
    ''' <summary>
    ''' Clears only the user text fields; the radio buttons and Id keep their state.
    ''' </summary>
    Public Sub EMptyP()
        tbPLice.Text = ""
        tbPUsername.Text = ""
        tbPemail.Text = ""
        tbPtel.Text = ""
    End Sub

    Private Sub dgPerson_LoadingRow(ByVal sender As System.Object, ByVal e As System.Windows.Controls.DataGridRowEventArgs) Handles dgPerson.LoadingRow
        If (e.Row IsNot Nothing) Then
            ' The row's DataContext is a DataRowView from the table bound in RefreshGridPerson.
            Dim row As DataRowView = e.Row.DataContext
            If (e.Row.DataContext IsNot Nothing) Then
                ' Column 6 sets the colour: text starting "0" is CadetBlue, text starting "-1" is
                ' IndianRed, and anything else, such as "1", keeps the default.
                If (Strings.Left(row.Row(6).ToString(), 1) = "0") Then
                    e.Row.Background = Brushes.CadetBlue
                ElseIf (Strings.Left(row.Row(6).ToString(), 2) = "-1") Then
                    e.Row.Background = Brushes.IndianRed
                End If
            End If
        End If
    End Sub

    Private Sub btnNotAnswered_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnNotAnswered.Click
        ' Opens a new non-modal wNotAnswered on every click.
        Dim w As New wNotAnswered
        w.Show()
    End Sub

    Private Sub btnEMailuser_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnEMailuser.Click
        Dim rez As String
        Dim mailSign As String = vbCrLf + vbCrLf + vbCrLf + "Со почит," + vbCrLf + "Дирекција за статистика" + vbCrLf + "Примерна Институција"
        lblContent.Content = ""
        ' The mail text follows rbYes or rbNo; with neither chosen, rez gets a local message,
        ' which the length check below shows in red.
        If rbYes.IsChecked = True Then
            rez = proxy.SendOnlyMail("OFiadmin@ofi-reports.example", tbPemail.Text, "eOFI - Доделување пристап до eOFI ", "Почитувани, " + vbCrLf + "Ве известуваме дека за корисник " + vbCrLf + tbPLice.Text + " е доделен пристап за работа во eOFI системот." + mailSign, MainWindow.originator)
        ElseIf rbNo.IsChecked = True Then
            rez = proxy.SendOnlyMail("OFiadmin@ofi-reports.example", tbPemail.Text, "eOFI - Доделување пристап до eOFI ", "Почитувани, " + vbCrLf + "Ве известуваме дека за корисник " + vbCrLf + tbPLice.Text + " не е доделен пристап за работа во eOFI системот." + vbCrLf + "За повеќе информации можете да се обратите кај администраторите на eOFI." + mailSign, MainWindow.originator)
        Else
            rez = ("Немате избрано одговор на барањето")
        End If
        If Len(rez) > 1 Then
            lblContent.Content = (rez)
            lblContent.Foreground = Brushes.Red
        Else
            lblContent.Content = ("Успешно испратен e-mail")
            lblContent.Foreground = Brushes.DarkGreen
        End If

    End Sub

    Private Sub btnDanocni_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnDanocni.Click
        ' Opens a new non-modal TaxSearchWindow on every click.
        Dim w As New TaxSearchWindow
        w.Show()
    End Sub

End Class
