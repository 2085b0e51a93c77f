Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

''' <summary>Loopback HTTP server: one fixed reply to every request, requests recorded, stopped on Dispose or after its lifetime.</summary>
Public NotInheritable Class FenneDorTestServer
    Implements IDisposable

    ''' <summary>
    ''' One recorded request, with the body read in full as text.
    ''' </summary>
    Public Class Request
        Public Property Method As String
        Public Property Path As String
        Public Property Body As String
    End Class

    Private ReadOnly listener As New HttpListener()
    Private ReadOnly reply As String
    Private ReadOnly recorded As New List(Of Request)
    ''' <summary>
    ''' Disposes the server once its lifetime is over, so a test that never disposes it does not
    ''' leave it listening.
    ''' </summary>
    Private ReadOnly stopper As Timer

    Public ReadOnly Property Url As String

    Public Sub New(Optional reply As String = "<ok/>", Optional lifetimeMs As Integer = 30000)
        ' Port 0 lets the system pick a free loopback port. The probe is stopped again so that
        ' HttpListener can take that port for its prefix.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Url = "http://127.0.0.1:" & DirectCast(probe.LocalEndpoint, IPEndPoint).Port & "/"
        probe.Stop()
        Me.reply = reply
        listener.Prefixes.Add(Url)
        listener.Start()
        ' Starts the accept loop; Serve keeps it going.
        listener.BeginGetContext(AddressOf Serve, Nothing)
        ' The callback fires once, after lifetimeMs, and never repeats.
        stopper = New Timer(Sub(state) Dispose(), Nothing, lifetimeMs, Timeout.Infinite)
    End Sub

    Public ReadOnly Property Requests As Request()
        Get
            ' Serve adds requests from thread-pool callbacks, so reading takes the same lock and
            ' returns a copy that later requests cannot change.
            SyncLock recorded
                Return recorded.ToArray()
            End SyncLock
        End Get
    End Property

    Private Sub Serve(result As IAsyncResult)
        Try
            Dim context As HttpListenerContext = listener.EndGetContext(result)
            ' Accepting the next request is set up before this one is answered, so several
            ' requests can be served at once.
            listener.BeginGetContext(AddressOf Serve, Nothing)
            Using body As New StreamReader(context.Request.InputStream)
                SyncLock recorded
                    ' The body is read to its end before the request is recorded, so a test that
                    ' sees the request also sees its whole body.
                    recorded.Add(New Request With {.Method = context.Request.HttpMethod, .Path = context.Request.Url.AbsolutePath, .Body = body.ReadToEnd()})
                End SyncLock
            End Using
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(reply)
            context.Response.ContentType = "text/xml"
            ' The length is set before anything is written, so the client knows where the reply
            ' ends.
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose can run twice, from the timer and from Using. The second listener Close sits in
        ' the same Try, so either order is tolerated.
        stopper.Dispose()
        Try
            listener.Close()
        Catch ex As Exception
        End Try
    End Sub
End Class
