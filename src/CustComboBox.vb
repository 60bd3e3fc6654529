''' <summary>
''' A WPF combo box that holds a list of column names in an observable string collection, marked as
''' the XAML content and default property so child items in markup fill it. A shared method points
''' the default style key at this type.
''' </summary>
<System.Windows.Markup.ContentProperty("P_Columns")>
<System.ComponentModel.DefaultProperty("P_Columns")> _
Public Class CustComboBox
    Inherits System.Windows.Controls.ComboBox

    Const partPopupDataGrid As String = "PART_PopupDataGrid"

    ''' <summary>
    ''' Makes WPF look up a default style keyed on CustComboBox instead of ComboBox;
    ''' OverrideMetadata may be called only once per type.
    ''' </summary>
    Public Shared Sub OverrideDefaultStyleKey()
        System.Windows.FrameworkElement.DefaultStyleKeyProperty.OverrideMetadata(GetType(CustComboBox), New System.Windows.FrameworkPropertyMetadata(GetType(CustComboBox)))
    End Sub
    Dim Columns As System.Collections.ObjectModel.ObservableCollection(Of String) 'potrebno eden property vaka da se najdeni na kraje
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property P_Columns() As System.Collections.ObjectModel.ObservableCollection(Of String)
        Get
            ' Created on first read, so markup and callers always share a single collection.
            If Columns Is Nothing Then
                Columns = New System.Collections.ObjectModel.ObservableCollection(Of String)
            End If
            Return Columns
        End Get
    End Property

    Private popupDataGrid As System.Windows.Controls.DataGrid

End Class
