' On load, binds the grid to the first table of users not answered for MainWindow.originator.
Imports NorbeVio.OFIServiceReference
Class wNotAnswered

    Dim proxy As New OFIServiceClient

    Private Sub Window_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded

        ResultsGrid.DataContext = proxy.UsersNotAnswered(MainWindow.originator).Tables(0)

    End Sub

End Class
