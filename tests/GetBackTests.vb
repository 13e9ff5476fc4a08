Imports System.IO

Public Class GetBackTests
    <Fact>
    Public Sub GetBackAttachesTheFilesOfASentMailAgain()
        SignIn()
        ' Two files of random bytes, a small text file and a 90000-byte binary, each written to
        ' its own directory by NewFile.
        Dim a As String = NewFile("back.txt", 80), b As String = NewFile("back.bin", 90000)
        Run("open bob@example.org | Back | Hello | html | " & a & ";" & b)
        ' Before the mail is sent, the get-back button exists on the compose ribbon but is hidden.
        Assert.Contains("BtnGetMsgBack: label=Get the files back visible=False", Run("ribbon"))
        Run("click BtnConvert")
        Dim mail = WaitSent("Back")
        ' The read command is given the mail's position in SentItems plus one.
        Run("read " & Host.Application.SentItems.IndexOf(mail) + 1)
        Assert.Contains("BtnGetMsgBack: label=Get the files back visible=True", Run("ribbon"))
        Run("click BtnGetMsgBack")
        ' Three names means the two restored files sit beside the one attachment the sent mail
        ' already carried.
        Until(Function() AttachmentNames(mail), Function(names) names.Length = 3)
        For Each file As String In {a, b}
            Dim copy As String = Path.GetTempFileName()
            mail.Attachments.First(Function(att) att.FileName = Path.GetFileName(file)).SaveAsFile(copy)
            ' Each restored attachment must match its source file byte for byte.
            Assert.Equal(IO.File.ReadAllBytes(file), IO.File.ReadAllBytes(copy))
        Next
        ' The test ends only once progressBar2 is no longer started, or fails when Until times
        ' out.
        Until(Function() Globals.ThisAddIn.progressBar2.isStarted, Function(started) Not started)
    End Sub
End Class
