' Builds a small XML login document, signs it with a certificate taken from the current user's
' store through XMLSign, and sends it to the OFI service for a certificate check. XMLContent is
' the shared state: btnLogin_Click fills it, SignXMLDoc replaces it with the signed XML, and only
' then is it sent. If the reply starts with "1", the originator is fetched into
' MainWindow.originator and the dialog result is True; any other reply gives False. The status
' label shows either the reply text after its first character or the signing error.
Imports System.Security.Cryptography
Imports System.Windows
Imports System.Windows.Media
Imports System.Xml
Imports NorbeVio.OFIServiceReference

Public Class LoginWindow
    Inherits System.Windows.Window

    Dim callerWindow As Window

    Public InstitutionCode As String = ""
    Public XMLContent As String = ""
    Public proxy As New OFIServiceClient

    ''' <summary>
    ''' Shared across all instances; it holds the last service reply, whose first character is the
    ''' status code and whose remainder is the message shown to the user.
    ''' </summary>
    Public Shared ControlResponse As String = " "


    Public Sub New(ByVal callerWindow As Window)
        MyBase.New()
        InitializeComponent()
        Me.callerWindow = callerWindow

    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        MainWindow.flag = 2
        DialogResult = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns True only after XMLContent has been replaced by its signed form. On any exception it
    ''' turns the status label red and exits, leaving the Boolean at its default value, False.
    ''' </summary>
    Public Function SignXMLDoc() As Boolean
        Dim objSignedXmlDocument As XmlDocument
        Dim objXmlDocument As XmlDocument
        Try
            objXmlDocument = New XmlDocument()
            objSignedXmlDocument = New XmlDocument()
            objSignedXmlDocument.PreserveWhitespace = False
            ' Whitespace is kept while loading so that the content being signed matches the text
            ' that was built.
            objXmlDocument.PreserveWhitespace = True

            objXmlDocument.LoadXml(XMLContent)

            objSignedXmlDocument = XMLSign.SignXMLDocument(objXmlDocument, "CurrentUserStore", "")

            XMLContent = objSignedXmlDocument.OuterXml
            SignXMLDoc = True


        Catch e As Exception
            Me.lblStatus.Content = "Не може да се прочита потписот поради: " & e.Message
            Me.lblStatus.Foreground = Brushes.Red
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Callback method to handle the Validation event
    ''' </summary>
    ''' <remarks></remarks>

    Public Shared Sub ValidationCallBack(ByVal sender As Object, ByVal e As System.Xml.Schema.ValidationEventArgs)
        ' Raises an error on any schema validation event, so validation stops at the first
        ' problem.
        Err.Raise(-1, e.Message)
    End Sub

    Private Sub btnLogin_Click(sender As Object, e As RoutedEventArgs) Handles btnLogin.Click
        Dim strDate As String = ""
        Dim d As Date = Today()
        Dim s_day As Short = Day(d)
        Dim s_month As Short = Month(d)
        Dim s_year As Short = Year(d)
        Dim first As String = ""

        ' The date is written as day.month.year without zero padding, so a single-digit day or
        ' month produces a single digit.
        strDate = s_day.ToString & "." & s_month.ToString & "." & s_year.ToString

        ' IsChecked is a nullable Boolean, and a Nothing value takes the same path as unchecked,
        ' leaving first empty.
        If (DetailsCheckBox.IsChecked) Then
            first = "first"
        End If

        InstitutionCode = IkodnbrmTextBox.Text
        XMLContent = "<?xml version='1.0'?>"
        XMLContent &= "<xmlDataSet Id='Data'><XMLzaNajava>True</XMLzaNajava><GARVALIA>Example Supervisory Authority</GARVALIA>"
        XMLContent &= "<LoginDate>" & strDate & "</LoginDate></xmlDataSet>"

        ' If signing fails, no service call is made, the dialog stays open, and the error shown by
        ' SignXMLDoc remains visible.
        If SignXMLDoc() = True Then

            ControlResponse = proxy.CertKontrola(XMLContent, InstitutionCode, first)

            If Microsoft.VisualBasic.Left(ControlResponse, 1) = "1" Then

                MainWindow.originator = proxy.GetOriginator(XMLContent)
                DialogResult = True
            Else
                DialogResult = False
            End If
            lblStatus.Content = (ControlResponse.Substring(1))

        End If

    End Sub


    Private Sub DetailsCheckBox_Checked(sender As Object, e As RoutedEventArgs) Handles DetailsCheckBox.Checked
        DetailsGroup.Visibility = Windows.Visibility.Visible
    End Sub

    Private Sub DetailsCheckBox_Unchecked(sender As Object, e As RoutedEventArgs) Handles DetailsCheckBox.Unchecked
        DetailsGroup.Visibility = Windows.Visibility.Hidden
    End Sub

End Class
