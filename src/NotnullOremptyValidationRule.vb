' WPF validation rule that fails on a missing or empty value, building its error text from a fixed
' prefix followed by the configurable ErrorMessage.
Imports System.Windows.Controls
Imports System.Globalization

Public Class NotnullOremptyValidationRule
    Inherits ValidationRule
    Private m_ErrorMessage As String
    Public Property ErrorMessage() As String
        Get
            Return m_ErrorMessage
        End Get
        Set(ByVal value As String)
            m_ErrorMessage = value
        End Set
    End Property

    Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As CultureInfo) As ValidationResult
        ' Whitespace-only text passes, since only a zero length after ToString fails.
        If IsNothing(value) OrElse value.ToString().Length = 0 Then
            Return New ValidationResult(False, "Внесете " & m_ErrorMessage)
        Else
            Return New ValidationResult(True, Nothing)
        End If
    End Function
End Class
