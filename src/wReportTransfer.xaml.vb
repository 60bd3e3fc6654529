' Runs a three-step flow for an OFI1 report: the user picks an institution and a date, the service
' checks the deadline and returns the report data, and the window turns that data into an XML
' string. The string is then signed with a certificate and sent back to the service. _reportXml
' carries the report through generate, sign and send, and each step unlocks the next tab or
' button, so signing needs a generated report and sending needs a signature. ParamMenu selects the
' report; only the value 0 is handled, and any other value makes generate and send do nothing.
Imports clsReport.OFI.Constants
Imports System.ServiceModel
Imports System.Xml
Imports System.Security

Public Class ReportTransferWindow
    ''' <summary>
    ''' Credentials and priority are copied from MainWindow's shared members when the window is
    ''' constructed, so later changes there are not seen here.
    ''' </summary>
    Public Password As String = MainWindow.pwd
    Public uname As String = MainWindow.uname
    Public domain As String = MainWindow.domain
    Public prior As Byte = MainWindow.prior
    Public ParamMenu As Int16
    Public InstitutionCode As String = ""
    Public InstitutionName As String = ""
    Public datum As Date
    ''' <summary>
    ''' A single service client serves the deadline check, the data request and the send.
    ''' </summary>
    Private proxy As New OFIServiceReference.OFIServiceClient
    Public reportdata As New DataSet
    Public _reportXml As String = ""

    Private Sub Window_Loaded(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded
        lboxInst.DataContext = MainWindow.instnaziv
        lboxInst.DisplayMemberPath = "nazivIKODNBRM"
        ' Tabs 2 and 3 and both action buttons start locked and are enabled step by step as the
        ' report is generated and signed.
        TabItem2.IsEnabled = False
        TabItem3.IsEnabled = False
        btnSendRpt.IsEnabled = False
        btnSignRpt.IsEnabled = False
    End Sub

    Private Sub GenerateButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles GenerateButton.Click
        Dim dv As New DateValidator
        Dim vr As ValidationResult
        vr = dv.Validate(txtDatum.Text, New MKDCultureInfo)
        ' The institution is checked before the date, so with both missing only the institution
        ' message is shown.
        If lboxInst.SelectedIndex = -1 Then
            lblStatus.Content = "Одберете институција"
            lblStatus.Foreground = Windows.Media.Brushes.Red
        ElseIf Not vr.IsValid Then
            lblStatus.Content = vr.ErrorContent
            lblStatus.Foreground = Windows.Media.Brushes.Red
        Else
            ' The date is parsed with the same culture the validator used, so text that passed
            ' validation converts here.
            datum = Convert.ToDateTime(txtDatum.Text, New MKDCultureInfo)
            Select Case ParamMenu
                Case 0 ' OFI1
                    If Me.ProveriRokIBanka("OFI1") = True Then Call GenerirajReportOFI1()
            End Select
        End If


    End Sub

    Private Sub btnSignRpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSignRpt.Click
        Try
            SignXMLReport()
            btnSendRpt.IsEnabled = True
        Catch ex As Exception
            lblStatus.Content = ex.Message
            lblStatus.Foreground = Windows.Media.Brushes.Red
        End Try
    End Sub

    Private Sub btnSendRpt_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendRpt.Click
        Select Case ParamMenu
            Case 0 ' OFI1
                IspratiReportOFi1("OFI1")
        End Select

    End Sub


    Sub SignXMLReport()
        Try
            Dim doc As New XmlDocument
            Dim signeddoc As New XmlDocument
            signeddoc.PreserveWhitespace = False
            doc.LoadXml(_reportXml)

            ' The certificate name comes from dbGate's default and is looked up in the store named
            ' CurrentUserStore.
            Dim newDB As New dbGate("", "")
            Dim defCert As String = newDB.DefaultCertificate1
            signeddoc = XMLSign.SignXMLDocument(doc, "CurrentUserStore", defCert)

            ' The signed XML replaces the unsigned string, so a later send transmits the signed
            ' version.
            _reportXml = signeddoc.OuterXml
            XmlTextBox.Text = _reportXml
            TabItem2.IsSelected = False
            TabItem3.IsEnabled = True
            TabItem3.IsSelected = True
        Catch ex As Exception
            ' The error goes back to btnSignRpt_Click, which shows it and leaves the send button
            ' disabled.
            Throw ex
        End Try
    End Sub




    Sub GenerirajReportOFI1()
        Try
            ' The report below replaces any signed one, so sending waits for a new signature.
            btnSendRpt.IsEnabled = False
            Select Case ParamMenu
                Case 0
                    reportdata = proxy.CheckReportOFI1(InstitutionCode, datum, "OFI1", MainWindow.originator)
            End Select

            _reportXml = reportdata.GetXml
            ' Removes the first 12 and the last 13 characters of the DataSet XML, which drops its
            ' root start and end tags when they are that long. The rows are then wrapped in an
            ' xmlDataSet element with Id Data under an XML declaration.
            _reportXml = Mid(Strings.Left(_reportXml, Len(_reportXml) - 13), 13)
            _reportXml = "<xmlDataSet Id=""Data"">" + _reportXml
            _reportXml += "</xmlDataSet>"
            _reportXml = "<?xml version=""1.0""?>" + _reportXml
            XmlTextBox.Text = _reportXml
            ' Clear removes only the rows and keeps the tables and columns, so the column count
            ' below can still be read.
            reportdata.Clear()
            ' The report counts as generated only when the first table has exactly 11 columns; any
            ' other count shows the control-error message and keeps signing locked.
            If reportdata.Tables(0).Columns.Count = 11 Then
                TabItem2.IsEnabled = True
                TabItem2.IsSelected = True
                btnSignRpt.IsEnabled = True
                Dim ofi1 As New reportOFI1(uname, Password, domain, InstitutionCode, InstitutionName, datum)
                ofi1.CreateReport()
                lblStatus.Content = "Извештајот е успешно генериран"
                lblStatus.Foreground = Windows.Media.Brushes.DarkGreen
                TabItem1.IsSelected = False
                TabItem2.IsSelected = True
                btnSignRpt.IsEnabled = True
            Else
                lblStatus.Content = "Има грешки при контрола на извештајот"
                lblStatus.Foreground = Windows.Media.Brushes.Red
            End If
        Catch ex As Exception
            lblStatus.Content = ex.Message
            lblStatus.Foreground = Windows.Media.Brushes.Red
        Finally
        End Try
    End Sub
    Sub IspratiReportOFi1(ByVal rpt As String)
        Dim cursorSave As Cursor
        cursorSave = Me.Cursor
        ' The previous cursor is restored in Finally, so a failed call never leaves the wait
        ' cursor showing.
        Me.Cursor = Cursors.Wait
        Try
            Dim status As String = proxy.SendXMLSignedReport(_reportXml, uname, Password, domain, datum, InstitutionCode, rpt, MainWindow.originator)
            If status = "ok" Then
                lblStatus.Content = "Извештајот е пренесен."
                lblStatus.Foreground = Windows.Media.Brushes.DarkGreen
            Else
                lblStatus.Content = "Извештајот НЕ е пренесен." & status
                lblStatus.Foreground = Windows.Media.Brushes.Red
            End If
        Catch pex As ServiceModel.ProtocolException
            lblStatus.Content = "Извештајот НЕ е пренесен."
            lblStatus.Foreground = Windows.Media.Brushes.Red
            ' Shows the inner exception's message when there is one, otherwise the protocol
            ' exception's own.
            lblStatus.Content = lblStatus.Content & If(pex.InnerException, pex).Message
        Catch ex As Exception
            lblStatus.Content = "Извештајот НЕ е пренесен."
            lblStatus.Foreground = Windows.Media.Brushes.Red
            lblStatus.Content = lblStatus.Content & ex.Message
        Finally
            Me.Cursor = cursorSave
        End Try
    End Sub


    Function ProveriRokIBanka(ByVal rpt As String) As Boolean
        Try
            Dim proverkaRok As String = ""

            Select Case ParamMenu
                Case 0 'ofi1
                    proverkaRok = proxy.ProveriRok(InstitutionCode, "OFI1", datum, MainWindow.originator)
            End Select

            ' A reply of exactly two characters means the check passed; any other reply, including
            ' an empty one, is shown as the error.
            If Len(proverkaRok) <> 2 Then
                lblStatus.Foreground = Windows.Media.Brushes.Red
                lblStatus.Content = proverkaRok
                Return False
            Else
                lblStatus.Foreground = Windows.Media.Brushes.DarkGreen
                lblStatus.Content = ""
                Return True
            End If
        Catch pex As ServiceModel.ProtocolException
            lblStatus.Content = If(pex.InnerException, pex).Message
            lblStatus.Foreground = Windows.Media.Brushes.Red
        Catch ex As Exception
            lblStatus.Content = ex.Message
            lblStatus.Foreground = Windows.Media.Brushes.Red
            Return False
        End Try
    End Function


    Private Sub lboxInst_SelectionChanged(ByVal sender As System.Object, ByVal e As System.Windows.Controls.SelectionChangedEventArgs) Handles lboxInst.SelectionChanged
        ' Column 0 of the selected row is the institution code; column 1 has its first ten
        ' characters dropped to give the name.
        InstitutionCode = CStr(lboxInst.SelectedItem(0))
        InstitutionName = Mid(CStr(lboxInst.SelectedItem(1)), 11)
    End Sub

End Class
