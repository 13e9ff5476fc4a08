' Supplies the ribbon callbacks for Outlook mail compose and read inspectors. The custom UI XML is
' loaded from an embedded resource, and Office invokes the public methods below for images,
' labels, visibility, pressed state and clicks. Most callbacks cast the control's Context to the
' inspector and look up its MailItemWrapper through the add-in. Per-message state such as bytes
' left to upload, auto-convert and validity therefore lives in the wrapper, and the ribbon only
' reads it or forwards actions to it. Ribbon_Load has to run before any invalidation, because it
' stores the IRibbonUI that SetAutoStatus and the add-in's progress bars use to make Office
' re-query the getters.
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.Threading
Imports System.Runtime.CompilerServices

<System.Runtime.InteropServices.ComVisible(True)> _
Public Class MyRibbon
    Implements Microsoft.Office.Core.IRibbonExtensibility

    Private ribbon As Microsoft.Office.Core.IRibbonUI

    Public Function GetCustomUI(ByVal ribbonID As String) As String Implements Microsoft.Office.Core.IRibbonExtensibility.GetCustomUI
        ' Both inspector ribbon ids get the same XML, so compose and read windows share one set of
        ' controls and callbacks.
        Select Case ribbonID
            Case "Microsoft.Outlook.Mail.Compose"
                Return GetResourceText("OutlookAddIn2.MyRibbon.xml")
            Case "Microsoft.Outlook.Mail.Read"
                Return GetResourceText("OutlookAddIn2.MyRibbon.xml")
        End Select
        ' An empty string tells Office to add no custom UI for any other ribbon id.
        Return String.Empty

    End Function


    Public Sub Ribbon_Load(ByVal ribbonUI As Microsoft.Office.Core.IRibbonUI)
        Me.ribbon = ribbonUI
        ' Storing the ribbon on the add-in as well lets RibbonProgressBar invalidate it from its
        ' worker thread without a reference to this class.
        Globals.ThisAddIn.appRibbonUI = ribbonUI 'The Add-In got his Ribbon
    End Sub


    Public Sub OnMyAttSwitchClick(ByVal control As Microsoft.Office.Core.IRibbonControl, ByVal isPressed As Boolean)

    End Sub

    Public Sub OnMailSwitchClick(ByVal control As Microsoft.Office.Core.IRibbonControl)
        ' In an inspector ribbon, Context is the Inspector hosting the control, and its
        ' CurrentItem is the message being composed or read.
        Dim insp As Outlook.Inspector = control.Context
        Dim mailItem As Outlook.MailItem = insp.CurrentItem
        Globals.ThisAddIn.SelectionSwitch(mailItem)
    End Sub

    Public Sub OnMailGalleryClick(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim insp As Outlook.Inspector = control.Context
        Dim mailItem As Outlook.MailItem = insp.CurrentItem
        Globals.ThisAddIn.InsertCollectionGalleryLink(mailItem)
    End Sub





    '################################################################################################################################
    '################################################## GETTER SUB ########################################################
    ' Return the Bitmap that will be used by the Ribbon Controls to show the picture.
    Public Function GetImage(ByVal control As Microsoft.Office.Core.IRibbonControl) As Object
        ' Two buttons share the same email image, and any id not listed here falls back to the
        ' generic icon.
        Select Case control.Id
            Case "BtnCreateGalleryClick"
                Return My.Resources.IxratroRessources.doc_email

            Case "BtnAttachFiles"
                Return My.Resources.IxratroRessources.doc_email

            Case "BtnCreateSecuredGalleryClick"
                Return My.Resources.IxratroRessources.IxratroPadlock

            Case "BtnAccessOptions"
                Return My.Resources.IxratroRessources.stack_small

            Case "BtnConnect"
                Return My.Resources.IxratroRessources.upload_icon

            Case "BtnGetMsgBack"
                Return My.Resources.IxratroRessources.black_gears_smaller

            Case Else
                Return My.Resources.IxratroRessources.IxratroIcon
        End Select
    End Function

    'THE CONVERT BUTTON IMAGE AND THE CONVERTBUTTON LABEL
    Public Function GetLabel(ByVal control As Microsoft.Office.Core.IRibbonControl) As String
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' The label is the formatted count of bytes the message still has to upload, taken from
        ' the message's own wrapper.
        Return IxratroHelper.FormatStorageValue(mailItemW.TotalBytesLeftToUpload)
    End Function

    'THE AUTOCONVERT ASPECTS
    Public Sub GetAutoStatus(ByVal control As Microsoft.Office.Core.IRibbonControl, ByRef returnedVal As Boolean)
        ' The toggle reads as pressed only when the add-in's autoReplace flag is exactly 1; any
        ' other value reports it released.
        If Globals.ThisAddIn.autoReplace = 1 Then
            returnedVal = True
        Else
            returnedVal = False
        End If
    End Sub

    Public Sub SetAutoStatus(ByVal control As Microsoft.Office.Core.IRibbonControl, _
                        ByVal pressed As Boolean)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' The pressed argument is ignored and the wrapper's flag is flipped instead, so the state
        ' stays correct only while every click reaches this callback.
        mailItemW.toggleAutoConvert()
        ' Invalidating the whole ribbon makes Office call GetPressed again, so the button redraws
        ' from the wrapper's new AutoConvert value.
        ribbon.Invalidate()
    End Sub

    Public Function GetPressed(ByVal control As Microsoft.Office.Core.IRibbonControl) As Boolean
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' Pressed state is kept per message, so two open inspectors can show different
        ' auto-convert states.
        Return mailItemW.AutoConvert
    End Function

    Public Sub OnToggleButton1(ByVal control As Microsoft.Office.Core.IRibbonControl, ByVal isPressed As Boolean)
        If isPressed Then
            MsgBox("Pressed")
        Else
            MsgBox("Released")
        End If
    End Sub


    'THE CONVERT BUTTON PROGRESSBAR IMAGE
    Public Function GetProgressBar(ByVal control As Microsoft.Office.Core.IRibbonControl) As Object
        Return Globals.ThisAddIn.progressBar.currentPic
    End Function

    Public Sub OnConvertClick(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' The click only forwards to the wrapper; the wrapper's method does the attachment
        ' conversion.
        mailItemW.convertAttachmentsBis()
    End Sub
    'Callback of the create a gallery button
    Public Sub OnCreateGalleryClick(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        mailItemW.createGallery()
    End Sub
    'Callback of the create a secured gallery button
    Public Sub OnCreateSecuredGalleryClick(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        mailItemW.createSecuredGallery()
    End Sub
    Public Function GetLabelCollection(ByVal control As Microsoft.Office.Core.IRibbonControl) As String
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' The result has two lines, for example "40%" and then the formatted bytes remaining.
        Return mailItemW.Collection.PercentageUploaded.ToString & "%" & vbCrLf & IxratroHelper.FormatStorageValue(mailItemW.TotalBytesLeftToUpload)
    End Function

    Public Sub AttachFiles(ByVal control As Microsoft.Office.Core.IRibbonControl)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        mailItemW.insertFiles()
    End Sub

    Public Function GetBtnConvertImage(ByVal control As Microsoft.Office.Core.IRibbonControl) As Object
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' The progress bar is shared by the whole add-in, so the animation only appears on
        ' inspectors whose own message still has bytes left; others keep the static gears.
        If Globals.ThisAddIn.progressBar.isStarted And mailItemW.TotalBytesLeftToUpload > 0 Then
            Return Globals.ThisAddIn.progressBar.currentPic
        Else
            Return My.Resources.IxratroRessources.black_gears_smaller
        End If
    End Function

    Public Function GetBtnConvertLabel(ByVal control As Microsoft.Office.Core.IRibbonControl) As String
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        If Globals.ThisAddIn.progressBar.isStarted And mailItemW.TotalBytesLeftToUpload > 0 Then
            ' While uploading, the label shows the percentage and the remaining size on two lines;
            ' otherwise it shows the plain convert text from resources.
            Return mailItemW.PercentageUploaded.ToString() & "%" & vbCrLf & IxratroHelper.FormatStorageValue(mailItemW.TotalBytesLeftToUpload)
        Else
            Return My.Resources.IxratroRessources.labelConvert
        End If
    End Function
    'Change the validity of a doc
    Public Sub OnValidityChange(ByVal control As Microsoft.Office.Core.IRibbonControl, ByVal text As String)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        Dim res As UInteger
        ' The box holds days, and the wrapper stores seconds: entering 3 stores 3 × 86400 =
        ' 259200. Negative or non-numeric text fails the unsigned parse and shows the alert
        ' instead.
        If UInteger.TryParse(text, res) Then
            mailItemW.validity = res * 86400
        Else
            MsgBox(My.Resources.IxratroRessources.alertNumber)
        End If
    End Sub

    Public Function GetTextValidity(ByVal control As Microsoft.Office.Core.IRibbonControl) As String
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim mailItemW As MailItemWrapper = Globals.ThisAddIn.getWrapperFromInspector(insp)
        ' Converts the stored seconds back to days for display; the result is implicitly turned
        ' into a string, so 259200 shows as "3" and 129600 as "1.5".
        Return mailItemW.validity / 86400
    End Function

    Public Sub OnAccessOptions(ByVal control As IRibbonControl)
        ' Each click opens a new, non-modal settings window.
        Dim setting As Settings = New Settings()
        setting.Show()
    End Sub

    Public Function GetVisible(ByVal control As IRibbonControl) As Object
        ' When signed in, every control shows except the validity box, the auto-convert toggle,
        ' the test button and the connect button. When signed out, only the options and connect
        ' buttons show, so the user can still connect or change settings.
        If Globals.ThisAddIn.authenticated = True Then
            Select Case control.Id
                Case "editValidity"
                    Return False
                Case "BtnAutoConvert"
                    Return False
                Case "BtnTest"
                    Return False
                Case "BtnConnect"
                    Return False
                Case Else
                    Return True
            End Select
        Else
            Select Case control.Id
                Case "BtnAccessOptions"
                    Return True
                Case "BtnConnect"
                    Return True
                Case Else
                    Return False
            End Select
        End If
    End Function
    ''' <summary>
    ''' Any id without a label resource gets the literal text "Null" as its label.
    ''' </summary>
    Public Function GetLabels(ByVal control As IRibbonControl) As String
        Select Case control.Id
            Case "BtnConnect"
                Return My.Resources.IxratroRessources.BtnConnectLabel
            Case "BtnAccessOptions"
                Return My.Resources.IxratroRessources.BtnOptionsLabel
            Case "BtnCreateSecuredGalleryClick"
                Return My.Resources.IxratroRessources.BtnCreateSecuredGalleryLabel
            Case "BtnCreateGalleryClick"
                Return My.Resources.IxratroRessources.BtnCreateGalleryLabel
            Case "BtnAutoConvert"
                Return My.Resources.IxratroRessources.BtnAutoConvertLabel
            Case "BtnAttachFiles"
                Return My.Resources.IxratroRessources.BtnAttachFilesLabel
            Case "BtnGetMsgBack"
                Return My.Resources.IxratroRessources.labelAttachmentsBack
            Case Else
                Return "Null"
        End Select
    End Function

    Public Sub OnBtnTestClick(ByVal control As IRibbonControl)
        Dim messageMailSender As String = Globals.ThisAddIn.Application.Session.CurrentUser.Address
        MsgBox(messageMailSender)
    End Sub
    Public Sub OnBtnConnectClick(ByVal control As IRibbonControl)
        IxratroHelper.accessService()
    End Sub
    Public Sub getMsgBack(ByVal control As IRibbonControl)
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim oMail As Outlook.MailItem = DirectCast(insp.CurrentItem, Outlook.MailItem)
        ' The recovery runs on a thread-pool thread with the mail item as its state, so the ribbon
        ' click returns at once.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf IxratroHelper.ixratroRecoverDocs, oMail)
    End Sub
    Public Function GetBtnBackVisible(ByVal control As Microsoft.Office.Core.IRibbonControl) As Object
        Dim insp As Outlook.Inspector = DirectCast(control.Context, Outlook.Inspector)
        Dim oMail As Outlook.MailItem = DirectCast(insp.CurrentItem, Outlook.MailItem)
        ' The button shows only when the message's header reports at least one bucket.
        Dim mailHeader As IxratroMailHeaderInterface = New IxratroMailHeaderInterface(oMail)
        If mailHeader.getBucketsNumber > 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    Public Function GetBtnGetMsgBack(ByVal control As Microsoft.Office.Core.IRibbonControl) As Object
        ' Recovery uses the add-in's second progress bar, so its animation runs independently of
        ' the upload animation.
        If Globals.ThisAddIn.progressBar2.isStarted Then
            Return Globals.ThisAddIn.progressBar2.currentPic
        Else
            Return My.Resources.IxratroRessources.black_gears_smaller
        End If

    End Function

#Region "Helpers"

    Private Shared Function GetResourceText(ByVal resourceName As String) As String
        Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
        Dim resourceNames() As String = asm.GetManifestResourceNames()
        Dim i As Integer
        ' The name match ignores case, and the first matching manifest resource is read whole as
        ' text.
        For i = 0 To resourceNames.Length - 1
            If String.Compare(resourceName, resourceNames(i), StringComparison.OrdinalIgnoreCase) = 0 Then
                Using resourceReader As IO.StreamReader = New IO.StreamReader(asm.GetManifestResourceStream(resourceNames(i)))
                    If Not resourceReader Is Nothing Then
                        Return resourceReader.ReadToEnd()
                    End If
                End Using
            End If
        Next
        ' Nothing is returned when no embedded resource has the requested name.
        Return Nothing
    End Function

#End Region
End Class
