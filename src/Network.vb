Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Http
Imports System.Net.Sockets

''' <summary>
''' The machine's addresses: those of the operational, non-loopback interface that has an IPv4
''' default gateway, and the WAN IP as the service in the UrlWanIP setting sees it.
''' </summary>
Public Class Network

    ''' <summary>
    ''' The IPv4 address of the interface with the gateway, or an empty string when there is none.
    ''' </summary>
    Public ReadOnly Property LanIP As String
        Get
            Dim adapter As NetworkInterface = GetGatewayInterface()

            If adapter Is Nothing Then
                Return String.Empty
            End If

            Return adapter.GetIPProperties().UnicastAddresses.Select(Function(u) u.Address).
                FirstOrDefault(Function(a) a.AddressFamily = AddressFamily.InterNetwork)?.ToString()
        End Get
    End Property

    ''' <summary>
    ''' The IPv4 default gateway, or Nothing when no interface has one.
    ''' </summary>
    Public ReadOnly Property DefaultGatewayIP As IPAddress
        Get
            Dim adapter As NetworkInterface = GetGatewayInterface()

            Return If(adapter Is Nothing, Nothing, GetIPv4Gateway(adapter))
        End Get
    End Property

    ''' <summary>
    ''' The trimmed answer of the "what is my IP" service, or an empty string when it can't be reached.
    ''' </summary>
    Public ReadOnly Property WanIP As String
        Get
            Try
                Using client As New HttpClient() With {.Timeout = TimeSpan.FromSeconds(15)}
                    Return client.GetStringAsync(Config.GetValueAppSetting("UrlWanIP")).Result.Trim()
                End Using
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property

    Private Shared Function GetGatewayInterface() As NetworkInterface
        Return NetworkInterface.GetAllNetworkInterfaces().FirstOrDefault(
            Function(n) n.OperationalStatus = OperationalStatus.Up AndAlso
                n.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso
                GetIPv4Gateway(n) IsNot Nothing)
    End Function

    Private Shared Function GetIPv4Gateway(ByVal adapter As NetworkInterface) As IPAddress
        Return adapter.GetIPProperties().GatewayAddresses.Select(Function(g) g.Address).
            FirstOrDefault(Function(a) a.AddressFamily = AddressFamily.InterNetwork AndAlso Not a.Equals(IPAddress.Any))
    End Function

End Class
