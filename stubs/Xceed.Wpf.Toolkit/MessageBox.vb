' Stand-in for the Extended WPF Toolkit's MessageBox: hands on to the WPF MessageBox.

Public NotInheritable Class MessageBox

    Public Shared Function Show(messageText As String, caption As String, button As MessageBoxButton, icon As MessageBoxImage) As MessageBoxResult
        Return System.Windows.MessageBox.Show(messageText, caption, button, icon)
    End Function

End Class
