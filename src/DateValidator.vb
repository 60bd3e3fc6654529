Imports System.Windows
Imports System.Windows.Controls
Imports System.Globalization
Imports System.Threading

Public Class DateValidator
    Inherits ValidationRule

    Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult

        ' MKD-language ; dd.MM.YYYY

        Dim oldCulture As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' IsDate parses with the current thread culture, so that culture is replaced before
        ' checking; the cultureInfo argument is not read.
        Thread.CurrentThread.CurrentCulture = New MKDCultureInfo()

        Dim str As String
        ' value must not be Nothing, or ToString throws.
        str = value.ToString()

        ' An empty entry gets its own message, separate from the bad-format one. The old culture
        ' is put back on every return.
        Try
            If str.Length = 0 Then
                Return New ValidationResult(False, " Внесете датум ")
            ElseIf Not IsDate(str) Then
                Return New ValidationResult(False, " Внесете датум во формат dd.MM.yyyy ")
            Else
                Return New System.Windows.Controls.ValidationResult(True, Nothing)
            End If
        Finally
            Thread.CurrentThread.CurrentCulture = oldCulture
        End Try
    End Function
End Class
