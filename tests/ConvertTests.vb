Imports System.IO
Imports System.Text.RegularExpressions

Public Class ConvertTests
    ''' <summary>
    ''' Each file line of an HTML mail: its link, then its name.
    ''' </summary>
    Private Function FileLinks(ByVal html As String) As Dictionary(Of String, String)
        ' Both groups stop at whitespace, so a name with a space is not matched, and ToDictionary
        ' throws when a name is linked twice, which is why the twice case counts matches instead.
        Return Regex.Matches(html, "<a href=(\S+)>(\S+) \[").Cast(Of Match)().ToDictionary(Function(m) m.Groups(2).Value, Function(m) m.Groups(1).Value)
    End Function

    <Fact>
    Public Sub ConvertSendsTheMailWithWorkingLinksInPlaceOfItsAttachments()
        SignIn()
        ' The files are 6, 300000 and 0 bytes; the empty one gets no link and stays attached next
        ' to the icon.
        Dim a As String = NewFile("a.txt", 6), b As String = NewFile("b.bin", 300000), empty As String = NewFile("empty.txt", 0)
        Run("open bob@example.org | Convert html | Hello | html | " & a & ";" & b & ";" & empty)
        Run("click BtnConvert")
        Dim mail = WaitSent("Convert html")

        Assert.Equal({"empty.txt", "IxratroIcon.png"}, AttachmentNames(mail))
        Dim links As Dictionary(Of String, String) = FileLinks(mail.HTMLBody)
        Assert.Equal({"a.txt", "b.bin"}, links.Keys.OrderBy(Function(k) k))
        Assert.Equal(File.ReadAllBytes(a), Fetch(links("a.txt")))
        Assert.Equal(File.ReadAllBytes(b), Fetch(links("b.bin")))
        ' The body gives the expiry as tomorrow's short date.
        Assert.Contains("The files are available until " & Now.AddDays(1).ToShortDateString(), mail.HTMLBody)
        ' The icon is embedded: the img in the body refers by cid to the content id stored on the
        ' last attachment.
        Assert.Contains("src=""cid:" & mail.Attachments.Last().PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x3712001F") & """", mail.HTMLBody)
        ' Exactly one collection link is recorded in the mail's headers, and the body links to
        ' that same address.
        Dim collection As String = New IxratroMailHeaderInterface(mail).getBuckets().Single()
        Assert.Contains("<a href=" & collection & ">this collection", mail.HTMLBody)
        ' The collection answers with JSON, so the file name appears in quotes.
        Assert.Contains("""b.bin""", Text.Encoding.UTF8.GetString(Fetch(collection)))
        Assert.Single(Host.Application.SentItems.Where(Function(m) m Is mail))

        ' The same file again is not uploaded again: its link is the stored file's.
        Dim stored As Integer = StoredFiles()
        Run("open bob@example.org | Convert again | Hello | html | " & a)
        Run("click BtnConvert")
        Assert.Equal(File.ReadAllBytes(a), Fetch(FileLinks(WaitSent("Convert again").HTMLBody)("a.txt")))
        Assert.Equal(stored, StoredFiles())

        ' A new file attached twice gets a link for each.
        Dim twice As String = NewFile("twice.txt", 60)
        Run("open bob@example.org | Convert twice | Hello | html | " & twice & ";" & twice)
        Run("click BtnConvert")
        ' Matches are counted here because FileLinks would throw on the repeated name.
        Assert.Equal(2, Regex.Matches(WaitSent("Convert twice").HTMLBody, ">twice.txt \[").Count)
    End Sub

    <Fact>
    Public Sub APlainTextMailGetsALineForEachFile()
        SignIn()
        Dim a As String = NewFile("notes.txt", 40)
        Run("open bob@example.org | Convert text | Hello there | text | " & a)
        Run("click BtnConvert")
        Dim mail = WaitSent("Convert text")
        ' In plain text the expiry line comes first, and the file lines come after the original
        ' text.
        Assert.StartsWith("The files are available until ___", mail.Body)
        ' Without Multiline, $ ties the link to the end of the body; \r?\n accepts either kind of
        ' line break.
        Dim line As Match = Regex.Match(mail.Body, "Hello there\r?\nnotes.txt \[40 B\] @ (\S+)$")
        ' The body is passed as the failure message so that a mismatch shows what was sent.
        Assert.True(line.Success, mail.Body)
        Assert.Equal(File.ReadAllBytes(a), Fetch(line.Groups(1).Value))
        Assert.DoesNotContain("notes.txt", AttachmentNames(mail))
    End Sub

    <Fact>
    Public Sub AnUploadThatFailsShowsItsProgressThenIsDropped()
        SignIn()
        ' Port 0 lets the system pick a free port. Connections to it are queued, but nothing
        ' answers, so the 40000000-byte upload stalls with its progress showing on the ribbon.
        Dim stalled As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        stalled.Start()
        Dim address As String = MySettings.Default.host
        MySettings.Default.host = "127.0.0.1:" & CType(stalled.LocalEndpoint, Net.IPEndPoint).Port
        Try
            Run("open bob@example.org | Convert stalled | Hello | html | " & NewFile("big.bin", 40000000))
            Run("click BtnConvert")
            Assert.Matches("BtnConvert: label=\d+% / [\d.]+ MB visible=True", Until(Function() Run("ribbon"), Function(r) r.Contains("%")))
            ' Accepting and closing the queued connection breaks the upload; the test then waits
            ' until the add-in counts no bytes left for this mail.
            stalled.AcceptTcpClient().Close()
            stalled.Stop()
            Until(Function() Globals.ThisAddIn.MyCollection.getMailItemTotalBytesLeftToUpload(Host.Window.CurrentItem), Function(left) left = 0)
        Finally
            MySettings.Default.host = address
        End Try
        ' After the failure the usual label returns, the mail stays unsent and big.bin is still
        ' attached.
        Assert.Contains("BtnConvert: label=Convert attachments", Run("ribbon"))
        Assert.False(IsSent("Convert stalled"))
        Assert.Contains("big.bin", AttachmentNames(Host.Window.CurrentItem))
    End Sub

    <Fact>
    Public Sub RefusedLinksAreShownAndTheMailIsNotSent()
        SignIn()
        Dim a As String = NewFile("refused.txt", 30)
        Run("open bob@example.org | Links given | Hello | html | " & a)
        Run("click BtnConvert")
        WaitSent("Links given")
        ' The same file is not uploaded again: only its links are asked for, once the sign-in has expired.
        Dim token As String = MySettings.Default.authToken
        ' With a token the server does not know, the request for links on the already stored file
        ' is refused.
        MySettings.Default.authToken = "expired"
        Try
            Run("open bob@example.org | Links refused | Hello | html | " & a)
            Run("click BtnConvert")
            WaitWindow("The file-sharing service refused the request.")
            Run("press OK")
        Finally
            ' The real token is restored in Finally so that the following tests stay signed in.
            MySettings.Default.authToken = token
        End Try
        Assert.False(IsSent("Links refused"))
        ' A refusal leaves the attachment in place.
        Assert.Contains("refused.txt", AttachmentNames(Host.Window.CurrentItem))
    End Sub

    ''' <summary>
    ''' Counts the invalidations that reach it in place of the window's ribbon.
    ''' </summary>
    Private Class CountingRibbon
        Implements Microsoft.Office.Core.IRibbonUI
        ''' <summary>
        ''' Count is raised with Interlocked because the calls come from the bar's worker rather
        ''' than from the test's thread.
        ''' </summary>
        Public Count As Integer

        Public Sub Invalidate() Implements Microsoft.Office.Core.IRibbonUI.Invalidate
            Threading.Interlocked.Increment(Count)
        End Sub
    End Class

    <Fact>
    Public Sub TheProgressBarStartedAgainAtOnceRunsOneWorker()
        Run("open")
        Dim bar As RibbonProgressBar = Globals.ThisAddIn.progressBar
        ' The test waits until neither bar is running, so only steps started by this test are
        ' counted.
        Until(Function() bar.isStarted Or Globals.ThisAddIn.progressBar2.isStarted, Function(running) Not running)
        Dim ribbon As Microsoft.Office.Core.IRibbonUI = Globals.ThisAddIn.appRibbonUI
        Dim counting As New CountingRibbon
        ' Swapping the ribbon interface sends every invalidation into the counter, and Finally
        ' puts the real one back.
        Globals.ThisAddIn.appRibbonUI = counting
        Try
            bar.start()
            ' A halt straight after a start, followed by a new start, is the case in which a first
            ' worker could keep running beside the second.
            bar.halt()
            bar.start()
            ' In 1000 ms a single worker stepping every 41 ms makes about 24 steps, which lies
            ' inside 2 to 36; two workers would make about 48.
            Threading.Thread.Sleep(1000)
            bar.halt()
        Finally
            Globals.ThisAddIn.appRibbonUI = ribbon
        End Try
        ' One worker steps every 41 ms, about 25 times a second; two would step about 50 times.
        Assert.InRange(counting.Count, 2, 36)
    End Sub
End Class
