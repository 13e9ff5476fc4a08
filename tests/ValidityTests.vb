Imports System.Net

Public Class ValidityTests
    <Fact>
    Public Sub ValidityTakesDaysForTheNextLinksAndRefusesText()
        SignIn()
        Run("open bob@example.org | Validity | Hello | html | " & NewFile("short.txt", 10))
        Dim ribbon As MyRibbon = Host.Ribbon
        ' The control carries the editValidity id and the compose window as its context, as a
        ' ribbon callback receives them.
        Dim control As New RibbonControl("editValidity", Host.Window)
        ' Three days is stored in seconds: 3 × 86400 = 259200.
        OnUi(Sub() ribbon.OnValidityChange(control, "3")).Wait()
        Assert.Equal(259200UI, Globals.ThisAddIn.getWrapperFromInspector(Host.Window).validity)
        Assert.Equal("3", ribbon.GetTextValidity(control))

        ' Non-numeric text makes the handler show a message box that blocks the UI thread. The
        ' task is therefore awaited only after OK is pressed, and the value stays 3.
        Dim change As Task(Of String) = OnUi(Sub() ribbon.OnValidityChange(control, "soon"))
        WaitWindow("Please enter a number.")
        Run("press OK")
        change.Wait()
        Assert.Equal("3", ribbon.GetTextValidity(control))

        ' No day at all: the links are already expired at the service.
        OnUi(Sub() ribbon.OnValidityChange(control, "0")).Wait()
        Run("click BtnConvert")
        Dim mail = WaitSent("Validity")
        ' With 0 days, the expiry date written into the body is today.
        Assert.Contains("available until " & Now.ToShortDateString(), mail.HTMLBody)
        ' Takes the href, up to the first space, of the link whose text begins with "short.txt [".
        Dim link As String = Text.RegularExpressions.Regex.Match(mail.HTMLBody, "<a href=(\S+)>short.txt \[").Groups(1).Value
        Dim refused = Assert.Throws(Of WebException)(Function() Fetch(link))
        ' The service answers an expired link with 410 Gone.
        Assert.Equal(HttpStatusCode.Gone, CType(refused.Response, HttpWebResponse).StatusCode)
    End Sub

    <Fact>
    Public Sub ConvertAttachmentsSendsTheMailWithLinksOfItsValidityForTheFilesThatUploaded()
        SignIn()
        Dim lost As String = NewFile("lost.txt", 50), a As String = NewFile("today.txt", 70)
        Run("open bob@example.org | Today | Hello | html | " & lost & ";" & a)
        Dim ribbon As MyRibbon = Host.Ribbon
        ' Zero days makes the today.txt link expire immediately, which the 410 check below relies
        ' on.
        OnUi(Sub() ribbon.OnValidityChange(New RibbonControl("editValidity", Host.Window), "0")).Wait()
        ' The first upload reaches a listener that drops it; the second reaches the service.
        Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim address As String = MySettings.Default.host
        MySettings.Default.host = "127.0.0.1:" & CType(listener.LocalEndpoint, IPEndPoint).Port
        OnUi(Sub() Globals.ThisAddIn.getWrapperFromInspector(Host.Window).convertAttachments()).Wait()
        ' This blocks until the add-in connects for its first upload. The host is restored only
        ' afterwards, so the next upload reaches the real service.
        Dim dropped As Sockets.TcpClient = listener.AcceptTcpClient()
        MySettings.Default.host = address
        dropped.Close()
        listener.Stop()
        Dim mail = WaitSent("Today")
        Dim link As String = Text.RegularExpressions.Regex.Match(mail.HTMLBody, "<a href=(\S+)>today.txt \[").Groups(1).Value
        Dim refused = Assert.Throws(Of WebException)(Function() Fetch(link))
        Assert.Equal(HttpStatusCode.Gone, CType(refused.Response, HttpWebResponse).StatusCode)
        ' The uploaded file is replaced by a link, while the file whose upload was dropped stays
        ' attached.
        Assert.DoesNotContain("today.txt", AttachmentNames(mail))
        Assert.Contains("lost.txt", AttachmentNames(mail))
    End Sub

    <Fact>
    Public Sub TheTestButtonShowsTheCurrentUsersAddress()
        Run("open")
        Dim ribbon As MyRibbon = Host.Ribbon
        ' The test button shows a message box with the signed-in address, so the click is posted
        ' and answered before waiting.
        Dim click As Task(Of String) = OnUi(Sub() ribbon.OnBtnTestClick(New RibbonControl("BtnTest", Host.Window)))
        WaitWindow("me@example.org")
        Run("press OK")
        click.Wait()
    End Sub
End Class
