' Stand-in for the Extended WPF Toolkit's BusyIndicator: while IsBusy, BusyContent is shown over the content.

''' <summary>
''' A ContentControl that lays BusyContent, through BusyContentTemplate, over its content while
''' IsBusy is True. Its look is the default style in Themes/Generic.xaml.
''' </summary>
Public Class BusyIndicator
    Inherits ContentControl

    Public Shared ReadOnly IsBusyProperty As DependencyProperty = DependencyProperty.Register("IsBusy", GetType(Boolean), GetType(BusyIndicator), New PropertyMetadata(False))
    Public Shared ReadOnly BusyContentProperty As DependencyProperty = DependencyProperty.Register("BusyContent", GetType(Object), GetType(BusyIndicator), New PropertyMetadata(Nothing))
    Public Shared ReadOnly BusyContentTemplateProperty As DependencyProperty = DependencyProperty.Register("BusyContentTemplate", GetType(DataTemplate), GetType(BusyIndicator), New PropertyMetadata(Nothing))

    Shared Sub New()
        DefaultStyleKeyProperty.OverrideMetadata(GetType(BusyIndicator), New FrameworkPropertyMetadata(GetType(BusyIndicator)))
    End Sub

    Public Property IsBusy As Boolean
        Get
            Return CBool(GetValue(IsBusyProperty))
        End Get
        Set(value As Boolean)
            SetValue(IsBusyProperty, value)
        End Set
    End Property

    Public Property BusyContent As Object
        Get
            Return GetValue(BusyContentProperty)
        End Get
        Set(value As Object)
            SetValue(BusyContentProperty, value)
        End Set
    End Property

    Public Property BusyContentTemplate As DataTemplate
        Get
            Return CType(GetValue(BusyContentTemplateProperty), DataTemplate)
        End Get
        Set(value As DataTemplate)
            SetValue(BusyContentTemplateProperty, value)
        End Set
    End Property

End Class
