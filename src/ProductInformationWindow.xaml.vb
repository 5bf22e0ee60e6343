Imports System.Reflection                           ' Accès aux informations de version

''' <summary>
''' Logique d'interaction pour ProductInformationWindow.xaml
''' </summary>
Partial Public Class ProductInformationWindow

    ' INTERFACE FUNCTIONS
    ' ******************************************************************************************

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    '** Initialisation des informations à afficher
    Public Sub Init()
        ' On récupère les informations depuis les attributs du *entry assembly*
        Dim AssemblyEntry As Assembly = Assembly.GetEntryAssembly()

        ' Add information on product windows
        Hyperlink_CompanyProductLink.NavigateUri = New Uri( _
            (CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyCompanyAttribute), False)(0), System.Reflection.AssemblyCompanyAttribute)).Company)
        ' The company string is used both as the link target above and as display text here, so it
        ' must be an absolute URI or New Uri throws. Each lookup takes element 0, so a missing
        ' attribute also throws.
        TextBlock_CompanyProductText.Text = "Develop by" & vbCrLf & _
            (CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyCompanyAttribute), False)(0), System.Reflection.AssemblyCompanyAttribute)).Company
        Label_TitleProductValue.Content = CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), False)(0), System.Reflection.AssemblyTitleAttribute).Title
        Label_DescriptionProductValue.Content = CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyDescriptionAttribute), False)(0), System.Reflection.AssemblyDescriptionAttribute).Description
        Label_ProductValue.Content = CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyProductAttribute), False)(0), System.Reflection.AssemblyProductAttribute).Product
        Hyperlink_CopyrightProductLink.NavigateUri = New Uri(CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyCopyrightAttribute), False)(0), System.Reflection.AssemblyCopyrightAttribute).Copyright)
        TextBlock_CopyrightProductText.Text = CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyCopyrightAttribute), False)(0), System.Reflection.AssemblyCopyrightAttribute).Copyright
        Label_VersionProductValue.Content = CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version.Substring(0, Len(CType(AssemblyEntry.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version) - 2)

        ' Content is typed as Object, so this concatenation is late-bound; a title of "Tool" gives
        ' "Tool's informations".
        Me.Title = (Label_TitleProductValue.Content + "'s informations")

        'Init button BuyMeABeer
        Hyperlink_BuyMeABeer.NavigateUri = New Uri("https://www.paypal.com/cgi-bin/webscr?cmd=_s-xclick&hosted_button_id=YOUR_BUTTON_ID")

    End Sub

    ' EVENT FUNCTIONS
    ' ******************************************************************************************
    '** Function open calling application in HYPERLINK control
    Private Sub Hyperlink_RequestNavigate(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.RequestNavigateEventArgs)
        ' UseShellExecute hands the URI to the system's default handler instead of treating it as
        ' a path to an executable.
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(e.Uri.AbsoluteUri) With {.UseShellExecute = True})
        ' Marks the event handled so that it stops routing once the link has been opened.
        e.Handled = True
    End Sub

    '** Button "Close"
    Private Sub Button_Ok_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)
        Me.Close()
    End Sub

End Class
