Imports System.IO
Imports System.Net

Public Class GalleryTests
    <Fact>
    Public Sub CreateGallerySendsOneLinkToTheChosenFilesAndCancelSendsNothing()
        SignIn()
        Dim a As String = NewFile("one.txt", 10), b As String = NewFile("two.txt", 20)
        Run("open bob@example.org | Gallery | Hello | html |")
        ' The click blocks on the file dialog, so it is posted and awaited after ChooseFiles has
        ' answered the dialog.
        Dim click As Task(Of String) = Host.Post("click BtnCreateGalleryClick")
        ChooseFiles(a, b)
        click.Wait()
        Dim mail = WaitSent("Gallery")
        Dim link As String = New IxratroMailHeaderInterface(mail).getBuckets().Single()
        ' The HTML body holds one collection link and the file count, here 2.
        Assert.Contains("Files are shared with you in <a href=" & link & ">this collection </a>(files : 2)", mail.HTMLBody)
        Dim listing As String = Text.Encoding.UTF8.GetString(Fetch(link))
        Assert.Contains("""one.txt""", listing)
        Assert.Contains("""two.txt""", listing)

        Dim stored As Integer = StoredFiles()
        Run("open bob@example.org | Gallery cancelled | Hello | html |")
        click = Host.Post("click BtnCreateGalleryClick")
        WaitWindow("Choose the files to share")
        Run("press Cancel")
        click.Wait()
        ' The pause gives time for a send that must not happen before the checks run.
        Threading.Thread.Sleep(500)
        Assert.False(IsSent("Gallery cancelled"))
        ' An unchanged count shows that cancelling uploaded nothing.
        Assert.Equal(stored, StoredFiles())
    End Sub

    <Fact>
    Public Sub ASecuredGalleryOpensForItsRecipientsOnly()
        SignIn()
        Dim a As String = NewFile("secret.txt", 30)
        Run("open Bob@Example.org;carol@example.org | Secured | Hello | text |")
        Dim click As Task(Of String) = Host.Post("click BtnCreateSecuredGalleryClick")
        Assert.Contains("The secured link will open for these addresses only:" & vbCrLf & "bob@example.org" & vbCrLf & "carol@example.org", WaitWindow("Secured gallery"))
        Run("press Yes")
        ChooseFiles(a)
        click.Wait()
        Dim mail = WaitSent("Secured")
        Dim link As String = New IxratroMailHeaderInterface(mail).getBuckets().Single()
        ' In a plain-text mail the link is the last line of the body.
        Assert.EndsWith(vbLf & link, mail.Body)
        ' The named property stores the link followed by True, which marks it as secured.
        Assert.Contains(link & " True", mail.PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/IxratroBuckets"))
        Assert.Contains("""secret.txt""", Text.Encoding.UTF8.GetString(Fetch(link, "carol@example.org")))
        ' A fetch for an address outside the recipients fails with a WebException whose response
        ' carries Forbidden.
        Dim refused = Assert.Throws(Of WebException)(Function() Fetch(link, "me@example.org"))
        Assert.Equal(HttpStatusCode.Forbidden, CType(refused.Response, HttpWebResponse).StatusCode)

        ' Getting the files back as the current user, who is not among them, is refused too.
        Run("read " & Host.Application.SentItems.IndexOf(mail) + 1)
        Run("click BtnGetMsgBack")
        WaitWindow("The file-sharing service refused the request.")
        Run("press OK")
        ' Nothing is brought back, so only the icon remains attached.
        Assert.Equal({"IxratroIcon.png"}, AttachmentNames(mail))
    End Sub

    <Fact>
    Public Sub ASecuredGalleryNeedsResolvedRecipientsAndAYes()
        SignIn()
        Dim stored As Integer = StoredFiles()
        ' Each pair holds the recipient line and the window text expected: an unresolvable name,
        ' no recipient, and a valid recipient shown for confirmation.
        For Each answer In {({"nobody;bob@example.org", "nobody:this recipient can't be resolved."}),
                            ({"", "Add at least one recipient before creating a secured gallery."}),
                            ({"bob@example.org", "bob@example.org"})}
            Run("open " & answer(0) & " | Refused | Hello | html |")
            Dim click As Task(Of String) = Host.Post("click BtnCreateSecuredGalleryClick")
            WaitWindow(answer(1))
            ' Only the confirmation offers No; the two error windows close with OK.
            Run(If(answer(0) = "bob@example.org", "press No", "press OK"))
            click.Wait()
            ' Every case must leave no window open before the next one starts.
            Assert.Equal("no window is open", Run("window"))
        Next
        Threading.Thread.Sleep(500)
        Assert.False(IsSent("Refused"))
        ' None of the three cases sends a mail or uploads a file.
        Assert.Equal(stored, StoredFiles())
    End Sub

    <Fact>
    Public Sub AttachFilesSendsALinkForEachFileThatCanBeRead()
        SignIn()
        Dim a As String = NewFile("kept.txt", 50), locked As String = NewFile("locked.txt", 60)
        Run("open bob@example.org | Attach | Hello | html |")
        ' FileShare.None stops the add-in from reading locked.txt while the click runs.
        Using lockStream As New FileStream(locked, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Dim click As Task(Of String) = Host.Post("click BtnAttachFiles")
            ChooseFiles(a, locked)
            ' The unreadable file brings up a message, and the readable one is still linked.
            WaitWindow("Cannot display the document: /locked.txt. You may not have permission to read the file")
            Run("press OK")
            click.Wait()
        End Using
        Dim mail = WaitSent("Attach")
        ' The link text gives the size as 50 B.
        Assert.Matches("<a href=\S+>kept.txt \[50 B\] </a>", mail.HTMLBody)
        Assert.DoesNotContain("locked.txt", mail.HTMLBody)
        Dim link As String = Text.RegularExpressions.Regex.Match(mail.HTMLBody, "<a href=(\S+)>kept.txt").Groups(1).Value
        Assert.Equal(File.ReadAllBytes(a), Fetch(link))
    End Sub
End Class
