''' <summary>
''' Checks that opening a compose window loads the add-in, that the host acts as its ribbon UI, and
''' that the compose ribbon offers Connect and Options.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub TheAddInStartsAndItsRibbonLoadsForAComposeWindow()
        Run("open bob@example.org | Start | Hello | html |")
        Assert.Same(Host.AddIn, Globals.ThisAddIn)
        Assert.Same(Host, Globals.ThisAddIn.appRibbonUI)
        Assert.Contains("<button id=""BtnConnect""", Host.Ribbon.GetCustomUI("Microsoft.Outlook.Mail.Compose"))
        Assert.Contains("BtnAccessOptions: label=Options visible=True image=32x32", Run("ribbon"))
    End Sub
End Class
