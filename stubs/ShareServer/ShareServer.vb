' Stand-in for the file-sharing service that the add-in talks to: an HTTP server on 127.0.0.1 that
' knows one account, keeps uploaded files in a folder, makes links for them (one per file and one for
' the collection, with a lifetime and, when secured, the addresses allowed) and serves them. Its
' messages are the add-in's own Serializable classes as JSON. The sign-in is a plain stand-in.
'   POST /auth                 {userName, pwd, ...}          -> IxratroAuthItem
'   POST /upload?name=NAME     the file's bytes (token)      -> uploadMsgBase with the stored file
'   POST /links                IxratroExchangeObject (token) -> links and collectionLink
'   GET  /file/ID?user=ADDR    the file's bytes
'   GET  /collection/ID?user=ADDR                            -> files and their links
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json
Imports OutlookAddIn2

Public Class ShareServer
    Private Class Link
        Public Files As New List(Of IxratroFileObject)
        Public Links As New Dictionary(Of String, String)
        Public Expires As DateTime
        Public Recipients As List(Of String)
    End Class

    Private Class Refused
        Inherits Exception
        Public ReadOnly Status As HttpStatusCode
        Public Sub New(ByVal status As HttpStatusCode)
            Me.Status = status
        End Sub
    End Class

    Private ReadOnly m_listener As New HttpListener
    Private ReadOnly m_folder As String
    Private ReadOnly m_address As String
    Private ReadOnly m_password As String
    Private ReadOnly m_tokens As New HashSet(Of String)
    Private ReadOnly m_files As New Dictionary(Of String, IxratroFileObject)
    Private ReadOnly m_links As New Dictionary(Of String, Link)

    Public Sub New(ByVal port As Integer, ByVal folder As String, ByVal address As String, ByVal password As String)
        m_folder = Directory.CreateDirectory(folder).FullName
        m_address = address.ToLower()
        m_password = password
        m_listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        m_listener.Start()
        Threading.ThreadPool.QueueUserWorkItem(AddressOf listen)
    End Sub

    Public Sub [Stop]()
        m_listener.Close()
    End Sub

    Private Sub listen(ByVal state As Object)
        While m_listener.IsListening
            Try
                Dim context As HttpListenerContext = m_listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() answer(context))
            Catch ex As HttpListenerException
                Return
            Catch ex As ObjectDisposedException
                Return
            End Try
        End While
    End Sub

    ''' <summary>
    ''' The request's body is read and a file is sent outside the lock, so a slow client holds up
    ''' no other.
    ''' </summary>
    Private Sub answer(ByVal context As HttpListenerContext)
        Dim request As HttpListenerRequest = context.Request
        Dim path As String() = request.Url.AbsolutePath.Trim("/"c).Split("/"c)
        Dim body As New MemoryStream()
        Dim result As Object = Nothing
        Dim file As IxratroFileObject = Nothing
        Try
            request.InputStream.CopyTo(body)
            SyncLock m_links
                If path(0) <> "auth" And request.HttpMethod = "POST" And Not m_tokens.Contains(request.Headers("X-Auth-Token")) Then Throw New Refused(HttpStatusCode.Unauthorized)
                Select Case path(0)
                    Case "auth"
                        result = signIn(read(Of Dictionary(Of String, String))(body))
                    Case "upload"
                        result = store(request.QueryString("name"), body.ToArray())
                    Case "links"
                        result = makeLinks(read(Of IxratroExchangeObject)(body), "http://" & request.Url.Authority)
                    Case "file"
                        file = open(path(1), request.QueryString("user")).Files(0)
                    Case "collection"
                        Dim link As Link = open(path(1), request.QueryString("user"))
                        result = New IxratroExchangeObject With {.files = link.Files, .links = link.Links}
                    Case Else
                        Throw New Refused(HttpStatusCode.NotFound)
                End Select
            End SyncLock
            If file IsNot Nothing Then
                context.Response.AddHeader("Content-Disposition", "attachment; filename=""" & file.name & """")
                Using input As FileStream = IO.File.OpenRead(IO.Path.Combine(m_folder, file.id))
                    input.CopyTo(context.Response.OutputStream)
                End Using
            Else
                Dim json As Byte() = Text.Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(result))
                context.Response.ContentType = "application/json"
                context.Response.OutputStream.Write(json, 0, json.Length)
            End If
        Catch ex As Refused
            context.Response.StatusCode = ex.Status
        Catch ex As Exception
            context.Response.StatusCode = HttpStatusCode.BadRequest
        End Try
        context.Response.Close()
    End Sub

    Private Function read(Of T)(ByVal body As MemoryStream) As T
        Return JsonConvert.DeserializeObject(Of T)(Text.Encoding.UTF8.GetString(body.ToArray()))
    End Function

    Private Function signIn(ByVal form As Dictionary(Of String, String)) As IxratroAuthItem
        If form("userName").ToLower() <> m_address Or form("pwd") <> m_password Then Throw New Refused(HttpStatusCode.Forbidden)
        Dim auth As New IxratroAuthItem With {.auth_token = Guid.NewGuid().ToString("N"), .auth_validity = 86400, .account_id = 1}
        m_tokens.Add(auth.auth_token)
        Return auth
    End Function

    ''' <summary>
    ''' The size and checksum are those of the bytes received.
    ''' </summary>
    Private Function store(ByVal name As String, ByVal bytes As Byte()) As uploadMsgBase
        Dim file As New IxratroFileObject With {.id = Guid.NewGuid().ToString("N"), .name = name, .size = bytes.Length}
        IO.File.WriteAllBytes(IO.Path.Combine(m_folder, file.id), bytes)
        Using md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            file.checksum = BitConverter.ToString(md5.ComputeHash(bytes)).Replace("-", "")
        End Using
        m_files.Add(file.id, file)
        Return New uploadMsgBase With {.data = New List(Of IxratroFileObject) From {file}}
    End Function

    Private Function makeLinks(ByVal asked As IxratroExchangeObject, ByVal site As String) As IxratroExchangeObject
        Dim collection As New Link With {.Expires = DateTime.Now.AddSeconds(asked.validity),
            .Recipients = If(asked.recipients Is Nothing, Nothing, asked.recipients.Select(Function(r) r.ToLower()).ToList())}
        For Each asked_file As IxratroFileObject In asked.data
            If Not m_files.ContainsKey(asked_file.id) Then Throw New Refused(HttpStatusCode.NotFound)
            Dim link As New Link With {.Expires = collection.Expires, .Recipients = collection.Recipients}
            link.Files.Add(m_files(asked_file.id))
            collection.Files.Add(m_files(asked_file.id))
            collection.Links(asked_file.id) = site & "/file/" & add(link)
        Next
        Return New IxratroExchangeObject With {.links = collection.Links, .validity = asked.validity,
                                               .collectionLink = site & "/collection/" & add(collection)}
    End Function

    Private Function add(ByVal link As Link) As String
        Dim id As String = Guid.NewGuid().ToString("N")
        m_links.Add(id, link)
        Return id
    End Function

    ''' <summary>
    ''' An expired link is gone; a secured one opens only for an address among its recipients.
    ''' </summary>
    Private Function open(ByVal id As String, ByVal user As String) As Link
        If Not m_links.ContainsKey(id) Then Throw New Refused(HttpStatusCode.NotFound)
        Dim link As Link = m_links(id)
        If link.Expires < DateTime.Now Then Throw New Refused(HttpStatusCode.Gone)
        If link.Recipients IsNot Nothing AndAlso Not link.Recipients.Contains((user & "").ToLower()) Then Throw New Refused(HttpStatusCode.Forbidden)
        Return link
    End Function

    Public Shared Sub Main(ByVal args As String())
        If args.Length < 4 Then
            Console.WriteLine("usage: ShareServer.exe PORT FOLDER ACCOUNT_ADDRESS PASSWORD")
            Return
        End If
        Dim server As New ShareServer(args(0), args(1), args(2), args(3))
        Console.WriteLine("listening on http://127.0.0.1:" & args(0) & "/, files in " & args(1))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Class
