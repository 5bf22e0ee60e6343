' Stand-in for the Extended WPF Toolkit's WatermarkTextBox: a TextBox that shows Watermark while it is empty.

''' <summary>
''' A TextBox whose Watermark is shown, from the default style in Themes/Generic.xaml, while Text is empty.
''' </summary>
Public Class WatermarkTextBox
    Inherits TextBox

    Public Shared ReadOnly WatermarkProperty As DependencyProperty = DependencyProperty.Register("Watermark", GetType(Object), GetType(WatermarkTextBox), New PropertyMetadata(Nothing))

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(WatermarkTextBox), New FrameworkPropertyMetadata(GetType(WatermarkTextBox)))
    End Sub

    Public Property Watermark As Object
        Get
            Return GetValue(WatermarkProperty)
        End Get
        Set(value As Object)
            SetValue(WatermarkProperty, value)
        End Set
    End Property

End Class
