Imports System.Security.Cryptography
Imports System.Windows.Markup
Imports System.ComponentModel
Imports System.Windows.Threading
Imports System.ComponentModel.Design

Partial Public Class MainWindow

    Private mInfoVM As InfoViewModel
    ''' <summary>
    ''' One field is shared by the load and manual send workers, and mBackgroundWorkerAuto holds the
    ''' automatic check's. Starting a new worker replaces the reference, which is why the completion
    ''' handlers compare it with the sender.
    ''' </summary>
    Private mBackgroundWorker As BackgroundWorker
    Private mBackgroundWorkerAuto As BackgroundWorker
    ''' <summary>
    ''' True stops the automatic check from restarting itself. Only a confirmed start resets it
    ''' to False.
    ''' </summary>
    Private mStopMailAuto As Boolean
    Private mNotifyIcon As System.Windows.Forms.NotifyIcon
    Private mCredentialAlreadyVerify As Boolean = False

    ''' <summary>
    ''' These are dependency properties so that the ProgressBar inside the BusyContentTemplate
    ''' can bind to them through RelativeSource AncestorType=Window.
    ''' </summary>
    Public Shared ReadOnly BusyProgressValueProperty As DependencyProperty = DependencyProperty.Register("BusyProgressValue", GetType(Double), GetType(MainWindow), New PropertyMetadata(0R))
    Public Shared ReadOnly BusyProgressMaximumProperty As DependencyProperty = DependencyProperty.Register("BusyProgressMaximum", GetType(Double), GetType(MainWindow), New PropertyMetadata(0R))

    Public Property BusyProgressValue() As Double
        Get
            Return CDbl(GetValue(BusyProgressValueProperty))
        End Get
        Set(ByVal value As Double)
            SetValue(BusyProgressValueProperty, value)
        End Set
    End Property

    Public Property BusyProgressMaximum() As Double
        Get
            Return CDbl(GetValue(BusyProgressMaximumProperty))
        End Get
        Set(ByVal value As Double)
            SetValue(BusyProgressMaximumProperty, value)
        End Set
    End Property

    Private Function GetVersion() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name & " - v. " & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major.ToString() & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor.ToString() & "." & System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build.ToString()
    End Function

    '-----------------------
    'Funzione:  Invio il mail con le informazioni
    'Parametri: 1) testoAggiuntivo al messaggio da inviare
    '           2) verificaSeInviare swtich che abilita o meno il controllo se inviare o meno il messagio
    '           3) sendInfoAutomatic bandiera per l'invio automatico che gestisce quando l'email deve scattare
    'Ritorna:   True se la mail è stata inviata altrimenti False
    '-----------------------
    Private Function SendInfo(Optional ByVal testoAggiuntivo As String = "", Optional ByVal verificaSeInviare As Boolean = False, Optional ByVal sendInfoAutomatic As Boolean = False) As Boolean
        Dim email As New Email()
        Dim body As String = String.Empty

        'Se l'invio automatico è attivo e il parametro booleano per l'invio è disabilitato vai 
        'a verificare se sono cambiate le informazioni: se sono uguali esci senza inviare nulla
        If verificaSeInviare AndAlso GetInfo() = False Then
            ' Returning True here means "nothing to do", not "sent". DoWorkAuto treats only
            ' False as a failure, so an unchanged WAN address keeps the automatic cycle
            ' running.
            Return True
        End If

        ' The email text is built from the labels' current content, so changing their captions
        ' in XAML changes the message. A manual send uses the values last loaded and does not
        ' query the network again.
        body = "<font size=3 face=verdana color=darkred><b>" & Config.GetValueAppSetting("MailSubject") & " " & testoAggiuntivo & "</b></font><br /><br />" &
                    "- <font size=2 face=verdana>" & Me.Label_WANIP.Content.ToString() & " " & Me.Label_WANIPValue.Content.ToString() & "</font><br /><br />" &
                    "- <font size=2 face=verdana>" & Me.Label_LANIP.Content.ToString() & " " & Me.Label_LANIPValue.Content.ToString() & "</font><br /><br />" &
                    "- <font size=2 face=verdana>" & Me.Label_GatewayIP.Content.ToString() & " " & Me.Label_GatewayIPValue.Content.ToString() & "</font><br /><br />"

        If email.Invia(Config.GetValueAppSetting("MailSubject"), body, Me.TextBox_EmailFrom.Text, New Dictionary(Of String, String)() From {
                {"To", Me.TextBox_EmailTo.Text}
            }, Me.TextBox_Server.Text, CBool(Me.CheckBox_SMTPAuthentication.IsChecked), Me.TextBox_Port.Text, Me.TextBox_PasswordEmailFrom.Password, Not sendInfoAutomatic, verificaSeInviare) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function GetInfo() As Boolean
        Dim network As New Network()
        Dim isModify As Boolean = True

        ' The first call builds the view model from the network and the configuration and
        ' always returns True, so SetDataContext runs after the initial load.
        If mInfoVM Is Nothing Then
            'Prima volta che invoco questa funzione: riempio la classe con le info
            Dim infoData As New InfoData()

            infoData.LanIP = network.LanIP
            infoData.WanIP = network.WanIP
            infoData.DefaultGatewayIP = network.DefaultGatewayIP

            'Informazioni email da Config
            infoData.Ssl = Convert.ToBoolean(Config.GetValueAppSetting("SSL").ToString())
            infoData.EmailFrom = Config.GetValueAppSetting("MailFrom")
            infoData.Server = Config.GetValueAppSetting("SMTP")
            ' SavePswd, like SSL above, must hold text that Convert.ToBoolean accepts, such as
            ' the True or False written by SovrascriviConfig.
            infoData.SavePassword = Convert.ToBoolean(Config.GetValueAppSetting("SavePswd").ToString())
            infoData.Password = Config.GetValueAppSetting("MailPswd")

            ' An empty stored password stays empty and is not passed to Decode.
            If Not String.IsNullOrEmpty(infoData.Password) Then
                Dim crypt As New Crypt()
                infoData.Password = crypt.Decode(infoData.Password)
            End If

            ' PortSMTP and timeout must hold whole numbers for CInt.
            infoData.Port = CInt(Config.GetValueAppSetting("PortSMTP"))
            infoData.EmailTo = Config.GetValueAppSetting("MailTo")
            infoData.Timeout = CInt(Config.GetValueAppSetting("timeout"))

            mInfoVM = New InfoViewModel(infoData)
        Else
            'Le info sono già state recuperate: posso verificare se c è qualcosa di nuovo
            If String.Compare(mInfoVM.WanIP, network.WanIP) <> 0 Then
                mInfoVM.WanIP = network.WanIP
                mInfoVM.LanIP = network.LanIP
                mInfoVM.DefaultGatewayIP = network.DefaultGatewayIP
            Else
                'Tutto uguale: non faccio nulla
                isModify = False
            End If
        End If

        Return isModify
    End Function

    Public Sub New()
        ' Inizializzazione del componente.
        InitializeComponent()

        Me.Title = GetVersion()
        SetNotifyIconInSystemTrayApplication()
    End Sub

    Private Sub LoadInfo(sender As Object, e As DoWorkEventArgs)
        ' Network lookups and sending run on the UI thread through the dispatcher. This worker
        ' thread only supplies the pause while the busy indicator is shown.
        System.Threading.Thread.Sleep(1000)

        Me.Dispatcher.BeginInvoke(DispatcherPriority.Send, New System.Threading.SendOrPostCallback(
            Sub()
                'Carico le informazioni necessarie
                If GetInfo() Then
                    SetDataContext()
                End If

                ' The text is switched after loading so that the next use of this indicator, a
                ' send, shows the right text. Reload sets it back to Loading... first.
                Me.BusyIndicator_Invio.IsBusy = False
                Me.BusyIndicator_Invio.BusyContent = "Sending email..."
            End Sub), Nothing)
    End Sub

    Private Sub SendInfoAuto(Optional verificaSeInviare As Boolean = False)
        'Avvio il controllo dell'invio automatico
        If BusyIndicator_InvioAuto.IsBusy = False Then
            ' The value is reset each cycle so the bar starts empty.
            BusyProgressValue = 0
            BusyIndicator_InvioAuto.BusyContent = "Seconds to check: "
            BusyIndicator_InvioAuto.IsBusy = True
            mBackgroundWorkerAuto = New BackgroundWorker()
            mBackgroundWorkerAuto.WorkerSupportsCancellation = True
            AddHandler mBackgroundWorkerAuto.DoWork, AddressOf DoWorkAuto
            AddHandler mBackgroundWorkerAuto.RunWorkerCompleted, AddressOf OnWorkCompletedAuto
            ' An empty timeout field falls back to 60 iterations, one per second.
            mBackgroundWorkerAuto.RunWorkerAsync(New Tuple(Of Dispatcher, Dispatcher, Integer, Boolean)(Dispatcher, Me.BusyIndicator_InvioAuto.Dispatcher, Convert.ToInt32(IIf(String.IsNullOrEmpty(Me.TextBox_Timeout.Text), 60, Me.TextBox_Timeout.Text)), verificaSeInviare))
        Else
            'Il controllo è attivo: lo fermo
            If mBackgroundWorkerAuto IsNot Nothing AndAlso mBackgroundWorkerAuto.IsBusy Then
                mBackgroundWorkerAuto.CancelAsync()
            End If

            BusyIndicator_InvioAuto.IsBusy = False
        End If
    End Sub

    Private Sub DoWork(sender As Object, e As DoWorkEventArgs)
        System.Threading.Thread.Sleep(1000)

        Me.Dispatcher.BeginInvoke(DispatcherPriority.Send, New System.Threading.SendOrPostCallback(
            Sub()
                If SendInfo() Then
                    Xceed.Wpf.Toolkit.MessageBox.Show("Email sent successfully", System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Information)
                    mCredentialAlreadyVerify = True
                End If
            End Sub), Nothing)
    End Sub

    Private Sub OnWorkCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        Dim w As BackgroundWorker = DirectCast(sender, BackgroundWorker)

        ' If mBackgroundWorker is still w I know that this is the one that just completed
        If Object.ReferenceEquals(mBackgroundWorker, w) Then
            mBackgroundWorker.Dispose()
            mBackgroundWorker = Nothing
            BusyIndicator_Invio.IsBusy = False
            mCredentialAlreadyVerify = True
        End If
    End Sub

    Private Sub UpdateCaption(iteration As Integer)
        BusyIndicator_InvioAuto.BusyContent = String.Format("Seconds to check: {0}", iteration)
    End Sub

    Private Sub UpdateProgressBarValue(iteration As Integer)
        BusyProgressValue = iteration
    End Sub

    Private Sub DoWorkAuto(sender As Object, e As DoWorkEventArgs)
        Dim w As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim tuple = DirectCast(e.Argument, Tuple(Of Dispatcher, Dispatcher, Integer, Boolean))
        Dim mainDispatcher As Dispatcher = tuple.Item1

        Dim busyIndicatorDispatcher As Dispatcher = tuple.Item2
        Dim iterations As Integer = tuple.Item3
        Dim verificaSeInviare As Boolean = tuple.Item4

        ' The send is queued at the start of each cycle. It runs on the UI thread while the
        ' countdown proceeds on this thread.
        Me.Dispatcher.BeginInvoke(DispatcherPriority.Send, New System.Threading.SendOrPostCallback(
            Sub()
                If SendInfo("-= AUTO =-", verificaSeInviare, True) = False Then
                    ' The flag is set before cancelling so that OnWorkCompletedAuto does not
                    ' start another cycle after a failed send.
                    mStopMailAuto = True
                    w.CancelAsync()
                End If
            End Sub), Nothing)

        ' Countdown of one second per iteration. With a timeout of 60, the bar goes from 1 to
        ' 60 and the caption shows 59 down to 0. Cancellation is checked once per iteration,
        ' so a stop takes effect within about one second.
        For i As Integer = 1 To iterations
            If w.CancellationPending Then
                e.Cancel = True
                Exit For
            End If

            ' Invoke waits until the UI thread has applied the value, because the dependency
            ' property and BusyContent can only be set on their owner thread.
            mainDispatcher.Invoke(New Action(Of Integer)(AddressOf UpdateProgressBarValue), i)
            busyIndicatorDispatcher.Invoke(New Action(Of Integer)(AddressOf UpdateCaption), iterations - i)
            System.Threading.Thread.Sleep(1000)
        Next
    End Sub

    Private Sub OnWorkCompletedAuto(sender As Object, e As RunWorkerCompletedEventArgs)
        Dim w As BackgroundWorker = DirectCast(sender, BackgroundWorker)

        ' If mBackgroundWorkerAuto is still w I know that this is the one that just completed
        If Object.ReferenceEquals(mBackgroundWorkerAuto, w) Then
            mBackgroundWorkerAuto.Dispose()
            mBackgroundWorkerAuto = Nothing
            BusyIndicator_InvioAuto.IsBusy = False
            System.Threading.Thread.Sleep(1000)

            If Not mStopMailAuto Then
                ' Every cycle after the first passes True, so later emails go out only when
                ' GetInfo reports a different WAN address.
                SendInfoAuto(True)
            End If
        End If
    End Sub

    Private Sub SovrascriviConfig()
        Dim crypt As New Crypt()
        Dim pswdEmailFrom As String = String.Empty

        'Sovrascrivo le info da Config
        pswdEmailFrom = TextBox_PasswordEmailFrom.Password
        Config.SetValueAppSetting("SMTP", Me.TextBox_Server.Text)
        Config.SetValueAppSetting("SSL", Me.CheckBox_SMTPAuthentication.IsChecked.ToString())
        Config.SetValueAppSetting("PortSMTP", Me.TextBox_Port.Text)
        Config.SetValueAppSetting("SavePswd", Me.CheckBox_SavePassword.IsChecked.ToString())

        ' The password is stored only when it is non-empty and Remember password is checked.
        ' With Remember password unchecked any MailPswd already saved is cleared; with it checked
        ' and the field empty, the saved one is left as it is.
        If If(String.IsNullOrEmpty(pswdEmailFrom), False, Me.CheckBox_SavePassword.IsChecked) Then
            Config.SetValueAppSetting("MailPswd", crypt.Encode(pswdEmailFrom))
            ' This relies on mInfoVM having been created by the initial load.
            mInfoVM.Password = pswdEmailFrom
        ElseIf Not Me.CheckBox_SavePassword.IsChecked Then
            Config.SetValueAppSetting("MailPswd", String.Empty)
        End If

        Config.SetValueAppSetting("MailFrom", Me.TextBox_EmailFrom.Text)
        Config.SetValueAppSetting("MailTo", Me.TextBox_EmailTo.Text)
        Config.SetValueAppSetting("timeout", Me.TextBox_Timeout.Text)
    End Sub

    Private Sub SetNotifyIconInSystemTrayApplication()
        ' Create a new NotifyIcon.
        mNotifyIcon = New System.Windows.Forms.NotifyIcon()

        ' Set the icon.
        mNotifyIcon.Icon = New System.Drawing.Icon(VariabiliGlobali.FileIco)

        ' Set other properties.
        mNotifyIcon.Text = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        mNotifyIcon.BalloonTipText = Me.Title
        ' The icon stays visible from start-up until the window first changes to a
        ' non-minimized state.
        mNotifyIcon.Visible = True

        ' Handle the DoubleClick event to activate the form.
        AddHandler mNotifyIcon.DoubleClick, AddressOf RipristinaDaSystemTray
    End Sub

    Private Sub RipristinaDaSystemTray(sender As Object, e As EventArgs)
        ' Show comes first because minimizing hid the window. Setting WindowState to Normal
        ' then hides the tray icon again through OnStateChanged.
        Me.Show()
        Me.WindowState = System.Windows.WindowState.Normal
    End Sub

    Private Sub SetDataContext()
        Me.DataContext = mInfoVM

        'Se esiste una password salvata in precedenza, la carico e la setto per mitigare la problematica che ad ogni caricamento delle info appare "Required password"
        If Not String.IsNullOrEmpty(mInfoVM.Password) Then
            ' Setting Password raises PasswordChanged, which clears mCredentialAlreadyVerify.
            ' The flag is set on the next line so that it ends up True.
            Me.TextBox_PasswordEmailFrom.Password = mInfoVM.Password
            mCredentialAlreadyVerify = True
        End If
    End Sub

    ' Funzione che carica le informazioni nella DataContext
    Private Sub MainWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If Me.BusyIndicator_Invio.IsBusy = False Then
            'Carica le info necessarie
            Me.BusyIndicator_Invio.IsBusy = True
            mBackgroundWorker = New BackgroundWorker()
            mBackgroundWorker.WorkerSupportsCancellation = True
            AddHandler mBackgroundWorker.DoWork, AddressOf LoadInfo
            AddHandler mBackgroundWorker.RunWorkerCompleted, AddressOf OnWorkCompleted
            mBackgroundWorker.RunWorkerAsync(New Tuple(Of Dispatcher, Dispatcher)(Dispatcher, Me.BusyIndicator_Invio.Dispatcher))
        Else
            If mBackgroundWorker IsNot Nothing AndAlso mBackgroundWorker.IsBusy Then
                mBackgroundWorker.CancelAsync()
            End If

            BusyIndicator_Invio.IsBusy = False
        End If
    End Sub

    Private Sub Button_MailOnDemandStart_Click(sender As Object, e As RoutedEventArgs) Handles Button_MailOnDemandStart.Click
        If (Me.CheckBox_SMTPAuthentication.IsChecked AndAlso String.IsNullOrEmpty(Me.TextBox_PasswordEmailFrom.Password)) Then
            Xceed.Wpf.Toolkit.MessageBox.Show("Password required", System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
            TextBox_PasswordEmailFrom.Focus()
            Return
        End If

        ' The settings are written before sending, so they persist even if the email fails.
        SovrascriviConfig()

        'Invio queste informazioni via mail
        If Me.BusyIndicator_Invio.IsBusy = False Then
            Me.BusyIndicator_Invio.IsBusy = True
            mBackgroundWorker = New BackgroundWorker()
            mBackgroundWorker.WorkerSupportsCancellation = True
            AddHandler mBackgroundWorker.DoWork, AddressOf DoWork
            AddHandler mBackgroundWorker.RunWorkerCompleted, AddressOf OnWorkCompleted
            mBackgroundWorker.RunWorkerAsync(New Tuple(Of Dispatcher, Dispatcher)(Dispatcher, Me.BusyIndicator_Invio.Dispatcher))
        Else
            If mBackgroundWorker IsNot Nothing AndAlso mBackgroundWorker.IsBusy Then
                mBackgroundWorker.CancelAsync()
            End If

            BusyIndicator_Invio.IsBusy = False
        End If
    End Sub

    Private Sub Button_MailAuto_Click(sender As Object, e As RoutedEventArgs) Handles Button_MailAuto.Click
        If (Me.CheckBox_SMTPAuthentication.IsChecked AndAlso String.IsNullOrEmpty(Me.TextBox_PasswordEmailFrom.Password)) Then
            Xceed.Wpf.Toolkit.MessageBox.Show("Password required", System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.OK, MessageBoxImage.Warning)
            TextBox_PasswordEmailFrom.Focus()
            Return
        End If

        If Xceed.Wpf.Toolkit.MessageBox.Show("Start the procedure to verify the change of the informations every " & Me.TextBox_Timeout.Text & " seconds?" & vbNewLine & vbNewLine & "NOTE: The email after the one already sent will be sent only if the information will change", System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            'Verifica periodicamente ogni time se le informazioni sono cambiate per inviarle via mail
            mStopMailAuto = False
            ' This is read from the same field as the cycle length, with the same fallback to 60
            ' for an empty field, so the bar fills exactly once per cycle.
            BusyProgressMaximum = CDbl(IIf(String.IsNullOrEmpty(Me.TextBox_Timeout.Text), 60, Me.TextBox_Timeout.Text))
            SovrascriviConfig()
            System.Threading.Thread.Sleep(1000)
            ' The first cycle passes False, so one email is always sent when the automatic
            ' check starts.
            SendInfoAuto(False)
        End If
    End Sub

    Private Sub Button_MailAutoStop_Click(sender As Object, e As RoutedEventArgs) Handles Button_MailAutoStop.Click
        If Xceed.Wpf.Toolkit.MessageBox.Show("Ending the automatic control, will not be sent any email at the change of the WAN IP. Continue?", System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
            If mBackgroundWorkerAuto IsNot Nothing AndAlso mBackgroundWorkerAuto.IsBusy Then
                ' The flag is set before CancelAsync so the completion handler does not
                ' restart the cycle. If no worker is running, nothing changes.
                mStopMailAuto = True
                mBackgroundWorkerAuto.CancelAsync()
            End If
        End If
    End Sub

    Private Sub Button_ReloadInfo_Click(sender As Object, e As RoutedEventArgs) Handles Button_ReloadInfo.Click
        Me.BusyIndicator_Invio.BusyContent = "Loading..."

        If BusyIndicator_Invio.IsBusy = False Then
            BusyIndicator_Invio.IsBusy = True
            mBackgroundWorker = New BackgroundWorker()
            mBackgroundWorker.WorkerSupportsCancellation = True
            AddHandler mBackgroundWorker.DoWork, AddressOf LoadInfo
            AddHandler mBackgroundWorker.RunWorkerCompleted, AddressOf OnWorkCompleted
            mBackgroundWorker.RunWorkerAsync(New Tuple(Of Dispatcher, Dispatcher)(Dispatcher, Me.BusyIndicator_Invio.Dispatcher))
        Else
            If mBackgroundWorker IsNot Nothing AndAlso mBackgroundWorker.IsBusy Then
                mBackgroundWorker.CancelAsync()
            End If

            BusyIndicator_Invio.IsBusy = False
        End If
    End Sub

    Protected Overrides Sub OnStateChanged(ByVal e As EventArgs)
        If WindowState = System.Windows.WindowState.Minimized Then
            ' Hiding the window and its taskbar button leaves the tray icon, through
            ' RipristinaDaSystemTray, as the way back.
            Me.Hide()
            Me.ShowInTaskbar = False

            ' Make the taskbar notification icon visible.
            If Not mNotifyIcon Is Nothing Then
                mNotifyIcon.ShowBalloonTip(400)
                mNotifyIcon.Visible = True
            End If
        Else
            ' Make the taskbar notification icon invisible.
            mNotifyIcon.Visible = False
            Me.ShowInTaskbar = True
        End If

        MyBase.OnStateChanged(e)
    End Sub

    Protected Overrides Sub OnClosed(ByVal e As EventArgs)
        ' Make sure to dispose the taskbar notification icon.
        mNotifyIcon.Dispose()
        mNotifyIcon = Nothing
        MyBase.OnClosed(e)
    End Sub

    Private Sub MenuItem_ProductInformation_Click(sender As Object, e As RoutedEventArgs) Handles MenuItem_ProductInformation.Click
        Dim informationsWindow As New ProductInformationWindow()

        informationsWindow.Owner = Me
        informationsWindow.Init()
        informationsWindow.ShowDialog()
    End Sub

    Private Sub CheckBox_SMTPAuthentication_Checked(sender As Object, e As RoutedEventArgs) Handles CheckBox_SMTPAuthentication.Checked
        'Se spunto il checkbox "Require Authentication" lo checko automaticamente anche per il remember della password
        'Qualora l'utente volesse riciccarlo allora lo riciccarà
        Me.CheckBox_SavePassword.IsChecked = True
    End Sub

    Private Sub CheckBox_SMTPAuthentication_Unchecked(sender As Object, e As RoutedEventArgs) Handles CheckBox_SMTPAuthentication.Unchecked
        'Se tolgo la spunta al checkbox "Require Authentication" faccio in modo che anche al ricarico della pagina non compaia quella pass
        Me.TextBox_PasswordEmailFrom.Password = ""
        Me.CheckBox_SavePassword.IsChecked = False
    End Sub

    Private Sub TextBox_PasswordEmailFrom_PasswordChanged(sender As Object, e As RoutedEventArgs) Handles TextBox_PasswordEmailFrom.PasswordChanged
        mCredentialAlreadyVerify = False
    End Sub

End Class
