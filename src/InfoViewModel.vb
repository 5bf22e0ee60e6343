' Wraps an InfoData instance for data binding: each property reads and writes straight through to
' that shared object and raises PropertyChanged when it changes. The five mail fields that are
' validated (EmailFrom, Server, Port, EmailTo, Timeout) each have a "changed" flag. Their
' validators report errors through IDataErrorInfo only once that flag is set, either by a real
' edit or by ValidationAction. So an untouched form shows no errors until ValidationAction forces
' every check and re-notifies listeners.
Imports System
Imports System.ComponentModel
Imports System.Net
Imports System.Text.RegularExpressions

Public Class InfoViewModel
    Implements INotifyPropertyChanged, IDataErrorInfo

#Region "Data"
    ''' <summary>
    ''' Caller's object, not a copy; every setter mutates it directly.
    ''' </summary>
    Private ReadOnly mInfoData As InfoData
    ''' <summary>
    ''' Set by the setter on the first real change, or all at once by ValidationAction. Never reset
    ''' after construction.
    ''' </summary>
    Private mIsChangedEmailFrom As Boolean
    Private mIsChangedServer As Boolean
    Private mIsChangedPort As Boolean
    Private mIsChangedEmailTo As Boolean
    Private mIsChangedTimeout As Boolean
#End Region

#Region "IDataErrorInfo"
    ''' <summary>
    ''' Collapses all five validators into one generic message, or Nothing when every check passes.
    ''' It is therefore subject to the same changed-flag gating.
    ''' </summary>
    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            If ValidateEmailFrom() Is Nothing AndAlso ValidateServer() Is Nothing AndAlso ValidatePort() Is Nothing AndAlso ValidateEmailTo() Is Nothing AndAlso ValidateTimeout() Is Nothing Then
                Return Nothing
            End If

            Return "Errors in the validation of the informations inserted"
        End Get
    End Property

    ''' <summary>
    ''' Maps a bound property name to its validator. Any other name, including LanIP, Ssl or
    ''' Password, yields Nothing, meaning no error.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal [property] As String) As String Implements IDataErrorInfo.Item
        Get
            Select Case [property]
                Case "EmailFrom"
                    Return ValidateEmailFrom()
                Case "Server"
                    Return ValidateServer()
                Case "Port"
                    Return ValidatePort()
                Case "EmailTo"
                    Return ValidateEmailTo()
                Case "Timeout"
                    Return ValidateTimeout()
            End Select
            Return Nothing
        End Get
    End Property
#End Region

#Region "Binding"

#Region "Informations"
    Public Property LanIP As String
        Get
            Return mInfoData.LanIP
        End Get
        Set(value As String)
            ' String.Compare treats two Nothings as equal, but Nothing and "" as different. So
            ' replacing Nothing with "" still counts as a change.
            If String.Compare(mInfoData.LanIP, value) <> 0 Then
                mInfoData.LanIP = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("LanIP")
            End If
        End Set
    End Property

    Public Property WanIP As String
        Get
            Return mInfoData.WanIP
        End Get

        Set(value As String)
            ' While the stored value is Nothing or empty, any assignment, even an identical one,
            ' is written and raises PropertyChanged. Only a non-empty current value gets the
            ' equality check.
            If Not String.IsNullOrEmpty(mInfoData.WanIP) Then
                If String.Compare(mInfoData.WanIP, value) <> 0 Then
                    mInfoData.WanIP = value
                    ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                    OnPropertyChanged("WanIP")
                End If
            Else
                mInfoData.WanIP = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("WanIP")
            End If
        End Set
    End Property

    Public Property DefaultGatewayIP As IPAddress
        Get
            Return mInfoData.DefaultGatewayIP
        End Get
        Set(value As IPAddress)
            ' Equals cannot be called on a Nothing current value, so that case always assigns and
            ' notifies. Setting Nothing over an address also notifies, since Equals(Nothing) is
            ' False.
            If mInfoData.DefaultGatewayIP IsNot Nothing Then
                If Not mInfoData.DefaultGatewayIP.Equals(value) Then
                    mInfoData.DefaultGatewayIP = value
                    ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                    OnPropertyChanged("DefaultGatewayIP")
                End If
            Else
                mInfoData.DefaultGatewayIP = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("DefaultGatewayIP")
            End If
        End Set
    End Property
#End Region

