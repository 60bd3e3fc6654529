''' <summary>
''' Class attribute, inherited and allowed once per class, that carries a read-only name given when
''' applied.
''' </summary>
<AttributeUsage(AttributeTargets.Class, Inherited:=True, AllowMultiple:=False)> _
Public Class ItemDefAttribute
    Inherits Attribute
    Dim _Name As String
    Sub New(ByVal Name As String)
        _Name = Name
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return _Name
        End Get
    End Property
End Class
