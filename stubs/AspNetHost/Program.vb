' Stand-in for the web server (IIS or xsp) that would serve an ASP.NET folder: hosts one
' application with System.Web.Hosting and answers on 127.0.0.1 only.
' Arguments: virtual folder, physical folder, port.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports System.Web
Imports System.Web.Hosting

Module Program
    Sub Main(ByVal args() As String)
        Dim vdir As String = "/" & args(0).Trim("/"c)
        Dim pdir As String = Path.GetFullPath(args(1))
        Dim bin As String = Path.Combine(pdir, "bin")
        Dim self As String = GetType(Host).Assembly.Location
        Directory.CreateDirectory(bin)
        If Path.GetDirectoryName(self) <> bin Then
            File.Copy(self, Path.Combine(bin, Path.GetFileName(self)), True)
        End If
        Dim h As Host = CType(ApplicationHost.CreateApplicationHost(GetType(Host), vdir, pdir), Host)
        h.Listen("http://127.0.0.1:" & args(2) & vdir.TrimEnd("/"c) & "/", vdir)
    End Sub
End Module

Public Class Host
    Inherits MarshalByRefObject

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function

    Public Sub Listen(ByVal prefix As String, ByVal vdir As String)
        Dim listener As New HttpListener
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("Serving " & prefix)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            ThreadPool.QueueUserWorkItem(Sub(o) Serve(ctx, vdir))
        Loop
    End Sub

    Private Sub Serve(ByVal ctx As HttpListenerContext, ByVal vdir As String)
        Try
            Dim page As String = ctx.Request.Url.AbsolutePath.Substring(vdir.TrimEnd("/"c).Length).TrimStart("/"c)
            Dim body As New MemoryStream
            ctx.Request.InputStream.CopyTo(body)
            Dim wr As New ListenerWorkerRequest(page, ctx.Request.Url.Query.TrimStart("?"c), ctx, body.ToArray())
            HttpRuntime.ProcessRequest(wr)
            wr.Done.WaitOne()
            ' The whole response is held in memory and sent with a fixed Content-Length only after
            ' ASP.NET has finished, unlike IIS, which can send output while the page is still
            ' writing it.
            ctx.Response.ContentLength64 = wr.Output.Length
            ctx.Response.OutputStream.Write(wr.Output.ToArray(), 0, CInt(wr.Output.Length))
        Catch ex As Exception
            Console.Error.WriteLine(ex)
            ctx.Response.StatusCode = 500
        End Try
        ctx.Response.Close()
    End Sub
End Class

' Passes an HttpListener request through to ASP.NET and collects its answer.
Public Class ListenerWorkerRequest
    Inherits SimpleWorkerRequest
    Private ReadOnly mCtx As HttpListenerContext
    Private ReadOnly mBody() As Byte
    Public ReadOnly Output As New MemoryStream
    Public ReadOnly Done As New ManualResetEvent(False)

    Public Sub New(ByVal page As String, ByVal query As String, ByVal ctx As HttpListenerContext, ByVal body() As Byte)
        MyBase.New(page, query, Nothing)
        mCtx = ctx
        mBody = body
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return mCtx.Request.HttpMethod
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return mCtx.Request.Headers(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Dim list As New List(Of String())
        For Each name As String In mCtx.Request.Headers.AllKeys
            If GetKnownRequestHeaderIndex(name) < 0 Then list.Add(New String() {name, mCtx.Request.Headers(name)})
        Next
        Return list.ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return mBody
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        mCtx.Response.StatusCode = statusCode
        mCtx.Response.StatusDescription = statusDescription
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        Select Case name.ToLowerInvariant()
            Case "content-type"
                mCtx.Response.ContentType = value
            Case "content-length", "transfer-encoding", "connection", "keep-alive"
            Case Else
                mCtx.Response.AddHeader(name, value)
        End Select
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data() As Byte, ByVal length As Integer)
        Output.Write(data, 0, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Using fs As FileStream = File.OpenRead(filename)
            fs.Seek(offset, SeekOrigin.Begin)
            Dim buf(CInt(length) - 1) As Byte
            SendResponseFromMemory(buf, fs.Read(buf, 0, buf.Length))
        End Using
    End Sub

    ''' <summary>
    ''' Flushing does nothing in this stub, so Response.Flush in a page sends nothing early, unlike
    ''' IIS, where a flush sends the buffered output to the client at once.
    ''' </summary>
    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
    End Sub

    Public Overrides Sub EndOfRequest()
        Done.Set()
    End Sub
End Class
