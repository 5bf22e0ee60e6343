Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.NetworkInformation
Imports netDumbster.smtp
Imports Xunit

''' <summary>
''' Settings, password and WAN IP: these write the .config file, so they share one collection and
''' never run in parallel with each other.
''' </summary>
<Collection("config file")>
Public Class ConfigFileTests

    <Fact>
    Public Sub SettingWrittenIsReadBackAndSavedInTheFile()
        ' A new Guid each run, so the assertions can't pass on a value left in the file by an
        ' earlier run.
        Dim value As String = Guid.NewGuid().ToString()

        Config.SetValueAppSetting("MailTo", value)

        Assert.Equal(value, Config.GetValueAppSetting("MailTo"))
        ' Reading the raw file shows that Save wrote the key to disk, not only that Config reads
        ' it back.
        Assert.Contains(value, File.ReadAllText(ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None).FilePath))
    End Sub

    <Fact>
    Public Sub WanIPComesFromTheServiceInTheSettingOrIsEmpty()
        Using service As New WanIPService()
            Config.SetValueAppSetting("UrlWanIP", service.Url)
            ' The service answers with the caller's address plus a line feed. The request comes
            ' from loopback and WanIP trims the answer, so the result is exactly 127.0.0.1.
            Assert.Equal("127.0.0.1", New Network().WanIP)
        End Using

        ' After the service is disposed, UrlWanIP points at a loopback port with no listener, so
        ' the request fails and WanIP falls back to an empty string.
        Config.SetValueAppSetting("UrlWanIP", "http://127.0.0.1:" & WanIPService.FreeLoopbackPort() & "/")
        Assert.Equal(String.Empty, New Network().WanIP)
    End Sub

End Class

Public Class CryptNetworkEmailTests

    <Fact>
    Public Sub PasswordRoundTripsThroughCrypt()
        Dim crypt As New Crypt()
        Dim encoded As String = crypt.Encode("segreta è")

        Assert.NotEqual("segreta è", encoded)
        Assert.Equal("segreta è", crypt.Decode(encoded))
    End Sub

    <Fact>
    Public Sub LanIPAndGatewayFollowTheDefaultRoute()
        ' In /proc/net/route each line after the header is tab-separated: field 0 is the
        ' interface, 1 the destination, 2 the gateway and 7 the mask. A destination and mask of
        ' 00000000 mark the default route.
        Dim route As String() = File.ReadAllLines("/proc/net/route").Skip(1).Select(Function(l) l.Split(ControlChars.Tab)).
            FirstOrDefault(Function(f) f(1) = "00000000" AndAlso f(7) = "00000000")
        Dim network As New Network()

        If route Is Nothing Then
            Assert.Null(network.DefaultGatewayIP)
            Assert.Equal(String.Empty, network.LanIP)
        Else
            Dim adapter As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces().First(Function(n) n.Name = route(0))

            ' The gateway is written as hex of the address bytes in memory order, which
            ' IPAddress(Long) reads lowest byte first: 010200C0 gives 192.0.2.1.
            Assert.Equal(New IPAddress(Convert.ToInt64(route(2), 16)), network.DefaultGatewayIP)
            Assert.Contains(adapter.GetIPProperties().UnicastAddresses, Function(u) u.Address.ToString() = network.LanIP)
        End If
    End Sub

    <Fact>
    Public Sub EmailReachesEveryRecipientOrReportsFailure()
        Dim port As Integer = WanIPService.FreeLoopbackPort()
        Dim email As New Email()

        Using server As SimpleSmtpServer = SimpleSmtpServer.Start(port)
            ' Plain SMTP without SSL, so no credentials are set. The To entry holds two
            ' comma-separated addresses, and both must reach the server.
            Assert.True(email.Invia("Oggetto", "<b>WAN IP</b>", "from@example.com", New Dictionary(Of String, String) From {{"To", "a@example.com, b@example.com"}},
                                    "localhost", False, port.ToString(), "", False, False))

            Dim message As SmtpMessage = server.ReceivedEmail.Single()
            Assert.Equal("Oggetto", message.Subject)
            Assert.Equal({"a@example.com", "b@example.com"}, message.ToAddresses.Select(Function(a) a.Address.ToString()))
            Assert.Contains("Content-Type: text/html", message.Data)
            Assert.Equal("<b>WAN IP</b>", message.MessageParts(0).BodyData)
        End Using

        ' The server has been disposed, so the send fails and Invia returns False. Passing False
        ' for mostraErrore keeps MsgBox from blocking the test.
        Assert.False(email.Invia("Oggetto", "corpo", "from@example.com", New Dictionary(Of String, String) From {{"To", "a@example.com"}},
                                 "localhost", False, port.ToString(), "", False, False))
    End Sub

End Class
