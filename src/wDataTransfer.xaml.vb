' Drives a three-step transfer of an XML report, moving the user across three tabs. Picking a file
' loads it into XMLcontent, checks it against the schema and checks its report code, then unlocks
' the second tab. Validating checks the institution and the deadline, validates again, signs the
' document and unlocks the third tab. Sending posts the signed text from rtbXML to the service.
' ParamMenu picks the schema, report code and service report name, and only the value 0 is
' handled.
Imports System.IO
Imports System.Xml
Imports System.Xml.Schema
Imports System.Collections.Specialized
Imports System.ServiceModel
Imports System.Windows
Imports System.Windows.Input

Partial Public Class DataTransferWindow

    ''' <summary>
    ''' Taken once from MainWindow when the window is built, so later changes there are not seen
    ''' here; the last three are sent with the signed file.
    ''' </summary>
    Public Password As String = MainWindow.pwd
    Public uname As String = MainWindow.uname
    Public domain As String = MainWindow.domain


    Public prior As Byte = MainWindow.prior


    ''' <summary>
    ''' Only 0 has a schema and report code; any other value makes ISValidXML fail and ProveriKod
    ''' compare rpt with an empty string.
    ''' </summary>
    Public ParamMenu As Short


    ''' <summary>
    ''' Replaced by MainWindow.inst each time ProveriRokIBanka runs; it holds the institution codes
    ''' the user may report for.
    ''' </summary>
    Public Inst As New StringCollection
    Private proxy As New OFIServiceReference.OFIServiceClient
    ''' <summary>
    ''' Unsigned XML of the loaded file; later steps re-parse this text, not the file.
    ''' </summary>
    Private XMLcontent As String = ""

    Private Sub btnXML_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnXML.Click

        ' Избор на XML датотека
        Dim dlg As Microsoft.Win32.OpenFileDialog = New Microsoft.Win32.OpenFileDialog

        dlg.DefaultExt = ".xml"
        dlg.Filter = "XML датотеки (*.xml) |*.xml"


        ' ShowDialog gives a nullable Boolean, so cancelling or closing gives False and goes to
        ' the Else branch.
        Dim result? As Boolean = dlg.ShowDialog()

        If result = True Then
            ' Open document name
            Dim filename As String = dlg.FileName
            txtXML.Text = filename

            Dim doc As New System.Xml.XmlDocument
            ' With no resolver, external DTDs and entities in the file are not fetched.
            doc.XmlResolver = Nothing
            Try
                doc.Load(txtXML.Text)

                'Испраќање на податоци во текстуално поле rtbXML
                XMLcontent = doc.OuterXml
                rtbXML.Text = doc.OuterXml

                ' Schema check first, then the report code; the second tab opens only if both
                ' pass, and each failing check has already written its own message to lblStatus.
                Dim isValid As Boolean = False
                isValid = ISValidXML()
                If isValid = True Then
                    'проверка на XML датотеката
                    Dim Member As Boolean = ProveriKod()
                    If Member = True Then
                        lblStatus.Content = txtXML.Text
                        TabItem1.IsSelected = False
                        TabItem2.IsEnabled = True
                        TabItem2.IsSelected = True
                        btnValidateXML.IsEnabled = True
                        ' Sending stays off until the document is signed.
                        btnSendXML.IsEnabled = False
                    Else
                        btnValidateXML.IsEnabled = False
                        btnSendXML.IsEnabled = False
                    End If
                Else
                    btnValidateXML.IsEnabled = False
                    btnSendXML.IsEnabled = False
                End If
            Catch ex As Exception
                lblStatus.Foreground = System.Windows.Media.Brushes.Red
                lblStatus.Content = ex.Message
                Return
            End Try
        Else
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
            lblStatus.Content = "Датотеката НЕ е валидна."
            Return
        End If

    End Sub

    Private Function ISValidXML() As Boolean
        Try
            Dim schemaset As XmlSchemaSet = New XmlSchemaSet()
            ' Schemas sit in an XML subfolder of MainWindow.appPath.
            Dim path = IO.Path.Combine(MainWindow.appPath, "XML\")
            Select Case ParamMenu
                Case 0
                    schemaset.Add(Nothing, path & "OFI.xsd")
                Case Else
                    ' Becomes an exception caught below, so an unknown menu value returns False
                    ' with this message.
                    Err.Raise(-1, "wDataTransfer", "Грешка во параметар во мени")
            End Select

            Dim settings As XmlReaderSettings = New XmlReaderSettings()
            settings.ValidationType = ValidationType.Schema
            settings.Schemas = schemaset
            ' The callback raises on every validation event, so the first schema error leaves Read
            ' and reaches the Catch below.
            AddHandler settings.ValidationEventHandler, _
                AddressOf ValidationCallBack

            ' Reads the file from disk again, not XMLcontent, so each call validates the file as
            ' it is now.
            Dim filename As String = txtXML.Text
            Using textReader As XmlReader = XmlReader.Create(filename, settings)

                ' This loop is required. Otherwise, the validation event never fires.
                Do While textReader.Read()
                Loop
            End Using
            Return True
        Catch ex As Exception
            lblStatus.Content = "грешка при проверка на структурата на датотеката:" & ex.Message
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Err.Raise turns the message into an exception on the reader's thread, which ISValidXML
    ''' catches and shows.
    ''' </summary>
    Public Shared Sub ValidationCallBack(ByVal sender As Object, ByVal e As ValidationEventArgs)
        ' Display the validation error to the user.
        Err.Raise(-1, , e.Message)
    End Sub

    Private Function ProveriKod() As Boolean
        'проверка на XML датотеката
        Dim XMLprocitaj As New XmlDocument()
        XMLprocitaj.XmlResolver = Nothing
        XMLprocitaj.LoadXml(XMLcontent)
        ' Item(0) is Nothing when there is no xmlDataSet element; the NullReferenceException then
        ' comes inside the Try at the next access and gives False.
        Dim docNode As XmlNode = XMLprocitaj.GetElementsByTagName("xmlDataSet").Item(0)
        Dim Member As Boolean = False
        Dim NizaIzvestaj As String
        Dim IzvestajFile As String = ""
        Try
            ' rpt is read from the first child of xmlDataSet; a missing attribute fails the same
            ' way as a missing node.
            NizaIzvestaj = docNode.ChildNodes.Item(0).Attributes("rpt").Value

            Select Case ParamMenu
                Case 0
                    IzvestajFile = "OFI1"
            End Select

            If NizaIzvestaj = IzvestajFile Then
                Member = True
                lblStatus.Foreground = System.Windows.Media.Brushes.DarkGreen
            Else
                Member = False
                lblStatus.Content = "Вредноста на атрибутот rpt во xml датотеката не одговара избраното мени. Дозволена вредност е " & IzvestajFile
                lblStatus.Foreground = System.Windows.Media.Brushes.Red
            End If
        Catch ex As Exception
            lblStatus.Content = ex.Message
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
        End Try
        Return Member
    End Function


    Private Sub btnValidateXML_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnValidateXML.Click

        'Ov e za proverka na xml u slu~aj potpi{uvawe

        If ProveriRokIBanka() = True Then
            'Потпиши и Валидирај се на едно копче За да не чува 2 пати.
            ValidateAndSignXMLDoc()
            btnValidateXML.IsEnabled = False
        End If

    End Sub

    ''' <summary>
    ''' Precondition: XMLcontent holds a loaded file. Any failure sets a red message and yields
    ''' False.
    ''' </summary>
    Public Function ProveriRokIBanka() As Boolean
        Try

            Inst = MainWindow.inst
            Dim DATUM As DateTime
            Dim IKODNBRM, datumText As String
            Dim XMLprocitaj As New XmlDocument()
            XMLprocitaj.XmlResolver = Nothing

            XMLprocitaj.LoadXml(XMLcontent)
            Dim docNode As XmlNode = XMLprocitaj.GetElementsByTagName("xmlDataSet").Item(0)

            Try
                ' A missing attribute makes Value throw NullReferenceException, which becomes a
                ' readable error for the outer Catch.
                IKODNBRM = docNode.ChildNodes.Item(0).Attributes("IKODNBRM").Value
            Catch ex As System.NullReferenceException
                Err.Raise(-5, "Провери XML", "Не е дефиниран ИКОДНБРМ во XML датотеката.")
            End Try

            Try
                datumText = docNode.ChildNodes.Item(0).Attributes("datum").Value
            Catch ex As System.NullReferenceException
                Err.Raise(-5, "Провери XML", "Не е дефиниран датум во XML датотеката.")
            End Try
            ' CDate parses with the current culture; text it cannot parse throws and is caught
            ' below.
            DATUM = CDate(datumText)
            ' Проверка на институција
            If Not Inst.Contains(IKODNBRM) Then Err.Raise(-5, "Провери XML", "Не можете да известувате за институцијата наведена во XML датотеката.")
            Dim proverkaRoK As String = ""
            Select Case ParamMenu
                Case 0
                    proverkaRoK = ProveriRok(IKODNBRM, "OFI1", DATUM)
            End Select
            ' Any reply of exactly two characters passes, e.g. "ok"; any other reply is shown as
            ' the error, and a Nothing reply has length 0 and fails.
            If Not Len(proverkaRoK) = 2 Then Err.Raise(-6, "Проверка на рок", proverkaRoK)


            lblStatus.Foreground = System.Windows.Media.Brushes.DarkGreen

            Return True
        Catch ex1 As System.ServiceModel.ProtocolException
            ' Shows the inner exception's message if one exists; execution then reaches End
            ' Function, which returns False.
            lblStatus.Content = If(ex1.InnerException, ex1).Message
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
        Catch ex As Exception
            lblStatus.Content = ex.Message
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
            Return False
        End Try

    End Function

    Public Function ProveriRok(ByVal IKODNBRM As String, ByVal rpt As String, ByVal DATUM As Date) As String
        ' The service does the deadline check; MainWindow.originator is sent with every call.
        Return proxy.ProveriRok(IKODNBRM, rpt, DATUM, MainWindow.originator)
    End Function

    Public Sub ValidateAndSignXMLDoc()
        Dim IsValid As Boolean = False
        ' Validation runs again here, so a file changed on disk since loading is caught before
        ' signing.
        IsValid = ISValidXML()
        If IsValid = True Then
            lblStatus.Content = "Датотеката е валидна."
            Try
                Dim doc As New System.Xml.XmlDocument
                Dim doc1 As New System.Xml.XmlDocument
                doc1.PreserveWhitespace = False

                ' Испраќање во текстуално поле rtbXML
                doc.XmlResolver = Nothing
                doc.LoadXml(XMLcontent)
                ' XMLcontent stays unsigned; from here on only rtbXML holds the signed text.
                doc1 = XMLSign.SignXMLDocument(doc, "CurrentUserStore", "")
                rtbXML.Text = doc1.OuterXml
                TabItem2.IsSelected = False
                TabItem3.IsEnabled = True
                TabItem3.IsSelected = True
                ' Sending is possible only after a signing that did not throw.
                btnSendXML.IsEnabled = True
            Catch ex As Exception
                lblStatus.Content = "Датотеката НЕ е валидна." & ex.Message
                lblStatus.Foreground = System.Windows.Media.Brushes.Red
            End Try
        Else
            lblStatus.Content = "Датотеката НЕ е валидна."
        End If
    End Sub

    Private Sub btnSendXML_Click(ByVal sender As System.Object, ByVal e As System.Windows.RoutedEventArgs) Handles btnSendXML.Click
        ' The cursor is saved so the Finally block can restore it on every exit, including the
        ' Returns.
        Dim cursorSave As Cursor = MyBase.Cursor
        MyBase.Cursor = Cursors.Wait
        Try
            Dim status As String = ""

            'Испраќање на поптишана датотека во текстуалното поле rtbXML
            Dim doc As New System.Xml.XmlDocument
            doc.XmlResolver = Nothing
            doc.LoadXml(XMLcontent)
            Select Case ParamMenu
                Case 0
                    ' Sends whatever text rtbXML holds, which after signing is the signed
                    ' document.
                    status = proxy.sendXMLSignedData(rtbXML.Text, "OFI", uname, Password, domain, MainWindow.originator)
            End Select


            ' Only the exact reply "ok" counts as success; any other reply is added to the error
            ' message.
            If status = "ok" Then
                lblStatus.Content = "Датотеката е пренесена."
                lblStatus.Foreground = System.Windows.Media.Brushes.DarkGreen
            Else
                lblStatus.Content = "Датотеката не е пренесена." & status
                lblStatus.Foreground = System.Windows.Media.Brushes.Red
                ' Sending is turned off only for a refused reply; an exception leaves the button
                ' on, so the user can try again.
                btnSendXML.IsEnabled = False
            End If
            Return
        Catch ex As System.ServiceModel.ProtocolException
            lblStatus.Content = "Датотеката НЕ е пренесена."
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
            lblStatus.Content &= If(ex.InnerException, ex).Message
            Return
        Catch ex As Exception
            lblStatus.Content = "Датотеката НЕ е пренесена." & ex.Message
            lblStatus.Foreground = System.Windows.Media.Brushes.Red
            Return
        Finally
            MyBase.Cursor = cursorSave
        End Try
    End Sub

    Private Sub wDataTransfer_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
    End Sub


End Class
