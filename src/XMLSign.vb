Imports System.Configuration
Imports System.Security.Cryptography.Xml
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml

Public Class XMLSign
    ''' <summary>
    ''' These fields are shared by all calls, and each call overwrites them.
    ''' </summary>
    Private Shared defaultCert As String
    Private Shared storeToOpen As String
    ''' <summary>
    ''' Holds the certificate picked by the last call, so callers can read it after signing.
    ''' </summary>
    Public Shared Property cert As X509Certificate2
    Private Shared _Issuer As String
    Public Shared Function SignXMLDocument(document As XmlDocument, store As String, defCert As String) As XmlDocument

        Try
            defaultCert = defCert
            storeToOpen = store
            Dim st As X509Store
            ' Only these two store names are accepted; any other value throws before a store is
            ' opened.
            Select Case storeToOpen
                Case "CurrentUserStore"
                    st = New X509Store("MY", StoreLocation.CurrentUser)
                Case "LocalMachineStore"
                    st = New X509Store("MY", StoreLocation.LocalMachine)
                Case Else
                    Throw New Exception("Непознат certificate store.")
            End Select
            ' OpenExistingOnly means a missing store raises an error instead of being created.
            st.Open(OpenFlags.ReadOnly Or OpenFlags.OpenExistingOnly)

            ' In VB, Nothing compares equal to "", so a null name also opens the picker.
            If defCert <> "" Then
                'Find the default certificate by its subject name
                Try
                    ' Subject-name search matches substrings, and validOnly False also returns
                    ' expired or untrusted certificates.
                    Dim findRes As X509Certificate2Collection = st.Certificates.Find(X509FindType.FindBySubjectName, defaultCert, False)
                    If findRes.Count = 0 Then
                        Throw New Exception("Не постои " & defaultCert & " во " & storeToOpen)
                    End If
                    cert = Nothing
                    For index = 0 To findRes.Count - 1

                        ' The extension is looked up by its OID, which no system language changes.
                        Dim keyUsage As X509KeyUsageExtension = DirectCast(findRes(index).Extensions("2.5.29.15"), X509KeyUsageExtension)
                        ' A key usage that includes DigitalSignature matches, whatever other flags
                        ' it carries; a certificate without the extension is skipped.
                        If keyUsage IsNot Nothing AndAlso (keyUsage.KeyUsages And X509KeyUsageFlags.DigitalSignature) = X509KeyUsageFlags.DigitalSignature Then
                            cert = findRes(index)
                            Exit For
                        End If
                    Next
                    If cert Is Nothing Then Throw New Exception("Не постои " & defaultCert & " во " & storeToOpen)
                Catch ex As Exception
                    Throw ex
                End Try

            Else
                'Give user options to choose a certificate

                Dim scollection As X509Certificate2Collection = st.Certificates
                ' Cancelling the dialog yields an empty collection, so index 0 throws and the
                ' outer handler reports it.
                Dim findRes As X509Certificate2Collection = X509Certificate2UI.SelectFromCollection(scollection, "Izberi X509 Sertifikat", "Izberi X509 Sertifikat za potis.", X509SelectionFlag.SingleSelection)
                cert = findRes(0)

            End If

            st.Close()
            '###########################################################################################################
            ' Create a SignedXml object

            Dim signedXml As New SignedXml(document)
            ' The certificate must carry an accessible RSA private key.
            Dim rsaKey As System.Security.Cryptography.RSA = cert.PrivateKey

            ' Add the key to the SignedXml document 
            signedXml.SigningKey = rsaKey

            ' Create a reference to be signed
            Dim reference As New Reference()
            ' The document must contain an element with Id "Data", or ComputeSignature fails.
            reference.Uri = "#Data"

            ' Add an enveloped transformation to the reference.

            reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
            ' Add the reference to the SignedXml object.
            signedXml.AddReference(reference)


            ''######################################################
            'Create a KeyInfo element that contains information about the certificate to be used for signature verification. 
            'But create the KeyInfo element only once, 
            'obtain the KeyInfo XML from the SignedXml object directly after creating the X509Certificate object and append the KeyInfo XML to the document.

            Dim keyInfo As New KeyInfo()
            ' Embeds the signer certificate so a verifier can check the signature without a
            ' separate key.
            Dim x509Data As KeyInfoX509Data = New KeyInfoX509Data(cert)
            keyInfo.AddClause(x509Data)
            signedXml.KeyInfo = keyInfo
            ''#########################################################

            'Compute the signature. This will also produce the KeyInfo XML
            signedXml.ComputeSignature()

            Dim xmlSignature As XmlElement = signedXml.GetXml()
            '########################################################
            'Import the KeyInfo XML into the target document and append the resulting XML object to the signature element's children

            Dim xmlDigitalSignature As XmlNode = document.ImportNode(xmlSignature, True)

            ' The signature goes last inside the root, and the enveloped transform excludes it
            ' from the digest.
            Dim root As XmlElement = document.DocumentElement

            '########################################################

            root.InsertAfter(xmlDigitalSignature, root.LastChild)
            ' Keeps a later Save from reindenting, which would change the signed content.
            document.PreserveWhitespace = True

            Return document
        Catch ex As Exception
            ' Shows the error here and still rethrows it, so the caller must handle it as well.
            MsgBox(ex.Message)
            Throw ex

        End Try

    End Function
    Public Shared ReadOnly Property Issuer() As String
        Get
            Dim kluc As New AppSettingsReader
            ' Read on every access; a missing "Issuer" key throws.
            _Issuer = kluc.GetValue("Issuer", GetType(System.String))
            Return _Issuer
        End Get
    End Property
End Class
