' 产品 Web 服务服务端的替身（stand-in for the product's web service server）。
' 用法：mono bin/DatumDealServer.exe <主机> <端口>，服务地址 http://<主机>:<端口>/WebDatumDeal.asmx
' HttpListener 收到的请求交给本进程内的 ASP.NET（ApplicationHost）执行；站点目录为 bin 的上一级。
Imports System.Net
Imports System.Web
Imports System.Web.Hosting

Module Program
    Sub Main(ByVal args() As String)
        Dim cSite As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
        Dim oHost As WebHost = CType(ApplicationHost.CreateApplicationHost(GetType(WebHost), "/", cSite), WebHost)
        oHost.Run("http://" & args(0) & ":" & args(1) & "/")
    End Sub
End Module

''' <summary>在 ASP.NET 的应用程序域中运行：先取注册码，再逐个处理请求</summary>
Public Class WebHost
    Inherits MarshalByRefObject

    Public Sub Run(ByVal cPrefix As String)
        Call New claZchm().z_GetZchm(False, InsideVersion.Web服务)
        Dim oListener As New HttpListener
        oListener.Prefixes.Add(cPrefix)
        oListener.Start()
        Console.WriteLine("listening " & cPrefix)
        ' Requests are served one at a time on this thread, each body read fully before ASP.NET
        ' sees it, whereas IIS hosting serves them concurrently.
        Do
            HttpRuntime.ProcessRequest(New ListenerRequest(oListener.GetContext()))
        Loop
    End Sub

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>把一个 HttpListener 请求交给 ASP.NET：方法、请求头、预读的请求体；状态、内容类型、响应体写回</summary>
Public Class ListenerRequest
    Inherits SimpleWorkerRequest
    Private ReadOnly oCtx As HttpListenerContext
    Private ReadOnly aBody() As Byte

    Public Sub New(ByVal oCtx As HttpListenerContext)
        MyBase.New(oCtx.Request.Url.AbsolutePath.TrimStart("/"c), oCtx.Request.Url.Query.TrimStart("?"c), Nothing)
        Me.oCtx = oCtx
        Dim oStream As New MemoryStream
        oCtx.Request.InputStream.CopyTo(oStream)
        aBody = oStream.ToArray()
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return oCtx.Request.HttpMethod
    End Function
    Public Overrides Function GetKnownRequestHeader(ByVal nIndex As Integer) As String
        Return oCtx.Request.Headers(GetKnownRequestHeaderName(nIndex))
    End Function
    Public Overrides Function GetUnknownRequestHeader(ByVal cName As String) As String
        Return oCtx.Request.Headers(cName)
    End Function
    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return aBody
    End Function
    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Only the status code, Content-Type and body reach the client here; the reason text and every
    ''' other known response header are dropped.
    ''' </summary>
    Public Overrides Sub SendStatus(ByVal nCode As Integer, ByVal cText As String)
        oCtx.Response.StatusCode = nCode
    End Sub
    Public Overrides Sub SendKnownResponseHeader(ByVal nIndex As Integer, ByVal cValue As String)
        If nIndex = HeaderContentType Then oCtx.Response.ContentType = cValue
    End Sub
    Public Overrides Sub SendResponseFromMemory(ByVal aData() As Byte, ByVal nLength As Integer)
        oCtx.Response.OutputStream.Write(aData, 0, nLength)
    End Sub
    Public Overrides Sub EndOfRequest()
        oCtx.Response.Close()
    End Sub
End Class
