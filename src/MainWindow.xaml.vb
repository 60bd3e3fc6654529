' Handles start-up and menu dispatch. On load it binds the menu to an XML file. It then identifies
' the user by Windows account when the service's GetIPData returns True, or else through a login
' dialog. Next it fetches the user's priority, details, institutions and expected version, and
' ends the program on refusal or on a blocking version mismatch. Menu clicks turn a tooltip into a
' class name and an optional number and open that window by reflection.
Imports System
Imports System.Collections.Specialized
Imports System.Data
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Shapes
Imports System.Xml
Imports System.ServiceModel
Imports System.ServiceModel.Configuration
Imports System.Configuration
Imports System.IO
Imports System.Security.Principal
Imports System.Reflection

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Partial Public Class MainWindow
    Inherits Window


    Public Shared pwd As String = ""
    Public Shared uname As String = ""
    Public Shared domain As String = ""
    ''' <summary>
    ''' Starts at 3, the priority that ends the program after loading; ValidateUser's result goes to
    ''' Short and is then narrowed to Byte, so a value outside 0 to 255 throws and reaches the
    ''' general catch.
    ''' </summary>
    Public Shared prior As Byte = 3
    Public priorSrv As String
    Public Shared inst As New StringCollection
    Public Shared instnaziv As DataTable

    Public appl = My.Application.Info.ProductName
    Public VerClient As String
    Public VerSystem As String
    ''' <summary>
    ''' Path.Combine with one argument returns it unchanged, so this is the working directory when
    ''' the class is first used.
    ''' </summary>
    Public Shared appPath As String = IO.Path.Combine(Directory.GetCurrentDirectory())
    Public Shared proxy As New OFIServiceReference.OFIServiceClient
    Public Shared originator As String = ""
    Public Shared UserDetail As String = ""
    ''' <summary>
    ''' 0 until loading; 1 when the service accepted the caller by IP and the Windows identity is
    ''' used; 2 suppresses the message after an unconfirmed login.
    ''' </summary>
    Public Shared flag As Byte = 0
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub Window_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles MyBase.Loaded

        Dim clientSection As ClientSection = ConfigurationManager.GetSection("system.serviceModel/client")
        Dim ce As ChannelEndpointElement = clientSection.Endpoints.Item(0)
        Dim endpoint As String = ce.Address.ToString

        Dim xmlDP As New XmlDataProvider
        xmlDP.XPath = "//Menus/Menu"

        ' Resolved against the current directory at load time; the binding has no path, so each
        ' Menu node matched by the XPath becomes a top-level item.
        xmlDP.Source = New Uri(IO.Path.Combine(Directory.GetCurrentDirectory, "MenuZALVIZO.xml"))
        Dim b1 As New Binding()
        b1.Source = xmlDP
        Menu1.SetBinding(ItemsControl.ItemsSourceProperty, b1)


        Try

            If proxy.GetIPData = True Then
                flag = 1

                Dim currentUser As WindowsIdentity = WindowsIdentity.GetCurrent
                originator = currentUser.Name
            Else
                Dim dlgLogin As New LoginWindow(Me)
                ' An unconfirmed login ends the process at once through End, first showing the
                ' service response minus its leading character unless flag is 2.
                If dlgLogin.ShowDialog <> True Then
                    If flag <> 2 Then
                        MsgBox(LoginWindow.ControlResponse.Substring(1), MsgBoxStyle.OkOnly)
                    End If
                    End
                End If

            End If

            prior = Convert.ToInt16(proxy.ValidateUser(originator))
            If prior = 3 Then
                If flag = 1 Then
                    MsgBox("Вашето корисничко име не е внесено во базата на податоци", MsgBoxStyle.OkOnly)
                Else
                    MsgBox(LoginWindow.ControlResponse.Substring(1), MsgBoxStyle.Information)
                End If
                Application.Current.Shutdown()
            Else

                UserDetail = proxy.GetUserDetail(originator, originator)

                Dim TblInst As DataTable
                TblInst = proxy.CheckUserInst(originator)
                instnaziv = TblInst
                VerSystem = proxy.GetAppVersion(appl, originator)

                For i = 0 To TblInst.Rows.Count - 1
                    inst.Add(TblInst.Rows(i)(0).ToString)
                Next


                VerClient = My.Application.Info.Version.ToString
                ' Versions are compared as plain strings, so any textual difference, even in
                ' formatting alone, counts as a mismatch.
                If VerClient <> VerSystem Then
                    ' Priority 1 gets a non-modal window and the program keeps running; any other
                    ' priority sees a modal message and the process ends when it closes.
                    If prior = 1 Then
                        Dim wVer = New VersionCheckWindow(Me, VerClient, VerSystem)
                        wVer.verClient = VerClient
                        wVer.verSystem = VerSystem
                        wVer.Show()

                    Else
                        Dim wVer = New VersionMessageWindow(Me, VerClient, VerSystem)

                        wVer.ShowDialog()
                        End
                    End If


                End If

            End If

        Catch ex1 As EndpointNotFoundException

            MsgBox("Нема врска со ZALVIZOService.svc", MsgBoxStyle.OkOnly)
            Application.Current.Shutdown()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Application.Current.Shutdown()

        End Try
    End Sub
    Private Sub MenuItemOnClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' The tooltip is read late-bound, in the format "x.ClassName.N"; for example,
        ' "m.SomeWindow.2" gives className "SomeWindow" and paramMenu 2.
        Dim MenuName As String = e.OriginalSource.ToolTip.Value.ToString
        Dim className As String
        Dim paramMenu As Integer = 0 ' ако е 0 се отвораат прозорци само за глобална употреба (без да е парцијализиран userControl)
        If InStr(MenuName, ".") > 0 Then
            className = Mid(MenuName, InStr(MenuName, ".") + 1)
            If InStr(className, ".") > 0 Then
                ' A non-numeric part after the second dot makes this implicit conversion throw.
                paramMenu = Mid(className, InStr(className, ".") + 1)
                className = Mid(className, 1, InStr(className, ".") - 1)
            End If
        Else
            className = MenuName
        End If
        ' The lookup name is assemblyName.className, so the target class must sit in a namespace
        ' named like the executing assembly.
        Dim assemblyName As String = Reflection.Assembly.GetExecutingAssembly().GetName().Name

        Try
            If className = "wAppVersion" Then
                Dim wVer = New VersionCheckWindow(Me, VerClient, VerSystem)
                wVer.Show()
            ElseIf className = "wVerMsg" Then
                Dim wVer = New VersionMessageWindow(Me, VerClient, VerSystem)
                wVer.ShowDialog()
            Else
                ' convert string to Type
                Dim objType As Type = Type.[GetType](assemblyName & "." & className)

                ' create an instance
                Dim obj As Object = Activator.CreateInstance(objType)
                If paramMenu <> 0 Then
                    ' Set late-bound, so the created type needs a public paramMenu member;
                    ' otherwise the error lands in the catch below, as do unknown class names and
                    ' a failed cast to Window.
                    obj.paramMenu = paramMenu
                End If
                CType(obj, Window).WindowStartupLocation = WindowStartupLocation.CenterOwner

                Dim win As Window = CType(obj, Window)
                win.Name = className
                win.Owner = Me
                win.Show()
            End If


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Delegate Sub MenuItemClicked(ByVal sender As Object, ByVal e As RoutedEventArgs)
End Class
