Imports System.IO
Imports System.Net
Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' What every test works through, started once: the file-sharing stand-in with one account, and the
''' Outlook stand-in with the add-in loaded and pointed at it by its settings.
''' </summary>
Module Stand
    ''' <summary>
    ''' This is a unique directory per run. StoredFiles counts only the files directly inside it,
    ''' and NewFile writes beside it.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "share-" & Guid.NewGuid().ToString("N"))
    Public Server As ShareServer
    Private m_host As OutlookHost

    ''' <summary>
    ''' Starts everything on first access. The port and server come first, then the settings, and
    ''' only then the host that loads the add-in, so the add-in reads these values when it starts.
    ''' </summary>
    Public ReadOnly Property Host As OutlookHost
        Get
            If m_host Is Nothing Then
                Dim port As Integer = FreePort()
                Server = New ShareServer(port, Folder, "me@example.org", "secret")
                With MySettings.Default
                    .host = "127.0.0.1:" & port
                    .secured = "False"
                    .userName = "me@example.org"
                    .pwd = "secret"
                    .lang = "en-US"
                    .defaultValidity = "86400"
                    .replaceMinSize = "0"
                    .autoReplace = "0"
                    .AutoConvert = "False"
                End With
                m_host = OutlookHost.Start(GetType(ThisAddIn).Assembly.Location, "me@example.org")
            End If
            Return m_host
        End Get
    End Property

    Public Function FreePort() As Integer
        ' Port 0 lets the system pick a free loopback port. The listener is stopped at once so the
        ' server can bind that number.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    ''' <summary>
    ''' Every command goes through Host, so the first Run of a test session starts the server and
    ''' Outlook host.
    ''' </summary>
    Public Function Run(ByVal command As String) As String
        Return Host.Run(command)
    End Function

    ''' <summary>
    ''' Runs on the window's thread, as Outlook calls the add-in.
    ''' </summary>
    Public Function OnUi(ByVal action As Action) As Task(Of String)
        ' The action is wrapped in a function returning an empty string so it fits Host.Post. The
        ' task completes when the action returns, which may be after a modal box is answered.
        Return Host.Post(Function()
                             action()
                             Return ""
                         End Function)
    End Function

    Public Sub SignIn()
        Run("open")
        ' A session that is already authenticated is reused, so repeated SignIn calls across tests
        ' click Connect at most once.
        If Not Globals.ThisAddIn.authenticated Then Run("click BtnConnect")
        Assert.True(Globals.ThisAddIn.authenticated)
    End Sub

    Public Function NewFile(ByVal name As String, ByVal size As Integer) As String
        ' The upper bound size - 1 gives exactly size bytes. A size of 0 gives an empty array.
        Dim bytes(size - 1) As Byte
        Call New Random().NextBytes(bytes)
        ' A fresh sibling directory of Folder per file keeps equal names from colliding and keeps
        ' test files out of StoredFiles.
        NewFile = Path.Combine(Directory.CreateDirectory(Path.Combine(Folder, "..", Guid.NewGuid().ToString("N"))).FullName, name)
        File.WriteAllBytes(NewFile, bytes)
    End Function

    ''' <summary>
    ''' Polls up to 200 times, 100 ms apart, for about 20 seconds. It returns the first value that
    ''' passes found; otherwise it throws with the last value seen.
    ''' </summary>
    Public Function Until(Of T)(ByVal look As Func(Of T), ByVal found As Func(Of T, Boolean)) As T
        For i As Integer = 1 To 200
            Until = look()
            If found(Until) Then Return Until
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("still " & Convert.ToString(Until))
    End Function

    ''' <summary>
    ''' The form in front once its text holds what is awaited.
    ''' </summary>
    Public Function WaitWindow(ByVal text As String) As String
        Return Until(Function() Run("window"), Function(shown) shown.Contains(text))
    End Function

    ''' <summary>
    ''' Answers the file dialog: the file name box is its 8th control.
    ''' </summary>
    Public Sub ChooseFiles(ByVal ParamArray files As String())
        WaitWindow("Choose the files to share")
        ' Index 7 is the 8th control counted from zero. The quoted, space-separated names are the
        ' format a file dialog's name box takes for several files.
        Run("fill 7 " & String.Join(" ", files.Select(Function(f) """" & f & """")))
        Run("press Open")
    End Sub

    Public Function WaitSent(ByVal subject As String) As Outlook.MailItem
        ' Returns the first sent mail whose subject matches exactly, so each test uses its own
        ' subject.
        Return Until(Function() Host.Application.SentItems.ToArray().FirstOrDefault(Function(m) m.Subject = subject), Function(m) m IsNot Nothing)
    End Function

    Public Function IsSent(ByVal subject As String) As Boolean
        ' Checks once without waiting, unlike WaitSent.
        Return Host.Application.SentItems.ToArray().Any(Function(m) m.Subject = subject)
    End Function

    Public Function Fetch(ByVal link As String, Optional ByVal user As String = "bob@example.org") As Byte()
        Using client As New WebClient
            ' The user goes in the query string. DownloadData throws WebException on an error
            ' status, and the validity tests read that status.
            Return client.DownloadData(link & "?user=" & user)
        End Using
    End Function

    Public Function AttachmentNames(ByVal mail As Outlook.MailItem) As String()
        Return mail.Attachments.ToArray().Select(Function(a) a.FileName).ToArray()
    End Function

    Public Function StoredFiles() As Integer
        ' Subdirectories and their files are not counted.
        Return Directory.GetFiles(Folder).Length
    End Function
End Module
