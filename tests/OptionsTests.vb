''' <summary>
''' Checks the options window. OK stores a new default validity in MySettings, and the next compose
''' window's wrapper picks it up as 7200. A non-numeric timeout makes OK show a number prompt and
''' leaves the window open, so Cancel then closes it with host and stdTimeout unchanged. The Finally
''' block restores the 86400 validity and rereads the settings, so later tests see the values Stand
''' wrote.
''' </summary>
Public Class OptionsTests
    <Fact>
    Public Sub OkSavesTheSettingsForTheNextWindowAndCancelDropsThem()
        Run("open")
        Run("click BtnAccessOptions")
        Assert.Contains("TextBox host '" & MySettings.Default.host & "'", WaitWindow("Server address"))
        Run("fill defaultValidity 7200")
        Run("press BtnOk")
        Try
            Assert.Equal("7200", MySettings.Default.defaultValidity)
            Run("open")
            Assert.Equal(7200UI, Globals.ThisAddIn.getWrapperFromInspector(Host.Window).validity)

            Dim timeout As String = MySettings.Default.stdTimeout
            Run("click BtnAccessOptions")
            Run("fill host elsewhere.example")
            Run("fill stdTimeout soon")
            Dim ok As Task(Of String) = Host.Post("press BtnOk")
            WaitWindow("Please enter a number.")
            Run("press OK")
            ok.Wait()
            Run("press BtnCancel")
            Assert.Equal("no window is open", Run("window"))
            Assert.StartsWith("127.0.0.1:", MySettings.Default.host)
            Assert.Equal(timeout, MySettings.Default.stdTimeout)
        Finally
            MySettings.Default.defaultValidity = "86400"
            Globals.ThisAddIn.readSettings()
        End Try
    End Sub
End Class
