' Holds two data templates, settable from XAML, through plain backing fields; the class inherits
' RowDefinition and adds nothing else.
Imports System.Windows

Public Class StatusTemplateSelector
    Inherits System.Windows.Controls.RowDefinition
    Private m_OdobrenoTemplate As DataTemplate
    Private m_OdbienoTemplate As DataTemplate
    Public Property OdobrenoTemplate() As DataTemplate
        Get
            Return m_OdobrenoTemplate
        End Get
        Set(ByVal value As DataTemplate)
            m_OdobrenoTemplate = value
        End Set
    End Property

    Public Property OdbienoTemplate() As DataTemplate
        Get
            Return m_OdbienoTemplate
        End Get
        Set(ByVal value As DataTemplate)
            m_OdbienoTemplate = value
        End Set
    End Property

End Class
