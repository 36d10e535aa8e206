' Stand-in web host, since Debian's xsp4 does not start under this Mono: serves the site in the folder
' above this program's bin/ on 127.0.0.1, at the port given on the command line, through System.Web's
' own hosting, and does no more.
Public Class Host
    Inherits MarshalByRefObject

    Public Shared Sub Main(ByVal args As String())
        Dim site As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(Host).Assembly.Location))
        Dim appHost = CType(ApplicationHost.CreateApplicationHost(GetType(Host), "/", site), Host)
        Console.WriteLine("Open http://127.0.0.1:" & args(0) & "/Casualty/AdmissionRequistion.aspx")
        appHost.Serve(args(0))
    End Sub

    Public Sub Serve(ByVal port As String)
        Dim listener As New HttpListener()
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Do
            ' Requests are handled one at a time on this thread, and the loop never ends.
            HttpRuntime.ProcessRequest(New ListenerWorkerRequest(listener.GetContext()))
        Loop
    End Sub

End Class

' Hands one HttpListener request to ASP.NET and its answer back.
Public Class ListenerWorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly _context As HttpListenerContext
    Private ReadOnly _body As Byte()

    Public Sub New(ByVal context As HttpListenerContext)
        MyBase.New(context.Request.Url.AbsolutePath.Substring(1), context.Request.Url.Query.TrimStart("?"c), Nothing)
        _context = context
        Using body As New MemoryStream()
            context.Request.InputStream.CopyTo(body)
            _body = body.ToArray()
        End Using
    End Sub

    ' The base class would take all after the path's first folder as path info.
    Public Overrides Function GetUriPath() As String
        Return _context.Request.Url.AbsolutePath
    End Function

    Public Overrides Function GetFilePath() As String
        Return GetUriPath()
    End Function

    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function

    Public Overrides Function GetRawUrl() As String
        Return _context.Request.RawUrl
    End Function

    Public Overrides Function GetHttpVerbName() As String
        Return _context.Request.HttpMethod
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Return _context.Request.Headers(GetKnownRequestHeaderName(index))
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Return _context.Request.Headers(name)
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return _body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Only the code is passed on and statusDescription is ignored, so the reply carries the
    ''' listener's default reason phrase.
    ''' </summary>
    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        _context.Response.StatusCode = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        SendUnknownResponseHeader(GetKnownResponseHeaderName(index), value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        Select Case name
            Case "Content-Length" : _context.Response.ContentLength64 = CLng(value)
            Case "Content-Type" : _context.Response.ContentType = value
            Case "Location" : _context.Response.RedirectLocation = value
            ' These headers are dropped, so HttpListener sets chunking and connection handling
            ' itself.
            Case "Transfer-Encoding", "Connection", "Keep-Alive"
            Case Else : _context.Response.AddHeader(name, value)
        End Select
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        _context.Response.OutputStream.Write(data, 0, length)
    End Sub

    Public Overrides Sub SendResponseFromFile(ByVal filename As String, ByVal offset As Long, ByVal length As Long)
        Dim data As Byte() = File.ReadAllBytes(filename)
        _context.Response.OutputStream.Write(data, CInt(offset), CInt(length))
    End Sub

    Public Overrides Sub FlushResponse(ByVal finalFlush As Boolean)
        If finalFlush Then _context.Response.Close()
    End Sub

    Public Overrides Sub EndOfRequest()
    End Sub

End Class