#Region "Mail information"
    Public Property Ssl As Boolean
        Get
            Return mInfoData.Ssl
        End Get
        Set(value As Boolean)
            ' No equality check here, so every assignment raises PropertyChanged even when the
            ' value is unchanged.
            mInfoData.Ssl = value
            ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
            OnPropertyChanged("Ssl")
        End Set
    End Property

    Public Property EmailFrom As String
        Get
            Return mInfoData.EmailFrom
        End Get
        Set(value As String)
            ' The flag is raised before notifying, so listeners that query the indexer on
            ' PropertyChanged already see this field's validation.
            If String.Compare(mInfoData.EmailFrom, value) <> 0 Then
                mIsChangedEmailFrom = True
                mInfoData.EmailFrom = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("EmailFrom")
            End If
        End Set
    End Property

    Public Property Server As String
        Get
            Return mInfoData.Server
        End Get
        Set(value As String)
            If String.Compare(mInfoData.Server, value) <> 0 Then
                mIsChangedServer = True
                mInfoData.Server = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("Server")
            End If
        End Set
    End Property

    Public Property SavePassword As Boolean
        Get
            Return mInfoData.SavePassword
        End Get
        Set(value As Boolean)
            mInfoData.SavePassword = value
            ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
            OnPropertyChanged("SavePassword")
        End Set
    End Property

    Public Property Password As String
        Get
            Return mInfoData.Password
        End Get
        Set(value As String)
            ' Unvalidated and unflagged; like Ssl, it notifies on every set.
            mInfoData.Password = value
            ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
            OnPropertyChanged("Password")
        End Set
    End Property

    Public Property Port As Nullable(Of Integer)
        Get
            Return mInfoData.Port
        End Get
        Set(value As Nullable(Of Integer))
            ' Nullable.Equals treats two empty values as equal, so Nothing to Nothing neither
            ' flags nor notifies, while 25 to Nothing does both.
            If Not Nullable.Equals(mInfoData.Port, value) Then
                mIsChangedPort = True
                mInfoData.Port = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("Port")
            End If
        End Set
    End Property

    Public Property EmailTo As String
        Get
            Return mInfoData.EmailTo
        End Get
        Set(value As String)
            If String.Compare(mInfoData.EmailTo, value) <> 0 Then
                mIsChangedEmailTo = True
                mInfoData.EmailTo = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("EmailTo")
            End If
        End Set
    End Property

    Public Property Timeout As Nullable(Of Integer)
        Get
            Return mInfoData.Timeout
        End Get
        Set(value As Nullable(Of Integer))
            If Not Nullable.Equals(mInfoData.Timeout, value) Then
                mIsChangedTimeout = True
                mInfoData.Timeout = value
                ' Call OnPropertyChanged to raise the PropertyChanged event handler.  
                OnPropertyChanged("Timeout")
            End If
        End Set
    End Property
#End Region

#End Region

#Region "Validation errors"
    Private Function ValidateEmailFrom() As String
        ' An untouched field is never reported, even when empty.
        If mIsChangedEmailFrom Then
            If String.IsNullOrEmpty(EmailFrom) Then
                Return "email in SMTP is missing"
            Else
                Dim expression As String = "^(\s*,?\s*[0-9a-zA-Z]([-.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})+\s*$"
                Dim reg As New Regex(expression)
                If Not reg.IsMatch(EmailFrom) Then
                    Return "email in SMTP is wrong"
                End If
            End If
        End If

        Return Nothing
    End Function

    Private Function ValidateServer() As String
        ' Only emptiness is checked; any non-empty text is accepted as a server.
        If mIsChangedServer AndAlso String.IsNullOrEmpty(Server) Then
            Return "server is missing"
        End If

        Return Nothing
    End Function

    Private Function ValidatePort() As String
        If mIsChangedPort Then
            ' Only presence is checked, so zero or negative ports pass.
            If Not Port.HasValue Then
                Return "port is missing"
            End If
        End If

        Return Nothing
    End Function

    Private Function ValidateEmailTo() As String
        If mIsChangedEmailTo Then
            If String.IsNullOrEmpty(EmailTo) Then
                Return "email in Send to is missing"
            Else
                ' Same pattern as for EmailFrom, so a comma-separated list of recipients is valid
                ' here too.
                Dim expression As String = "^(\s*,?\s*[0-9a-zA-Z]([-.\w]*[0-9a-zA-Z])*@([0-9a-zA-Z][-\w]*[0-9a-zA-Z]\.)+[a-zA-Z]{2,9})+\s*$"
                Dim reg As New Regex(expression)
                If Not reg.IsMatch(EmailTo) Then
                    Return "email in Send to is wrong"
                End If
            End If
        End If

        Return Nothing
    End Function

    Private Function ValidateTimeout() As String
        ' As with Port, any integer value including zero passes.
        If mIsChangedTimeout Then
            If Not Timeout.HasValue Then
                Return "timeout is missing"
            End If
        End If

        Return Nothing
    End Function
#End Region

#Region "Initialize"
    ''' <summary>
    ''' All flags start False so a freshly loaded form reports no errors even when fields are empty.
    ''' </summary>
    Public Sub New(infoData As InfoData)
        mInfoData = infoData
        mIsChangedEmailFrom = False
        mIsChangedServer = False
        mIsChangedPort = False
        mIsChangedEmailTo = False
        mIsChangedTimeout = False
    End Sub
#End Region

#Region "Actions"
    ''' <summary>
    ''' Flags every validated field as changed so all checks become active, whatever the user has
    ''' touched. The parameter is ignored.
    ''' </summary>
    Public Sub ValidationAction(parameter As Object)
        mIsChangedEmailFrom = True
        mIsChangedServer = True
        mIsChangedPort = True
        mIsChangedEmailTo = True
        mIsChangedTimeout = True
        ' Re-notifies each validated property without changing its value, so bound listeners
        ' re-read the indexer and now receive the errors.
        OnPropertyChanged("EmailFrom")
        OnPropertyChanged("Server")
        OnPropertyChanged("Port")
        OnPropertyChanged("EmailTo")
        OnPropertyChanged("Timeout")
    End Sub
#End Region

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler _
            Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Overridable so a derived class can add behaviour around notification; the property name is
    ''' passed through unchecked.
    ''' </summary>
    Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
#End Region

End Class
