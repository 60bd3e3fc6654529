''' <summary>
''' Holds the identity fields of a certificate, either passed in one by one or parsed out of a
''' distinguished-name string made of comma-separated key=value parts. Both parsing constructors run
''' the same loop, matching keys such as SERIALNUMBER, E, CN, G and SN to their fields. The
''' two-argument one also records the issuer. Each constructor that takes arguments sets the error
''' flag from which identity fields are still unset. Every field can be rewritten afterwards through
''' its property.
''' </summary>
Public Class Certificate

    ''' <summary>
    ''' Leaves every field Nothing and the error flag False, so callers fill the object through its
    ''' properties.
    ''' </summary>
    Public Sub New()

    End Sub
    ''issuer = izdava(sostojba/subject , originator = Subjectdn(sigurnosen potpisnik ), MB = sertifikatski broj 
    Public Sub New(ByVal issuer As String, ByVal originator As String, ByVal MB As String, ByVal email As String, ByVal ime As String, ByVal prezime As String, ByVal imeprezime As String, ByVal OU As String, ByVal O As String, ByVal C As String)
        _issuer = issuer
        _originator = originator
        _MB = MB
        _email = email
        _ime = ime
        _prezime = prezime
        _imeprezime = imeprezime

        _ou = OU
        _o = O
        _c = C

        ' In this constructor only a missing serial number raises the error flag; email and name
        ' are taken as given.
        _Error = IsNothing(_MB)
    End Sub
    ''' <summary>
    ''' Parses a subject string into the fields and keeps the whole string as the originator; parts
    ''' whose key is not recognised are not stored in any field.
    ''' </summary>
    Public Sub New(ByVal originator As String)
        Dim part As String
        ' Splits only at a comma that a key and "=" follow, so a value that itself contains a
        ' comma stays whole.
        Dim parts() As String = Text.RegularExpressions.Regex.Split(originator, ",(?=\s*[\w.]+=)")
        Dim key As String

        _originator = originator

        ' Parts that are empty or only whitespace are skipped before any "=" lookup.
        For Each part In parts
            If part.Trim <> "" Then
                ' The key is the text before the first "=", with leading spaces removed, so "
                ' OU=Sales" gives "OU"; a part without "=" makes InStr return 0 and Left receive
                ' -1, which throws.
                key = LTrim(Left(part, InStr(part, "=", CompareMethod.Text) - 1))
                If key = "SERIALNUMBER" Then
                    ' The value is everything after the first "=", untrimmed, so
                    ' "SERIALNUMBER=12=3" stores "12=3".
                    _MB = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "E" Then
                    _email = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "OU" Then
                    _ou = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "O" Then
                    _o = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "G" Then
                    _ime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "SN" Then
                    _prezime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "CN" Then
                    ' Only the first CN part is kept; later CN parts leave the stored name
                    ' unchanged.
                    If IsNothing(_imeprezime) Then
                        _imeprezime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                    End If
                ElseIf key = "C" Then
                    _c = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                Else
                    _Error = True
                End If

                ' Recomputed after every non-blank part, so the final value reflects only whether
                ' serial number, email and CN name are present once the whole string is read;
                ' "CN=X, SERIALNUMBER=1" ends True because no E part appeared.
                _Error = IsNothing(_MB) Or IsNothing(email) Or IsNothing(imeprezime)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Same parsing as the one-argument constructor, plus storing the issuer string unchanged.
    ''' </summary>
    Public Sub New(ByVal issuer As String, ByVal originator As String)
        Dim part As String
        Dim parts() As String = Text.RegularExpressions.Regex.Split(originator, ",(?=\s*[\w.]+=)")
        Dim key As String

        _originator = originator
        _issuer = issuer

        For Each part In parts
            If part.Trim <> "" Then
                key = LTrim(Left(part, InStr(part, "=", CompareMethod.Text) - 1))
                If key = "SERIALNUMBER" Then
                    _MB = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "E" Then
                    _email = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "OU" Then
                    _ou = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "O" Then
                    _o = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "G" Then
                    _ime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "SN" Then
                    _prezime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                ElseIf key = "CN" Then
                    If IsNothing(_imeprezime) Then
                        _imeprezime = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                    End If
                ElseIf key = "C" Then
                    _c = Mid(part, InStr(part, "=", CompareMethod.Text) + 1)
                Else
                    _Error = True
                End If

                ' As in the one-argument constructor, the last non-blank part decides the flag:
                ' True when the serial number, email or CN name is still missing.
                _Error = IsNothing(_MB) Or IsNothing(email) Or IsNothing(imeprezime)
            End If
        Next

    End Sub
    Private _issuer As String
    Public Property issuer() As String
        Get
            Return _issuer
        End Get
        Set(ByVal value As String)
            _issuer = value
        End Set
    End Property
    Private _originator As String
    Public Property originator() As String
        Get
            Return _originator
        End Get
        Set(ByVal value As String)
            _originator = value
        End Set
    End Property
    ''' <summary>
    ''' Serial number taken from the SERIALNUMBER key or passed directly, exposed as
    ''' RegistrationNumber.
    ''' </summary>
    Private _MB As String
    Public Property RegistrationNumber() As String
        Get
            Return _MB
        End Get
        Set(ByVal value As String)
            _MB = value
        End Set
    End Property
    Private _email As String
    Public Property email() As String
        Get
            Return _email
        End Get
        Set(ByVal value As String)
            _email = value
        End Set
    End Property
    Private _ou As String
    Public Property OrganizationalUnit() As String
        Get
            Return _ou
        End Get
        Set(ByVal value As String)
            _ou = value
        End Set
    End Property
    Private _o As String
    Public Property Organization() As String
        Get
            Return _o
        End Get
        Set(ByVal value As String)
            _o = value
        End Set
    End Property
    Private _c As String
    Public Property Country() As String
        Get
            Return _c
        End Get
        Set(ByVal value As String)
            _c = value
        End Set
    End Property
    ''' <summary>
    ''' Given name from the G key.
    ''' </summary>
    Private _ime As String
    Public Property GivenName() As String
        Get
            Return _ime
        End Get
        Set(ByVal value As String)
            _ime = value
        End Set
    End Property
    ''' <summary>
    ''' Surname from the SN key.
    ''' </summary>
    Private _prezime As String
    Public Property prezime() As String
        Get
            Return _prezime
        End Get
        Set(ByVal value As String)
            _prezime = value
        End Set
    End Property
    ''' <summary>
    ''' Full name from the first CN part, or as passed to the ten-argument constructor.
    ''' </summary>
    Private _imeprezime As String
    Public Property imeprezime() As String
        Get
            Return _imeprezime
        End Get
        Set(ByVal value As String)
            _imeprezime = value
        End Set
    End Property
    ''' <summary>
    ''' Set by the constructors from missing identity fields; callers may overwrite it through
    ''' CertError.
    ''' </summary>
    Private _Error As Boolean
    Public Property CertError() As Boolean
        Get
            Return _Error
        End Get
        Set(ByVal value As Boolean)
            _Error = value
        End Set
    End Property
End Class
