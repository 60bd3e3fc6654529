Imports System.Data
Imports System.Data.SqlClient

Partial Public Class TaxSearchWindow

    ''' <summary>
    ''' Copied from MainWindow.prior once, when the window is created, so later changes there are
    ''' not seen here.
    ''' </summary>
    Public prior As Byte = MainWindow.prior
    Dim proxy As New OFIServiceReference.OFIServiceClient
    Dim IKODNBRM As String
    Dim NazivIKODNBRM As String

    Dim uname As String = ""
    Dim pwd As String = ""
    Dim domain As String = ""
    Public paramMenu As Short

    Private Sub Window_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
    End Sub

    Private Sub btnSearch_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnSearch.Click
        Dim SqlStatement As String = "SELECT Danocen_br AS ДаноченБрој, Poln_naziv_DO AS ПолнНазив,Skr_naziv_DO AS СкратенНазив, MatBr_stat AS МатиченБрој,Dejnost_sifra_EKD AS ШифраДејностЕКД, Dejnost_sifra_NKD AS ШифраДејностНКД, Dejnost_naziv_NKD AS НазивДејностНКД,Sediste_ul AS Улица, Sediste_broj AS Број, Sediste_nasel_mesto AS НаселеноМесто, Sediste_tel AS Телефон, Knig_Sediste_tel AS ТелефонНаКниговодство, Forma_sopst AS ФормаНаСоопштение, Poteklo_na_kap AS ПотеклоНаКапитал,  Direktor_ime AS Директор, Zastapnik_ime AS Застапник, Knigovoditel_ime AS Книговодител, Sostojba_na_DO AS Состојба_на_ДО FROM [Sifri].[dbo].[vwDanocni_num] WHERE "

        ' The name filter is always applied. An empty txtNaziv gives LIKE '%%', which matches
        ' every non-null Naziv. Single quotes are doubled so the text stays inside the SQL
        ' literal, e.g. O'Neil becomes O''Neil.
        SqlStatement &= "Naziv LIKE '%" & txtNaziv.Text.Replace("'", "''") & "%'"
        ' Each optional filter is added with AND only when its textbox is non-empty, so blank
        ' fields do not narrow the search.
        If txtMatBr.Text <> "" Then
            SqlStatement &= " AND MatBr_stat ='" & txtMatBr.Text.Replace("'", "''") & "'"
        End If
        If txtDanocen.Text <> "" Then
            SqlStatement &= " AND Danocen_br ='" & txtDanocen.Text.Replace("'", "''") & "'"
        End If
        If txtDejnost.Text <> "" Then
            SqlStatement &= " AND Dejnost_Sifra_NKD ='" & txtDejnost.Text.Replace("'", "''") & "'"
        End If
        If txtDejnostNaziv.Text <> "" Then
            SqlStatement &= " AND Dejnost_Naziv_NKD LIKE '%" & txtDejnostNaziv.Text.Replace("'", "''") & "%'"
        End If

        lblContent.Content = ""

        Dim ds As DataSet

        ' The service receives the finished SQL text together with MainWindow.originator and
        ' returns the result as a DataSet.
        ds = proxy.GetDanocni(SqlStatement, MainWindow.originator)

        ' Only the first table of the returned DataSet is bound to the grid.
        grid.DataContext = ds.Tables(0)

    End Sub
End Class
