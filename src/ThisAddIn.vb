Imports Outlook = Microsoft.Office.Interop.Outlook
Imports Office = Microsoft.Office.Core

''' <summary>
''' Reads the settings at its start, keeps the upload queue, the shared collection and the two
''' progress bars, wraps each mail window, and holds the send of a mail whose attachments become
''' links.
''' </summary>
Partial Public Class ThisAddIn
    Friend defautValidity As UInt32
    Friend AutoConvert As Boolean
    Friend autoReplace As Integer
    Friend authenticated As Boolean
    Friend uploader As UploadQueue
    Friend MyCollection As IxratroDocCollection
    Friend progressBar As RibbonProgressBar
    Friend progressBar2 As RibbonProgressBar
    Friend appRibbonUI As Office.IRibbonUI

    Private m_Wrappers As New Dictionary(Of Outlook.Inspector, MailItemWrapper)
    Private m_current_mailItem As Outlook.MailItem
    ' Mails that the add-in sends itself once their links are written.
    Private m_pendingMails As New List(Of Outlook.MailItem)

    Private Sub ThisAddIn_Startup(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Startup
        readSettings()
        uploader = New UploadQueue
        MyCollection = New IxratroDocCollection
        progressBar = New RibbonProgressBar("BtnConvert")
        progressBar2 = New RibbonProgressBar("BtnGetMsgBack")
        AddHandler Application.Inspectors.NewInspector, AddressOf Inspectors_NewInspector
        AddHandler Application.ItemSend, AddressOf Application_ItemSend
    End Sub

    ''' <summary>
    ''' Run at the start and when the Options form saves. Mail windows already open keep their copy.
    ''' </summary>
    Friend Sub readSettings()
        defautValidity = My.Settings.defaultValidity
        autoReplace = My.Settings.autoReplace
        AutoConvert = CBool(My.Settings.AutoConvert) Or autoReplace = 1
    End Sub

    Protected Overrides Function CreateRibbonExtensibilityObject() As Office.IRibbonExtensibility
        Return New MyRibbon
    End Function

    Private Sub Inspectors_NewInspector(ByVal Inspector As Outlook.Inspector)
        If TypeOf Inspector.CurrentItem Is Outlook.MailItem Then m_Wrappers.Add(Inspector, New MailItemWrapper(Inspector))
    End Sub

    Friend Sub removeWrapper(ByVal Inspector As Outlook.Inspector)
        m_Wrappers.Remove(Inspector)
    End Sub

    Friend Function getWrapperFromInspector(ByVal Inspector As Outlook.Inspector) As MailItemWrapper
        Return m_Wrappers(Inspector)
    End Function

    Private Function getWrapperFromMailItem(ByVal mItem As Outlook.MailItem) As MailItemWrapper
        Return m_Wrappers.Values.FirstOrDefault(Function(wrapper) wrapper.Item Is mItem)
    End Function

    Friend Sub set_current_mailItem(ByVal mItem As Outlook.MailItem)
        m_current_mailItem = mItem
    End Sub

    Friend Sub SelectionSwitch(ByVal mItem As Outlook.MailItem)
        getWrapperFromMailItem(mItem).toggleAutoConvert()
    End Sub

    Friend Sub InsertCollectionGalleryLink(ByVal mItem As Outlook.MailItem)
        getWrapperFromMailItem(mItem).createGallery()
    End Sub

    Friend Sub sendPendingMail(ByVal mItem As Outlook.MailItem)
        SyncLock m_pendingMails
            m_pendingMails.Add(mItem)
        End SyncLock
        mItem.Send()
    End Sub

    ''' <summary>
    ''' The add-in's own send goes through. A mail whose uploads still run is held, and one whose
    ''' window converts on send is held while its large attachments become links; in both cases
    ''' the add-in sends it once the links are written.
    ''' </summary>
    Private Sub Application_ItemSend(ByVal Item As Object, ByRef Cancel As Boolean)
        SyncLock m_pendingMails
            If m_pendingMails.Remove(Item) Then Exit Sub
        End SyncLock
        Dim mailItemW As MailItemWrapper = getWrapperFromMailItem(Item)
        If MyCollection.hasOngoingUpload(Item) Then
            Cancel = True
        ElseIf Not mailItemW Is Nothing AndAlso mailItemW.AutoConvert Then
            mailItemW.HandleAttchmentsNow(Nothing, Cancel)
            Cancel = mailItemW.Collection.Collection.Count > 0
        End If
    End Sub
End Class
