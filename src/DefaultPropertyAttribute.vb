''' <summary>
''' Visible only inside this assembly and cannot be subclassed.
''' </summary>
Friend NotInheritable Class DefaultPropertyAttribute
    Inherits Attribute
    Private _p1 As String
    Sub New(ByVal p1 As String)
        _p1 = p1
    End Sub
End Class
