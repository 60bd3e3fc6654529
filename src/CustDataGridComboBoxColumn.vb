<System.Windows.Markup.ContentProperty("Columns")>
<System.ComponentModel.DefaultProperty("Columns")> _
Public Class CustDataGridComboBoxColumn
    Inherits System.Windows.Controls.DataGridComboBoxColumn

    Dim columns_DG As System.Collections.ObjectModel.ObservableCollection(Of String)
    ''' <summary>
    ''' This is a field, not a property, so WPF bindings cannot target it. It stays Nothing until a
    ''' caller assigns a collection.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Columns_CCB As System.Collections.ObjectModel.ObservableCollection(Of String)
    Dim comboBox As CustComboBox

    Protected Overrides Sub OnPropertyChanged(ByVal e As System.Windows.DependencyPropertyChangedEventArgs)

    End Sub
    Protected Overrides Function GenerateEditingElement(ByVal cell As System.Windows.Controls.DataGridCell, ByVal dataItem As Object) As System.Windows.FrameworkElement

    End Function

    Protected Overrides Function PrepareCellForEdit(ByVal editingElement As System.Windows.FrameworkElement, ByVal editingEventArgs As System.Windows.RoutedEventArgs) As Object

    End Function
    Protected Overrides Function CommitCellEdit(ByVal editingElement As System.Windows.FrameworkElement) As Boolean

    End Function

End Class
