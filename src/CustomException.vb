''' <summary>
''' A plain object, not an Exception subclass, holding a message string in a public field.
''' </summary>
Public Class CustomException
    Public _msg As String

    Public Sub New(ByVal msg As String)
        _msg = msg
    End Sub

End Class
