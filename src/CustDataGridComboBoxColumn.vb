''' <summary>
''' Extends the WPF DataGrid combo box column so that strings written as its XAML content go into
''' Columns_CCB, a collection that is also its default designer property. It overrides the base
''' column's hooks for property changes, for building the editing element, for preparing a cell for
''' edit and for committing an edit.
''' </summary>
<System.Windows.Markup.ContentProperty("Columns_CCB")>
<System.ComponentModel.DefaultProperty("Columns_CCB")> _
Public Class CustDataGridComboBoxColumn
    Inherits System.Windows.Controls.DataGridComboBoxColumn

    Dim columns_DG As System.Collections.ObjectModel.ObservableCollection(Of String)
    ''' <summary>
    ''' The content property: XAML adds the column's content to this collection, which is
    ''' created with the column.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public Property Columns_CCB As New System.Collections.ObjectModel.ObservableCollection(Of String)
    Dim comboBox As CustComboBox

    ''' <summary>
    ''' Forwarding e to the base keeps DataGridComboBoxColumn's own reaction to its dependency
    ''' property changes.
    ''' </summary>
    Protected Overrides Sub OnPropertyChanged(ByVal e As System.Windows.DependencyPropertyChangedEventArgs)
        MyBase.OnPropertyChanged(e)
    End Sub
    ''' <summary>
    ''' DataGrid calls this when a cell enters edit mode, to get the element shown while editing.
    ''' </summary>
    Protected Overrides Function GenerateEditingElement(ByVal cell As System.Windows.Controls.DataGridCell, ByVal dataItem As Object) As System.Windows.FrameworkElement

    End Function

    ''' <summary>
    ''' Runs after the editing element exists; the returned value is what DataGrid hands back if the
    ''' edit is cancelled.
    ''' </summary>
    Protected Overrides Function PrepareCellForEdit(ByVal editingElement As System.Windows.FrameworkElement, ByVal editingEventArgs As System.Windows.RoutedEventArgs) As Object

    End Function
    ''' <summary>
    ''' The returned Boolean tells DataGrid whether the edit was committed.
    ''' </summary>
    Protected Overrides Function CommitCellEdit(ByVal editingElement As System.Windows.FrameworkElement) As Boolean

    End Function

End Class
