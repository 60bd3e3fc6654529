''' <summary>
''' Attribute that stores one name string privately and exposes no way to read it.
''' </summary>
Friend NotInheritable Class ContentPropertyAttribute
    Inherits Attribute
    Private _name As String
    Public Sub New(name As String)
        _name = name
    End Sub
End Class
