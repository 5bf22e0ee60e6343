' Stand-in for the Extended WPF Toolkit's IntegerUpDown: a TextBox whose nullable Integer Value follows its Text.

''' <summary>
''' A TextBox with a nullable Integer Value that binds two-way by default. Value and Text stay in
''' step: empty text clears Value, and a number below Minimum leaves Value as it was.
''' </summary>
Public Class IntegerUpDown
    Inherits TextBox

    Public Shared ReadOnly ValueProperty As DependencyProperty = DependencyProperty.Register("Value", GetType(Nullable(Of Integer)), GetType(IntegerUpDown), New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, AddressOf OnValueChanged))
    Public Shared ReadOnly MinimumProperty As DependencyProperty = DependencyProperty.Register("Minimum", GetType(Integer), GetType(IntegerUpDown), New PropertyMetadata(Integer.MinValue))

    Public Property Value As Nullable(Of Integer)
        Get
            Return CType(GetValue(ValueProperty), Nullable(Of Integer))
        End Get
        Set(value As Nullable(Of Integer))
            SetValue(ValueProperty, value)
        End Set
    End Property

    Public Property Minimum As Integer
        Get
            Return CInt(GetValue(MinimumProperty))
        End Get
        Set(value As Integer)
            SetValue(MinimumProperty, value)
        End Set
    End Property

    Private Shared Sub OnValueChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim upDown As IntegerUpDown = DirectCast(d, IntegerUpDown)
        Dim text As String = If(upDown.Value.HasValue, upDown.Value.Value.ToString(), String.Empty)

        If upDown.Text <> text Then
            upDown.Text = text
        End If
    End Sub

    Protected Overrides Sub OnTextChanged(e As TextChangedEventArgs)
        Dim number As Integer

        MyBase.OnTextChanged(e)
        If String.IsNullOrWhiteSpace(Text) Then
            Value = Nothing
        ElseIf Integer.TryParse(Text, number) AndAlso number >= Minimum Then
            Value = number
        End If
    End Sub

End Class
