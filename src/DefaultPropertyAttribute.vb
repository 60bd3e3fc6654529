''' <summary>
''' Attribute that takes a name at construction and keeps it privately.
''' </summary>
Friend NotInheritable Class DefaultPropertyAttribute
    Inherits Attribute
    Private _name As String
    Sub New(ByVal name As String)
        _name = name
    End Sub
End Class
