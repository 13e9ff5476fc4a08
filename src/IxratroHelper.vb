Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json

''' <summary>
''' The add-in's talks with the file-sharing service, and the small helpers that the mail texts use.
''' Every request is built from My.Settings: host, secured for https or http, stdTimeout, and the
''' token of the sign-in.
''' </summary>
Public Module IxratroHelper
    ' Outlook's property for an attachment's content id, which an HTML body's "cid:" refers to.
    Private Const ContentIdProperty As String = "http://schemas.microsoft.com/mapi/proptag/0x3712001F"

    Public Sub setLanguage()
        My.Resources.IxratroRessources.Culture = New Globalization.CultureInfo(My.Settings.lang)
    End Sub

    ''' <summary>
    ''' Attaches the logo to the mail, inline, and gives the content id that its image refers to.
    ''' </summary>
    Public Function getLogoCid(ByVal mItem As Outlook.MailItem) As String
        Dim cid As String = "IxratroIcon." & Guid.NewGuid().ToString("N")
        Dim logoPath As String = tempFile("IxratroIcon.png")
        My.Resources.IxratroRessources.IxratroIcon.Save(logoPath, Drawing.Imaging.ImageFormat.Png)
        mItem.Attachments.Add(logoPath).PropertyAccessor.SetProperty(ContentIdProperty, cid)
        Return cid
    End Function

    ''' <summary>
    ''' A size in bytes as people read it: 1536 gives "1.5 KB".
    ''' </summary>
    Public Function FormatStorageValue(ByVal bytes As Double) As String
        Dim units() As String = {"B", "KB", "MB", "GB", "TB"}
        Dim unit As Integer = 0
        While bytes >= 1024 And unit < units.Length - 1
            bytes /= 1024
            unit += 1
        End While
        Return Math.Round(bytes, 1) & " " & units(unit)
    End Function

    ''' <summary>
    ''' A path under a new folder of its own, so that files of the same name never meet.
    ''' </summary>
    Friend Function tempFile(ByVal name As String) As String
        Return Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName, name)
    End Function

    Friend Function createRequest(ByVal service As String, ByVal timeout As Integer) As HttpWebRequest
        Dim request As HttpWebRequest = WebRequest.Create(If(CBool(My.Settings.secured), "https://", "http://") & My.Settings.host & "/" & service)
        request.Timeout = timeout
        request.Headers("X-Auth-Token") = My.Settings.authToken
        Return request
    End Function

    Friend Function readAnswer(Of T)(ByVal request As WebRequest) As T
        Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
            Return JsonConvert.DeserializeObject(Of T)(reader.ReadToEnd())
        End Using
    End Function

    Private Function post(Of T)(ByVal service As String, ByVal message As Object) As T
        Dim request As HttpWebRequest = createRequest(service, My.Settings.stdTimeout)
        request.Method = "POST"
        request.ContentType = "application/json"
        Using writer As New StreamWriter(request.GetRequestStream())
            writer.Write(JsonConvert.SerializeObject(message))
        End Using
        Return readAnswer(Of T)(request)
    End Function

    ''' <summary>
    ''' Signs in with the account of the settings and keeps the token; the ribbon then shows the
    ''' commands. A refusal or a silent server shows its message and leaves the add-in signed out.
    ''' </summary>
    Public Sub accessService()
        setLanguage()
        Try
            Dim auth As IxratroAuthItem = post(Of IxratroAuthItem)("auth", New Dictionary(Of String, String) From {
                {"userName", My.Settings.userName}, {"pwd", My.Settings.pwd}, {"appId", My.Settings.appId},
                {"appVersion", My.Settings.appVersion}, {"deviceId", My.Settings.deviceId}})
            My.Settings.authToken = auth.auth_token
            My.Settings.accountId = auth.account_id
            Globals.ThisAddIn.authenticated = True
        Catch ex As WebException
            Globals.ThisAddIn.authenticated = False
            showFailure(ex)
        End Try
        Globals.ThisAddIn.appRibbonUI.Invalidate()
    End Sub

    ''' <summary>
    ''' Tells what went wrong with a call to the service: that it can't be reached, that it refused,
    ''' or any other error with its message.
    ''' </summary>
    Friend Sub showFailure(ByVal ex As Exception)
        If TypeOf ex Is WebException Then
            MsgBox(If(CType(ex, WebException).Response Is Nothing, My.Resources.IxratroRessources.webException, My.Resources.IxratroRessources.webAuthException))
        Else
            MsgBox(My.Resources.IxratroRessources.sysException & " " & ex.Message)
        End If
    End Sub

    ''' <summary>
    ''' Links for the collection's files, valid for its validity and, when secured, for its
    ''' recipients only.
    ''' </summary>
    Public Function GetLinks(ByVal IxratroDC As IxratroDocCollection) As IxratroExchangeObject
        Return requestLinks(IxratroDC.Collection, IxratroDC.validity, If(IxratroDC.secured, IxratroDC.recipients, Nothing))
    End Function

    Public Function GetLinks(ByVal Collection As Dictionary(Of Guid, IxratroAsyncUploadObject), ByVal validity As UInt32) As IxratroExchangeObject
        Return requestLinks(Collection, validity, Nothing)
    End Function

    Private Function requestLinks(ByVal Collection As Dictionary(Of Guid, IxratroAsyncUploadObject), ByVal validity As UInt32,
                                  ByVal recipients As List(Of String)) As IxratroExchangeObject
        Dim WEO As New IxratroExchangeObject
        WEO.data = (From kvp In Collection Select kvp.Value.file).ToList()
        WEO.validity = validity
        WEO.recipients = recipients
        Return post(Of IxratroExchangeObject)("links", WEO)
    End Function

    ''' <summary>
    ''' Runs on a worker thread: downloads the files of each collection link that the mail holds, as
    ''' the current user, and attaches them again. Any refusal leaves the mail as it was.
    ''' </summary>
    Public Sub ixratroRecoverDocs(ByVal state As Object)
        Dim mItem As Outlook.MailItem = state
        Dim user As String = "?user=" & Uri.EscapeDataString(Globals.ThisAddIn.Application.Session.CurrentUser.Address)
        Dim files As New List(Of String)
        setLanguage()
        Globals.ThisAddIn.progressBar2.start()
        Try
            For Each link As String In New IxratroMailHeaderInterface(mItem).getBuckets()
                Dim request As WebRequest = WebRequest.Create(link & user)
                request.Timeout = My.Settings.stdTimeout
                Dim WEO As IxratroExchangeObject = readAnswer(Of IxratroExchangeObject)(request)
                For Each file As IxratroFileObject In WEO.files
                    files.Add(tempFile(file.name))
                    Using client As New WebClient
                        client.DownloadFile(WEO.links(file.id) & user, files.Last())
                    End Using
                Next
            Next
            For Each file As String In files
                mItem.Attachments.Add(file)
            Next
        Catch ex As Exception
            showFailure(ex)
        Finally
            Globals.ThisAddIn.progressBar2.halt()
        End Try
    End Sub
End Module
