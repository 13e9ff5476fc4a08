Imports System.IO

Public Class AutoConvertTests
    <Fact>
    Public Sub SendingReplacesTheLargerAttachmentsOnlyWhileAutoConvertIsOn()
        SignIn()
        Dim small As String = NewFile("small.bin", 5000), large As String = NewFile("large.bin", 50000)
        ' With auto-replace on and a 10000-byte threshold, re-read through readSettings, the
        ' 5000-byte file should stay attached and only the 50000-byte one should become a link
        ' when the mail is sent.
        MySettings.Default.autoReplace = "1"
        MySettings.Default.replaceMinSize = "10000"
        Globals.ThisAddIn.readSettings()
        Try
            Run("open bob@example.org | Auto on | Hello | html | " & small & ";" & large)
            Assert.Contains("BtnAutoConvert: label=Convert on send visible=False pressed=True", Run("ribbon"))
            ' The send does not go out at once: the add-in holds the mail, and WaitSent then picks
            ' it up from the sent items once it has gone.
            Assert.Equal("the add-in holds the mail", Run("send"))
            Dim mail = WaitSent("Auto on")
            Assert.Equal({"small.bin", "IxratroIcon.png"}, AttachmentNames(mail))
            Dim link As String = Text.RegularExpressions.Regex.Match(mail.HTMLBody, "<a href=(\S+)>large.bin \[").Groups(1).Value
            Assert.Equal(File.ReadAllBytes(large), Fetch(link))
            Assert.Single(Host.Application.SentItems.Where(Function(m) m Is mail))

            Run("open bob@example.org | Auto off | Hello | html | " & small & ";" & large)
            Dim ribbon As MyRibbon = Host.Ribbon
            ' The button is turned off on the UI thread and only for this mail, so the second send
            ' keeps both attachments and leaves the body as written.
            OnUi(Sub() ribbon.SetAutoStatus(New RibbonControl("BtnAutoConvert", Host.Window), False)).Wait()
            Assert.Contains("pressed=False", Run("ribbon"))
            Assert.Equal("sent", Run("send"))
            mail = WaitSent("Auto off")
            Assert.Equal({"small.bin", "large.bin"}, AttachmentNames(mail))
            Assert.Equal("Hello", mail.HTMLBody)
        Finally
            MySettings.Default.autoReplace = "0"
            MySettings.Default.replaceMinSize = "0"
            Globals.ThisAddIn.readSettings()
        End Try
    End Sub
End Class
