' Gives the application a typed client for a remote WCF service. The IOFIService interface
' declares each operation and the SOAP action names its request and reply carry. OFIServiceClient
' implements that interface by passing every call unchanged to the channel that ClientBase builds
' for the contract. Arguments go through that channel into a request message, and the reply comes
' back as the String, Boolean, DataTable or DataSet result, while Sub operations wait for an empty
' reply. The client holds one channel, opened on first use, so after a communication fault the
' instance must be aborted and replaced. Nothing here validates, converts or caches values.
Namespace OFIServiceReference
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these forwarding methods, so a breakpoint
    ''' belongs on the caller or the service side. ClientBase supplies Channel, Open, Close, Abort
    ''' and Dispose. Callers should Close after success and Abort after a communication fault,
    ''' because Close on a faulted channel throws.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class OFIServiceClient
        Inherits System.ServiceModel.ClientBase(Of NorbeVio.OFIServiceReference.IOFIService)
        Implements NorbeVio.OFIServiceReference.IOFIService
        
        ''' <summary>
        ''' Uses the endpoint in the application configuration whose contract matches the
        ''' ConfigurationName on IOFIService. ClientBase throws if no such endpoint exists, or if
        ''' more than one does.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Selects an endpoint element by name, which is needed once the configuration holds
        ''' several endpoints for this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub
        
        ''' <summary>
        ''' Keeps the binding and behaviors of the named endpoint but replaces its address with this
        ''' string, which must parse as an absolute URI or construction fails.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Same as the string overload, except that the EndpointAddress object can also carry an
        ''' identity or address headers.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Builds the client entirely in code and reads nothing from configuration. The binding and
        ''' the address scheme must agree, so an http address needs an HTTP-based binding.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub
        
        ''' <summary>
        ''' Like every method in this class, this passes its arguments to the channel in the same
        ''' order and returns the deserialized reply. No argument is checked here, and a server
        ''' fault, timeout or broken connection surfaces at this call as an exception.
        ''' </summary>
        Public Function CheckUserPrior(ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.CheckUserPrior
            Return MyBase.Channel.CheckUserPrior(id)
        End Function
        
        ''' <summary>
        ''' The returned DataTable is a new object deserialized from the reply, so edits to it
        ''' affect only the local copy.
        ''' </summary>
        Public Function CheckUserInst(ByVal id As String) As System.Data.DataTable Implements NorbeVio.OFIServiceReference.IOFIService.CheckUserInst
            Return MyBase.Channel.CheckUserInst(id)
        End Function
        
        ''' <summary>
        ''' Returns the service's String reply as is. There is no separate success flag, so the
        ''' caller must interpret the text.
        ''' </summary>
        Public Function GetAppVersion(ByVal appl As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.GetAppVersion
            Return MyBase.Channel.GetAppVersion(appl, id)
        End Function
        
        ''' <summary>
        ''' As with GetAppVersion, the only outcome the caller receives is the returned String or an
        ''' exception.
        ''' </summary>
        Public Function UpdAppVersion(ByVal appl As String, ByVal version As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.UpdAppVersion
            Return MyBase.Channel.UpdAppVersion(appl, version, id)
        End Function
        
        ''' <summary>
        ''' Twelve positional String parameters with no type distinction, so swapping two, for
        ''' example datumOd and datumdo, still compiles and is sent. The service reads each value by
        ''' the element name taken from these parameter names.
        ''' </summary>
        Public Sub InsInst(ByVal sektor As String, ByVal matbr_ofi As String, ByVal naziv As String, ByVal adresa As String, ByVal kontaktlice As String, ByVal email As String, ByVal tel As String, ByVal matbr_drustvoupravuva As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal id As String) Implements NorbeVio.OFIServiceReference.IOFIService.InsInst
            MyBase.Channel.InsInst(sektor, matbr_ofi, naziv, adresa, kontaktlice, email, tel, matbr_drustvoupravuva, matbr_izvestuvac, datumOd, datumdo, id)
        End Sub
        
        ''' <summary>
        ''' The DataSet travels with its schema inside the message, so its tables and columns are
        ''' whatever the service sends, not anything declared in this project.
        ''' </summary>
        Public Function SelInst(ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.SelInst
            Return MyBase.Channel.SelInst(id)
        End Function
        
        ''' <summary>
        ''' Sixteen strings, in this order. First come the eleven new values, from IKODNBRM to
        ''' datumdo. Then come four original_ values for IKODNBRM, matbr_izvestuvac, datumOd and
        ''' datumdo, and last comes id. The original_ group is the same key set DelInst takes, so a
        ''' caller holding a row's old key can use it for either call.
        ''' </summary>
        Public Sub UpdInst(ByVal IKODNBRM As String, ByVal matbr_ofi As String, ByVal naziv As String, ByVal adresa As String, ByVal kontaktlice As String, ByVal email As String, ByVal tel As String, ByVal matbr_drustvoupravuva As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal original_IKODNBRM As String, ByVal original_matbr_izvestuvac As String, ByVal original_datumOd As String, ByVal original_datumdo As String, ByVal id As String) Implements NorbeVio.OFIServiceReference.IOFIService.UpdInst
            MyBase.Channel.UpdInst(IKODNBRM, matbr_ofi, naziv, adresa, kontaktlice, email, tel, matbr_drustvoupravuva, matbr_izvestuvac, datumOd, datumdo, original_IKODNBRM, original_matbr_izvestuvac, original_datumOd, original_datumdo, id)
        End Sub
        
        ''' <summary>
        ''' Takes exactly the four fields that UpdInst passes as original_ values, plus id.
        ''' </summary>
        Public Sub DelInst(ByVal IKODNBRM As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal id As String) Implements NorbeVio.OFIServiceReference.IOFIService.DelInst
            MyBase.Channel.DelInst(IKODNBRM, matbr_izvestuvac, datumOd, datumdo, id)
        End Sub
        
        ''' <summary>
        ''' dr is sent as a String array with no names on its entries, so element order is the only
        ''' structure the service sees.
        ''' </summary>
        Public Function CheckExistInst(ByVal dr() As String, ByVal id As String) As Boolean Implements NorbeVio.OFIServiceReference.IOFIService.CheckExistInst
            Return MyBase.Channel.CheckExistInst(dr, id)
        End Function
        
        ''' <summary>
        ''' Same single-id shape as CheckUserInst, and the result is likewise a fresh DataTable
        ''' built from the reply.
        ''' </summary>
        Public Function ListSectors(ByVal id As String) As System.Data.DataTable Implements NorbeVio.OFIServiceReference.IOFIService.ListSectors
            Return MyBase.Channel.ListSectors(id)
        End Function
        
        ''' <summary>
        ''' Both arguments are plain strings passed through without trimming or formatting.
        ''' </summary>
        Public Function MatBrDetail(ByVal matbr As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.MatBrDetail
            Return MyBase.Channel.MatBrDetail(matbr, id)
        End Function
        
        ''' <summary>
        ''' opis and kod are both Strings and adjacent, so the compiler cannot catch them being
        ''' swapped.
        ''' </summary>
        Public Function FindSektor(ByVal opis As String, ByVal kod As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.FindSektor
            Return MyBase.Channel.FindSektor(opis, kod, id)
        End Function
        
        ''' <summary>
        ''' Here id comes fifth, before decision, not last as in most operations, so an argument
        ''' list copied from another call must be reordered. decision is an SByte, range −128 to
        ''' 127. With Option Strict off, passing the Integer 200 raises OverflowException at the
        ''' call site, before anything is sent.
        ''' </summary>
        Public Sub InsUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal tel As String, ByVal id As String, ByVal decision As SByte) Implements NorbeVio.OFIServiceReference.IOFIService.InsUsers
            MyBase.Channel.InsUsers(IKODNBRM, matbr, originator, tel, id, decision)
        End Sub
        
        ''' <summary>
        ''' The key arguments IKODNBRM and matbr match those of InsUsers and DelUsers, while id sits
        ''' last here.
        ''' </summary>
        Public Function SelUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.SelUsers
            Return MyBase.Channel.SelUsers(IKODNBRM, matbr, id)
        End Function
        
        ''' <summary>
        ''' Only tel and decision carry new values. The three original_ arguments are the same
        ''' IKODNBRM, matbr and originator that InsUsers, DelUsers and CheckExistUser take, so this
        ''' call cannot change those fields.
        ''' </summary>
        Public Sub UpdUsers(ByVal tel As String, ByVal decision As SByte, ByVal original_IKODNBRM As String, ByVal original_matbr As String, ByVal original_originator As String, ByVal id As String) Implements NorbeVio.OFIServiceReference.IOFIService.UpdUsers
            MyBase.Channel.UpdUsers(tel, decision, original_IKODNBRM, original_matbr, original_originator, id)
        End Sub
        
        ''' <summary>
        ''' Takes the same three key fields as CheckExistUser, in the same order, followed by id.
        ''' </summary>
        Public Sub DelUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal id As String) Implements NorbeVio.OFIServiceReference.IOFIService.DelUsers
            MyBase.Channel.DelUsers(IKODNBRM, matbr, originator, id)
        End Sub
        
        ''' <summary>
        ''' Returns only the Boolean from the reply. The proxy keeps no state between this check and
        ''' a later insert or delete.
        ''' </summary>
        Public Function CheckExistUser(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal id As String) As Boolean Implements NorbeVio.OFIServiceReference.IOFIService.CheckExistUser
            Return MyBase.Channel.CheckExistUser(IKODNBRM, matbr, originator, id)
        End Function
        
        ''' <summary>
        ''' datum travels as a String, unlike GetReportOFI1, which takes a Date. The proxy neither
        ''' parses nor formats it, so the text goes to the service exactly as given.
        ''' </summary>
        Public Function ProveriRok(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.ProveriRok
            Return MyBase.Channel.ProveriRok(IKODNBRM, rpt, datum, id)
        End Function
        
        ''' <summary>
        ''' doc goes as one String, so the signed XML travels as text inside the message body.
        ''' uname, password and domain go in the same body, and how they are protected in transit
        ''' depends only on the configured binding.
        ''' </summary>
        Public Function sendXMLSignedData(ByVal doc As String, ByVal rpt As String, ByVal uname As String, ByVal password As String, ByVal domain As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.sendXMLSignedData
            Return MyBase.Channel.sendXMLSignedData(doc, rpt, uname, password, domain, id)
        End Function
        
        ''' <summary>
        ''' The order here is IKODNBRM, datum, rpt, id. InstReportTransfer takes datum first, so the
        ''' two calls cannot share an argument list.
        ''' </summary>
        Public Function CheckReportOFI1(ByVal IKODNBRM As String, ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.CheckReportOFI1
            Return MyBase.Channel.CheckReportOFI1(IKODNBRM, datum, rpt, id)
        End Function
        
        ''' <summary>
        ''' Takes the same credential fields as sendXMLSignedData but drops its rpt slot after doc.
        ''' It then adds datum, IKODNBRM and rpt after domain, so positions differ between the two
        ''' sends.
        ''' </summary>
        Public Function SendXMLSignedReport(ByVal doc As String, ByVal uname As String, ByVal password As String, ByVal domain As String, ByVal datum As String, ByVal IKODNBRM As String, ByVal rpt As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.SendXMLSignedReport
            Return MyBase.Channel.SendXMLSignedReport(doc, uname, password, domain, datum, IKODNBRM, rpt, id)
        End Function
        
        ''' <summary>
        ''' The only operation that takes a Date. It is serialized as an xs:dateTime that reflects
        ''' its Kind, so Utc, Local and Unspecified values for the same clock time produce different
        ''' text on the wire.
        ''' </summary>
        Public Function GetReportOFI1(ByVal datum As Date, ByVal IKODNBRM As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.GetReportOFI1
            Return MyBase.Channel.GetReportOFI1(datum, IKODNBRM, id)
        End Function
        
        ''' <summary>
        ''' vidDozvola is a Byte, range 0 to 255, and out-of-range Integers throw OverflowException
        ''' before sending. The four mail fields sender, recepient, subject and message appear in
        ''' the same order in UpdDLrequest and SendOnlyMail.
        ''' </summary>
        Public Function InsDLrequest(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal vidDozvola As Byte, ByVal zabeleska As String, ByVal uname As String, ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.InsDLrequest
            Return MyBase.Channel.InsDLrequest(IKODNBRM, rpt, datum, vidDozvola, zabeleska, uname, sender, recepient, subject, message, id)
        End Function
        
        ''' <summary>
        ''' Fourteen arguments, two of them Bytes: vidDozvola and status. The mail group sits
        ''' between odgovoril and zabNORVANIA, and id stays last.
        ''' </summary>
        Public Function UpdDLrequest(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal datumBaranje As String, ByVal vidDozvola As Byte, ByVal datumDozvolaDo As String, ByVal status As Byte, ByVal odgovoril As String, ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal zabNORVANIA As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.UpdDLrequest
            Return MyBase.Channel.UpdDLrequest(IKODNBRM, rpt, datum, datumBaranje, vidDozvola, datumDozvolaDo, status, odgovoril, sender, recepient, subject, message, zabNORVANIA, id)
        End Function
        
        ''' <summary>
        ''' flag and prior are both Bytes, so an implicitly converted −1 throws OverflowException
        ''' before the request is built. Because both have the same type, swapping them compiles
        ''' silently.
        ''' </summary>
        Public Function SelDL(ByVal flag As Byte, ByVal prior As Byte, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.SelDL
            Return MyBase.Channel.SelDL(flag, prior, id)
        End Function
        
        ''' <summary>
        ''' Sends only the four mail fields plus id, in the same order as the mail group of the DL
        ''' request operations.
        ''' </summary>
        Public Function SendOnlyMail(ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.SendOnlyMail
            Return MyBase.Channel.SendOnlyMail(sender, recepient, subject, message, id)
        End Function
        
        ''' <summary>
        ''' user and IKODNBRM are both Strings in adjacent positions, so reversing them compiles and
        ''' is sent as is.
        ''' </summary>
        Public Function FindMail(ByVal user As String, ByVal IKODNBRM As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.FindMail
            Return MyBase.Channel.FindMail(user, IKODNBRM, id)
        End Function
        
        ''' <summary>
        ''' Has the same signature as ListNepreneseniPodatoci, so calling the wrong one compiles and
        ''' runs, and only the returned DataSet differs.
        ''' </summary>
        Public Function ListNepreneseniIzvestai(ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.ListNepreneseniIzvestai
            Return MyBase.Channel.ListNepreneseniIzvestai(datum, rpt, id)
        End Function
        
        ''' <summary>
        ''' Shares the datum, rpt, id signature of ListNepreneseniIzvestai, with datum again passed
        ''' as unparsed text.
        ''' </summary>
        Public Function ListNepreneseniPodatoci(ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.ListNepreneseniPodatoci
            Return MyBase.Channel.ListNepreneseniPodatoci(datum, rpt, id)
        End Function
        
        ''' <summary>
        ''' datum comes first here, unlike CheckReportOFI1, where IKODNBRM leads.
        ''' </summary>
        Public Function InstReportTransfer(ByVal datum As String, ByVal IKODNBRM As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.InstReportTransfer
            Return MyBase.Channel.InstReportTransfer(datum, IKODNBRM, rpt, id)
        End Function
        
        ''' <summary>
        ''' This operation has no id argument, and first is a String, not a Boolean, so any flag
        ''' value travels as text.
        ''' </summary>
        Public Function CertKontrola(ByVal xmlTeskt As String, ByVal IKODNBRM As String, ByVal first As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.CertKontrola
            Return MyBase.Channel.CertKontrola(xmlTeskt, IKODNBRM, first)
        End Function
        
        ''' <summary>
        ''' Takes only originator and no id, unlike GetUserDetail, which takes both.
        ''' </summary>
        Public Function ValidateUser(ByVal originator As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.ValidateUser
            Return MyBase.Channel.ValidateUser(originator)
        End Function
        
        ''' <summary>
        ''' Passes the XML text as one String and returns the service's String reply unchanged.
        ''' </summary>
        Public Function GetOriginator(ByVal xmlTeskt As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.GetOriginator
            Return MyBase.Channel.GetOriginator(xmlTeskt)
        End Function
        
        ''' <summary>
        ''' Takes only the XML text. It has neither the IKODNBRM nor the first argument of
        ''' CertKontrola.
        ''' </summary>
        Public Function CertKontrolaUpload(ByVal xmlTeskt As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.CertKontrolaUpload
            Return MyBase.Channel.CertKontrolaUpload(xmlTeskt)
        End Function
        
        ''' <summary>
        ''' originator is the same kind of value ValidateUser takes, with id added as the second
        ''' argument.
        ''' </summary>
        Public Function GetUserDetail(ByVal originator As String, ByVal id As String) As String Implements NorbeVio.OFIServiceReference.IOFIService.GetUserDetail
            Return MyBase.Channel.GetUserDetail(originator, id)
        End Function
        
        ''' <summary>
        ''' Returns a fresh DataSet per call, and nothing is cached between calls.
        ''' </summary>
        Public Function UsersNotAnswered(ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.UsersNotAnswered
            Return MyBase.Channel.UsersNotAnswered(id)
        End Function
        
        ''' <summary>
        ''' Takes no arguments. VB allows the call without parentheses, so Channel.GetIPData is
        ''' still an invocation of the remote operation.
        ''' </summary>
        Public Function GetIPData() As Boolean Implements NorbeVio.OFIServiceReference.IOFIService.GetIPData
            Return MyBase.Channel.GetIPData
        End Function
        
        ''' <summary>
        ''' The client stores nothing from GetIPData, so this String reply depends only on what the
        ''' service returns.
        ''' </summary>
        Public Function ReturnIPData() As String Implements NorbeVio.OFIServiceReference.IOFIService.ReturnIPData
            Return MyBase.Channel.ReturnIPData
        End Function
        
        ''' <summary>
        ''' expr is passed to the service as raw text, without escaping or checking.
        ''' </summary>
        Public Function GetDanocni(ByVal expr As String, ByVal id As String) As System.Data.DataSet Implements NorbeVio.OFIServiceReference.IOFIService.GetDanocni
            Return MyBase.Channel.GetDanocni(expr, id)
        End Function
    End Class
    
    ''' <summary>
    ''' ConfigurationName must equal the contract attribute of the endpoint elements in
    ''' configuration, because that is how the configuration-based constructors find their endpoint.
    ''' Renaming the interface does not change it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="OFIServiceReference.IOFIService")>  _
    Public Interface IOFIService
        
        ''' <summary>
        ''' Each Action and ReplyAction must match the service's, since it dispatches requests and
        ''' correlates replies by them. The method name also names the request and response wrapper
        ''' elements, and the parameter names name their children. Renaming a method or parameter
        ''' therefore changes the wire messages even when the Action stays the same.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CheckUserPrior", ReplyAction:="http://tempuri.org/IOFIService/CheckUserPriorResponse")>  _
        Function CheckUserPrior(ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CheckUserInst", ReplyAction:="http://tempuri.org/IOFIService/CheckUserInstResponse")>  _
        Function CheckUserInst(ByVal id As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetAppVersion", ReplyAction:="http://tempuri.org/IOFIService/GetAppVersionResponse")>  _
        Function GetAppVersion(ByVal appl As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/UpdAppVersion", ReplyAction:="http://tempuri.org/IOFIService/UpdAppVersionResponse")>  _
        Function UpdAppVersion(ByVal appl As String, ByVal version As String, ByVal id As String) As String
        
        ''' <summary>
        ''' IsOneWay is not set, so Sub operations are request-reply like the Functions: the caller
        ''' waits for an empty reply and still sees faults.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/InsInst", ReplyAction:="http://tempuri.org/IOFIService/InsInstResponse")>  _
        Sub InsInst(ByVal sektor As String, ByVal matbr_ofi As String, ByVal naziv As String, ByVal adresa As String, ByVal kontaktlice As String, ByVal email As String, ByVal tel As String, ByVal matbr_drustvoupravuva As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal id As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/SelInst", ReplyAction:="http://tempuri.org/IOFIService/SelInstResponse")>  _
        Function SelInst(ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/UpdInst", ReplyAction:="http://tempuri.org/IOFIService/UpdInstResponse")>  _
        Sub UpdInst(ByVal IKODNBRM As String, ByVal matbr_ofi As String, ByVal naziv As String, ByVal adresa As String, ByVal kontaktlice As String, ByVal email As String, ByVal tel As String, ByVal matbr_drustvoupravuva As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal original_IKODNBRM As String, ByVal original_matbr_izvestuvac As String, ByVal original_datumOd As String, ByVal original_datumdo As String, ByVal id As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/DelInst", ReplyAction:="http://tempuri.org/IOFIService/DelInstResponse")>  _
        Sub DelInst(ByVal IKODNBRM As String, ByVal matbr_izvestuvac As String, ByVal datumOd As String, ByVal datumdo As String, ByVal id As String)
        
        ''' <summary>
        ''' The array parameter is serialized as a repeated-element sequence under the dr element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CheckExistInst", ReplyAction:="http://tempuri.org/IOFIService/CheckExistInstResponse")>  _
        Function CheckExistInst(ByVal dr() As String, ByVal id As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ListSectors", ReplyAction:="http://tempuri.org/IOFIService/ListSectorsResponse")>  _
        Function ListSectors(ByVal id As String) As System.Data.DataTable
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/MatBrDetail", ReplyAction:="http://tempuri.org/IOFIService/MatBrDetailResponse")>  _
        Function MatBrDetail(ByVal matbr As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/FindSektor", ReplyAction:="http://tempuri.org/IOFIService/FindSektorResponse")>  _
        Function FindSektor(ByVal opis As String, ByVal kod As String, ByVal id As String) As String
        
        ''' <summary>
        ''' id sits before decision in this contract, and that position is fixed by the service's
        ''' message layout.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/InsUsers", ReplyAction:="http://tempuri.org/IOFIService/InsUsersResponse")>  _
        Sub InsUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal tel As String, ByVal id As String, ByVal decision As SByte)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/SelUsers", ReplyAction:="http://tempuri.org/IOFIService/SelUsersResponse")>  _
        Function SelUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/UpdUsers", ReplyAction:="http://tempuri.org/IOFIService/UpdUsersResponse")>  _
        Sub UpdUsers(ByVal tel As String, ByVal decision As SByte, ByVal original_IKODNBRM As String, ByVal original_matbr As String, ByVal original_originator As String, ByVal id As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/DelUsers", ReplyAction:="http://tempuri.org/IOFIService/DelUsersResponse")>  _
        Sub DelUsers(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal id As String)
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CheckExistUser", ReplyAction:="http://tempuri.org/IOFIService/CheckExistUserResponse")>  _
        Function CheckExistUser(ByVal IKODNBRM As String, ByVal matbr As String, ByVal originator As String, ByVal id As String) As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ProveriRok", ReplyAction:="http://tempuri.org/IOFIService/ProveriRokResponse")>  _
        Function ProveriRok(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal id As String) As String
        
        ''' <summary>
        ''' sendXMLSignedData starts in lowercase while SendXMLSignedReport does not. Both spellings
        ''' are part of the contract, so changing the case breaks matching with the service.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/sendXMLSignedData", ReplyAction:="http://tempuri.org/IOFIService/sendXMLSignedDataResponse")>  _
        Function sendXMLSignedData(ByVal doc As String, ByVal rpt As String, ByVal uname As String, ByVal password As String, ByVal domain As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CheckReportOFI1", ReplyAction:="http://tempuri.org/IOFIService/CheckReportOFI1Response")>  _
        Function CheckReportOFI1(ByVal IKODNBRM As String, ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/SendXMLSignedReport", ReplyAction:="http://tempuri.org/IOFIService/SendXMLSignedReportResponse")>  _
        Function SendXMLSignedReport(ByVal doc As String, ByVal uname As String, ByVal password As String, ByVal domain As String, ByVal datum As String, ByVal IKODNBRM As String, ByVal rpt As String, ByVal id As String) As String
        
        ''' <summary>
        ''' datum is declared as Date only in this operation, which makes its message element an
        ''' xs:dateTime rather than a string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetReportOFI1", ReplyAction:="http://tempuri.org/IOFIService/GetReportOFI1Response")>  _
        Function GetReportOFI1(ByVal datum As Date, ByVal IKODNBRM As String, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/InsDLrequest", ReplyAction:="http://tempuri.org/IOFIService/InsDLrequestResponse")>  _
        Function InsDLrequest(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal vidDozvola As Byte, ByVal zabeleska As String, ByVal uname As String, ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/UpdDLrequest", ReplyAction:="http://tempuri.org/IOFIService/UpdDLrequestResponse")>  _
        Function UpdDLrequest(ByVal IKODNBRM As String, ByVal rpt As String, ByVal datum As String, ByVal datumBaranje As String, ByVal vidDozvola As Byte, ByVal datumDozvolaDo As String, ByVal status As Byte, ByVal odgovoril As String, ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal zabNORVANIA As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/SelDL", ReplyAction:="http://tempuri.org/IOFIService/SelDLResponse")>  _
        Function SelDL(ByVal flag As Byte, ByVal prior As Byte, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/SendOnlyMail", ReplyAction:="http://tempuri.org/IOFIService/SendOnlyMailResponse")>  _
        Function SendOnlyMail(ByVal sender As String, ByVal recepient As String, ByVal subject As String, ByVal message As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/FindMail", ReplyAction:="http://tempuri.org/IOFIService/FindMailResponse")>  _
        Function FindMail(ByVal user As String, ByVal IKODNBRM As String, ByVal id As String) As String
        
        ''' <summary>
        ''' This operation and the next differ only in name and Action, since their parameter and
        ''' return types are identical.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ListNepreneseniIzvestai", ReplyAction:="http://tempuri.org/IOFIService/ListNepreneseniIzvestaiResponse")>  _
        Function ListNepreneseniIzvestai(ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ListNepreneseniPodatoci", ReplyAction:="http://tempuri.org/IOFIService/ListNepreneseniPodatociResponse")>  _
        Function ListNepreneseniPodatoci(ByVal datum As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/InstReportTransfer", ReplyAction:="http://tempuri.org/IOFIService/InstReportTransferResponse")>  _
        Function InstReportTransfer(ByVal datum As String, ByVal IKODNBRM As String, ByVal rpt As String, ByVal id As String) As System.Data.DataSet
        
        ''' <summary>
        ''' CertKontrola, ValidateUser, GetOriginator and CertKontrolaUpload declare no id
        ''' parameter, unlike most operations here.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CertKontrola", ReplyAction:="http://tempuri.org/IOFIService/CertKontrolaResponse")>  _
        Function CertKontrola(ByVal xmlTeskt As String, ByVal IKODNBRM As String, ByVal first As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ValidateUser", ReplyAction:="http://tempuri.org/IOFIService/ValidateUserResponse")>  _
        Function ValidateUser(ByVal originator As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetOriginator", ReplyAction:="http://tempuri.org/IOFIService/GetOriginatorResponse")>  _
        Function GetOriginator(ByVal xmlTeskt As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/CertKontrolaUpload", ReplyAction:="http://tempuri.org/IOFIService/CertKontrolaUploadResponse")>  _
        Function CertKontrolaUpload(ByVal xmlTeskt As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetUserDetail", ReplyAction:="http://tempuri.org/IOFIService/GetUserDetailResponse")>  _
        Function GetUserDetail(ByVal originator As String, ByVal id As String) As String
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/UsersNotAnswered", ReplyAction:="http://tempuri.org/IOFIService/UsersNotAnsweredResponse")>  _
        Function UsersNotAnswered(ByVal id As String) As System.Data.DataSet
        
        ''' <summary>
        ''' GetIPData and ReturnIPData are the only parameterless operations, so their request
        ''' bodies carry only the wrapper element.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetIPData", ReplyAction:="http://tempuri.org/IOFIService/GetIPDataResponse")>  _
        Function GetIPData() As Boolean
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/ReturnIPData", ReplyAction:="http://tempuri.org/IOFIService/ReturnIPDataResponse")>  _
        Function ReturnIPData() As String
        
        ''' <summary>
        ''' Like the other DataSet operations, this returns a DataSet whose schema arrives with the
        ''' reply.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IOFIService/GetDanocni", ReplyAction:="http://tempuri.org/IOFIService/GetDanocniResponse")>  _
        Function GetDanocni(ByVal expr As String, ByVal id As String) As System.Data.DataSet
    End Interface
End Namespace
