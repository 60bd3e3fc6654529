Imports Xunit

Public Class CertificateTests
    ''' <summary>
    ''' The subject packs the awkward cases: a value holding '=', which must split only at the first
    ''' '=', and a second CN, which must not replace the first, since imeprezime is expected to stay
    ''' Ana Petrova.
    ''' </summary>
    Private Const Subject As String = "CN=Ana Petrova, SERIALNUMBER=123=A, E=ana@bank.example, OU=IT, O=Bank, G=Ana, SN=Petrova, C=MK, CN=Second"

    <Fact>
    Public Sub SubjectFillsAFieldPerKey()
        Dim cert As New Certificate(Subject)

        Assert.Equal(Subject, cert.originator)
        Assert.Equal("Ana Petrova", cert.imeprezime)
        Assert.Equal("123=A", cert.RegistrationNumber)
        Assert.Equal("ana@bank.example", cert.email)
        Assert.Equal("IT", cert.OrganizationalUnit)
        Assert.Equal("Bank", cert.Organization)
        Assert.Equal("Ana", cert.GivenName)
        Assert.Equal("Petrova", cert.prezime)
        Assert.Equal("MK", cert.Country)
        Assert.False(cert.CertError)
    End Sub

    <Fact>
    Public Sub IssuerConstructorParsesTheSameWay()
        ' The two-argument form takes the issuer first and the subject second.
        Dim cert As New Certificate("CN=Issuing CA", Subject)

        Assert.Equal("CN=Issuing CA", cert.issuer)
        Assert.Equal("Ana Petrova", cert.imeprezime)
        Assert.Equal("123=A", cert.RegistrationNumber)
        Assert.Equal("ana@bank.example", cert.email)
        Assert.False(cert.CertError)
    End Sub

    <Theory>
    <InlineData("CN=Ana, E=ana@bank.example")>
    <InlineData("CN=Ana, SERIALNUMBER=123")>
    <InlineData("SERIALNUMBER=123, E=ana@bank.example")>
    Public Sub MissingSerialNumberEmailOrCommonNameIsAnError(ByVal subjectName As String)
        Assert.True(New Certificate(subjectName).CertError)
        Assert.True(New Certificate("CN=Issuing CA", subjectName).CertError)
    End Sub

    <Fact>
    Public Sub CommaInsideAValueStaysInThatValue()
        ' Here each comma is followed by text with no '=', so it is expected to belong to the
        ' previous value instead of starting a new key.
        Const commaSubject As String = "CN=Petrova, Ana, O=Bank, Inc., SERIALNUMBER=123, E=ana@bank.example"

        Dim cert As New Certificate(commaSubject)
        Assert.Equal("Petrova, Ana", cert.imeprezime)
        Assert.Equal("Bank, Inc.", cert.Organization)
        Assert.False(cert.CertError)
        Assert.Equal("Bank, Inc.", New Certificate("CN=Issuing CA", commaSubject).Organization)
    End Sub

    <Fact>
    Public Sub UnknownKeyIsNoErrorOnceTheRequiredKeysStand()
        Assert.False(New Certificate("L=Skopje, CN=Ana, SERIALNUMBER=123, E=ana@bank.example").CertError)
    End Sub
End Class
