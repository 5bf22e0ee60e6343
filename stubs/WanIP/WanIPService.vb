' Stand-in for the "what is my IP" web service in the UrlWanIP setting: an HttpListener on a
' loopback port that answers each GET with the caller's address as plain text.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Class WanIPService
    Implements IDisposable

    Private ReadOnly mListener As New HttpListener()

    ''' <summary>
    ''' The address to put in the UrlWanIP setting.
    ''' </summary>
    Public ReadOnly Property Url As String

    Public Sub New()
        Url = "http://127.0.0.1:" & FreeLoopbackPort() & "/"
        mListener.Prefixes.Add(Url)
        mListener.Start()
        Task.Run(AddressOf Answer)
    End Sub

    ''' <summary>
    ''' A loopback port that nothing listens on when this returns.
    ''' </summary>
    Public Shared Function FreeLoopbackPort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)

        probe.Start()
        FreeLoopbackPort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Private Sub Answer()
        While mListener.IsListening
            Try
                Dim context As HttpListenerContext = mListener.GetContext()
                Dim data As Byte() = Encoding.ASCII.GetBytes(context.Request.RemoteEndPoint.Address.ToString() & vbLf)

                context.Response.ContentType = "text/plain"
                context.Response.OutputStream.Write(data, 0, data.Length)
                context.Response.Close()
            Catch ex As Exception
                ' Closed, or the caller went away: the loop's condition tells which.
            End Try
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mListener.Close()
    End Sub

End Class
