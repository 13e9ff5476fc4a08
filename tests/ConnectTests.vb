''' <summary>
''' Checks that Connect signs in only with the address and password held in the settings. A wrong
''' password brings up the refusal message, and an unreachable host brings up the can't-be-reached
''' message. Neither case signs in. Once both are right again, the click signs in and the ribbon
''' shows Convert in place of Connect.
''' </summary>
Public Class ConnectTests
    <Fact>
    Public Sub ConnectSignsInWithTheAccountOfTheSettingsOnly()
        Run("open")
        ' Clearing the flag first makes each click try a new sign-in rather than rely on an
        ' earlier one.
        Globals.ThisAddIn.authenticated = False
        Dim password As String = MySettings.Default.pwd
        Try
            MySettings.Default.pwd = "wrong"
            ' The click waits on a message window, so it is posted, the window is answered, and
            ' only then is its task awaited.
            Dim click As Task(Of String) = Host.Post("click BtnConnect")
            WaitWindow("The file-sharing service refused the request.")
            Run("press OK")
            click.Wait()
            Assert.False(Globals.ThisAddIn.authenticated)

            Dim address As String = MySettings.Default.host
            ' The password is right again here, so only the connection can fail.
            MySettings.Default.host = "127.0.0.1:" & FreePort()
            MySettings.Default.pwd = password
            click = Host.Post("click BtnConnect")
            WaitWindow("The file-sharing service can't be reached.")
            Run("press OK")
            click.Wait()
            MySettings.Default.host = address
            Assert.False(Globals.ThisAddIn.authenticated)
            Assert.Contains("BtnConvert: label=Convert attachments visible=False", Run("ribbon"))
        Finally
            MySettings.Default.pwd = password
        End Try

        Run("click BtnConnect")
        Assert.True(Globals.ThisAddIn.authenticated)
        Dim ribbon As String = Run("ribbon")
        Assert.Contains("BtnConnect: label=Connect visible=False", ribbon)
        Assert.Contains("BtnConvert: label=Convert attachments visible=True", ribbon)
    End Sub
End Class
