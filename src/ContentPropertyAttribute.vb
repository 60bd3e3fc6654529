''' <summary>
''' The controls below use System.Windows.Markup.ContentProperty rather than this type.
''' </summary>
Friend NotInheritable Class ContentPropertyAttribute
    Inherits Attribute
    Private _p1 As String
    Public Sub New(p1 As String)
        _p1 = p1
    End Sub
End Class
