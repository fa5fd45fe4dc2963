' Stand-in for the GmWebSearch server: serves GmWebSearch.asmx with Mono's System.Web from an
' HttpListener on 127.0.0.1. Usage: mono bin/GmWebSearchService.dll [http://127.0.0.1:8731/]
Imports System.IO
Imports System.Net
Imports System.Web
Imports System.Web.Hosting

''' <summary>
''' Serves GmWebSearch.asmx from an HttpListener by handing each request to System.Web inside an
''' ASP.NET application domain that CreateApplicationHost sets up over the folder above bin. Main
''' accepts connections in an endless loop and answers each one on a thread-pool thread. Answer
''' flattens the headers into name/value pairs and buffers the body, then calls Site.Process across
''' the domain boundary. There, a ListenerWorkerRequest runs through HttpRuntime and collects the
''' status, content type and reply bytes. Process blocks until EndOfRequest sets Finished, and only
''' then reads the results.
''' </summary>
Module ServiceHost
    Sub Main(ByVal args() As String)
        Dim strPrefix As String = If(args.Length > 0, args(0), "http://127.0.0.1:8731/")
        ' The site is the folder above bin/, where GmWebSearch.asmx and data.xml lie.
        Dim strSite As String = Path.GetDirectoryName(Path.GetDirectoryName(GetType(ServiceHost).Assembly.Location))
        Dim objSite As Site = CType(ApplicationHost.CreateApplicationHost(GetType(Site), "/", strSite), Site)
        Dim objListener As New HttpListener()
        objListener.Prefixes.Add(strPrefix)
        objListener.Start()
        Console.WriteLine("GmWebSearch stand-in listening on " & strPrefix)
        Do
            Dim objContext As HttpListenerContext = objListener.GetContext()
            Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(objSite, objContext))
        Loop
    End Sub

    Private Sub Answer(ByVal objSite As Site, ByVal objContext As HttpListenerContext)
        Try
            Dim objRequest As HttpListenerRequest = objContext.Request
            Dim aryBody As Byte()
            Using objBody As New MemoryStream()
                objRequest.InputStream.CopyTo(objBody)
                aryBody = objBody.ToArray()
            End Using
            Dim lstHeaders As New List(Of String)
            For Each strName As String In objRequest.Headers.AllKeys
                lstHeaders.Add(strName)
                lstHeaders.Add(objRequest.Headers(strName))
            Next
            Dim intStatus As Integer, strContentType As String = Nothing
            Dim aryReply As Byte() = objSite.Process(objRequest.HttpMethod, objRequest.Url.AbsolutePath.TrimStart("/"c), objRequest.Url.Query.TrimStart("?"c), lstHeaders.ToArray(), aryBody, intStatus, strContentType)
            objContext.Response.StatusCode = intStatus
            If strContentType IsNot Nothing Then objContext.Response.ContentType = strContentType
            objContext.Response.ContentLength64 = aryReply.Length
            objContext.Response.OutputStream.Write(aryReply, 0, aryReply.Length)
        Catch ex As Exception
            Console.Error.WriteLine(ex)
            objContext.Response.StatusCode = 500
        End Try
        objContext.Response.Close()
    End Sub
End Module

''' <summary>Runs in the ASP.NET application domain and hands each request to System.Web.</summary>
Public Class Site
    Inherits MarshalByRefObject

    Public Function Process(ByVal strVerb As String, ByVal strPage As String, ByVal strQuery As String, ByVal aryHeaders As String(), ByVal aryBody As Byte(), ByRef intStatus As Integer, ByRef strContentType As String) As Byte()
        Dim objRequest As New ListenerWorkerRequest(strVerb, strPage, strQuery, aryHeaders, aryBody)
        HttpRuntime.ProcessRequest(objRequest)
        objRequest.Finished.WaitOne()
        intStatus = objRequest.Status
        strContentType = objRequest.ContentType
        Return objRequest.Reply.ToArray()
    End Function

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>A request read off the listener: verb, headers and body in; status, type and body out.</summary>
Friend Class ListenerWorkerRequest
    Inherits SimpleWorkerRequest

    Private ReadOnly m_strVerb As String
    Private ReadOnly m_dicHeaders As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly m_aryBody As Byte()
    Public ReadOnly Finished As New Threading.ManualResetEvent(False)
    Public ReadOnly Reply As New MemoryStream()
    Public Status As Integer = 200
    Public ContentType As String

    Public Sub New(ByVal strVerb As String, ByVal strPage As String, ByVal strQuery As String, ByVal aryHeaders As String(), ByVal aryBody As Byte())
        MyBase.New(strPage, strQuery, TextWriter.Null)
        m_strVerb = strVerb
        For i As Integer = 0 To aryHeaders.Length - 2 Step 2
            m_dicHeaders(aryHeaders(i)) = aryHeaders(i + 1)
        Next
        m_aryBody = aryBody
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return m_strVerb
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Dim strValue As String = Nothing
        m_dicHeaders.TryGetValue(GetKnownRequestHeaderName(index), strValue)
        Return strValue
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Dim strValue As String = Nothing
        m_dicHeaders.TryGetValue(name, strValue)
        Return strValue
    End Function

    Public Overrides Function GetUnknownRequestHeaders() As String()()
        Return (From kv In m_dicHeaders Where GetKnownRequestHeaderIndex(kv.Key) < 0 Select New String() {kv.Key, kv.Value}).ToArray()
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return m_aryBody
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        Status = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        If index = HeaderContentType Then ContentType = value
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        If String.Equals(name, "Content-Type", StringComparison.OrdinalIgnoreCase) Then ContentType = value
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        Reply.Write(data, 0, length)
    End Sub

    Public Overrides Sub EndOfRequest()
        Finished.Set()
    End Sub
End Class
