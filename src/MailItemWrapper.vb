' Wraps an Outlook mail item open in an inspector window and turns files or attachments into
' batches of upload objects whose links are then displayed. Each conversion method replaces
' Collection with a fresh IxratroDocCollection built from the current validity and fills it with
' IxratroAsyncUploadObject instances. Most of them then hand it to Globals.ThisAddIn.MyCollection
' for display, while convertAttachments asks the batch to display its own links. The
' upload-progress properties keep no state here and query the add-in's shared collection keyed by
' Item. AutoConvert and validity start from the add-in's defaults and can then change per window.
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.Windows.Forms
Imports System.Drawing
Imports System.IO

Partial Class MailItemWrapper
    Inherits InspectorWrapper

    ''' <summary>
    ''' Captured once from the inspector at construction; the progress properties pass it as the key
    ''' into the add-in's shared collection.
    ''' </summary>
    Private m_Item As Outlook.MailItem
    ''' <summary>
    ''' Replaced wholesale by every conversion method, so it only ever holds the most recent batch.
    ''' </summary>
    Private m_Collection As IxratroDocCollection
    Private m_AutoConvert As Boolean
    ''' <summary>
    ''' Passed into each new IxratroDocCollection, so changing it affects only batches created
    ''' afterwards.
    ''' </summary>
    Private m_validity As UInt32
    ''' <summary>
    ''' Starts as Nothing in the constructor; within this file it is only read or written through
    ''' its property.
    ''' </summary>
    Private m_IxratroIcoCid As String

    Public Property Item() As Outlook.MailItem
        Get
            Return m_Item
        End Get
        Private Set(ByVal value As Outlook.MailItem)
            m_Item = value
        End Set
    End Property
    Public Property Collection As IxratroDocCollection
        Get
            Return m_Collection
        End Get
        Private Set(ByVal value As IxratroDocCollection)
            m_Collection = value
        End Set
    End Property
    Public Property AutoConvert As Boolean 'determine if attachments should be replaced by links in sent emails
        Get
            Return m_AutoConvert
        End Get
        Private Set(ByVal value As Boolean)
            m_AutoConvert = value
        End Set
    End Property
    Public Property validity As UInt32
        Get
            Return m_validity
        End Get
        Set(ByVal value As UInt32)
            m_validity = value
        End Set
    End Property
    ''' <summary>
    ''' The four progress properties compute nothing locally; they report what the add-in-wide
    ''' collection has registered for Item, not the contents of the local Collection.
    ''' </summary>
    Public ReadOnly Property TotalBytesLeftToUpload As UInt32
        Get
            Return Globals.ThisAddIn.MyCollection.getMailItemTotalBytesLeftToUpload(Item)
        End Get
    End Property
    Public ReadOnly Property TotalBytesUploaded As UInt32
        Get
            Return Globals.ThisAddIn.MyCollection.getMailItemTotalBytesUploaded(Item)
        End Get
    End Property
    Public ReadOnly Property TotalBytesToUpload As UInt32
        Get
            Return Globals.ThisAddIn.MyCollection.getMailItemTotalBytesToUpload(Item)
        End Get
    End Property
    Public ReadOnly Property PercentageUploaded As UInt32
        Get
            Return Globals.ThisAddIn.MyCollection.getMailItemPercentageUploaded(Item)
        End Get
    End Property
    Public Property IxratroIcoCid As String
        Get
            Return m_IxratroIcoCid
        End Get
        Set(ByVal value As String)
            m_IxratroIcoCid = value
        End Set
    End Property


    Public Sub New(ByVal inspector As Outlook.Inspector)

        MyBase.New(inspector)

        ' CurrentItem is assigned to a MailItem-typed property, so the inspector is expected to be
        ' showing a mail item.
        Item = inspector.CurrentItem

        ' Parameterless placeholder; the first conversion replaces it with a collection built from
        ' validity.
        m_Collection = New IxratroDocCollection

        AutoConvert = Globals.ThisAddIn.AutoConvert

        ' Copied at construction, so a later change to the add-in default does not reach windows
        ' that are already open.
        validity = Globals.ThisAddIn.defautValidity

        m_IxratroIcoCid = Nothing

    End Sub

    Private Sub Item_Open(ByRef Cancel As Boolean)

    End Sub

    Private Sub Item_Write(ByRef Cancel As Boolean)

    End Sub

    Protected Overrides Sub Activate()

        ' Registering before MyBase.Activate means the add-in already treats this item as current
        ' while the base activation runs.
        Globals.ThisAddIn.set_current_mailItem(Item)

        MyBase.Activate()

    End Sub

    ''' <summary>
    ''' Zero-byte attachments are skipped; with attachments of 0, 10 and 2048 bytes, two upload
    ''' objects are created.
    ''' </summary>
    Public Sub convertAttachments()

        Collection = New IxratroDocCollection(validity)

        For Each att In Item.Attachments

            If att.Size > 0 Then
                Collection.Add(New IxratroAsyncUploadObject(att))
            End If


        Next

        ' The batch displays its own links here, unlike the other conversion methods, which go
        ' through the add-in's shared collection.
        Collection.DispCollectionLinks()


    End Sub

    ''' <summary>
    ''' Same attachment filter as convertAttachments, but the links are displayed through the
    ''' add-in's DispLinks.
    ''' </summary>
    Public Sub convertAttachmentsBis()

        Collection = New IxratroDocCollection(validity)

        For Each att In Item.Attachments

            If att.Size > 0 Then
                Collection.Add(New IxratroAsyncUploadObject(att))
            End If


        Next

        Globals.ThisAddIn.MyCollection.DispLinks(Collection)

    End Sub

    Public Sub createGallery()

        Collection = New IxratroDocCollection(validity)


        '////////////////////////////////////////////////////////////////////////
        'Get the doc to create a gallery of links
        '///////////////////////////////////////////////////////////////////////

        Dim filename As String

        ' Called before the dialog title is read from the resources.
        IxratroHelper.setLanguage()

        Dim openFileDlg As OpenFileDialog = New OpenFileDialog

        openFileDlg.Filter = "All files (*.*)|*.*"
        openFileDlg.Multiselect = True
        openFileDlg.Title = My.Resources.IxratroRessources.labelSecuredGallery2

        Dim DialogResult As DialogResult = openFileDlg.ShowDialog()

        If DialogResult = System.Windows.Forms.DialogResult.OK Then

            ' Each file is added on its own; a failure shows a message and moves to the next file,
            ' so the batch holds only the files whose upload objects were built.
            For Each filename In openFileDlg.FileNames

                Try

                    Collection.Add(New IxratroAsyncUploadObject(filename, Item))

                Catch sEx As System.Security.SecurityException

                    MessageBox.Show("Security error. Please contact your administrator for details." & vbLf & vbLf & _
                                "Error message: " & sEx.Message & vbLf & vbLf & _
                                "Details (send to Support):" & vbLf & vbLf & sEx.StackTrace)

                Catch ex As Exception

                    ' The name shown starts at the last directory separator, which is included in
                    ' the text.
                    MessageBox.Show("Cannot display the document: " & filename.Substring(filename.LastIndexOf(IO.Path.DirectorySeparatorChar)) & _
                                    ". You may not have permission to read the file, or it may be corrupt." & vbLf & vbLf & _
                                    "Reported error: " & ex.Message)

                End Try

            Next

            ' Reached only when the dialog returns OK; on cancel Collection is still replaced, but
            ' it stays empty and is not displayed.
            Globals.ThisAddIn.MyCollection.DispLink(Collection)

        End If


    End Sub

    ''' <summary>
    ''' Marks the batch as secured and collects the normalised recipient addresses. It stops if any
    ''' recipient cannot be resolved or no address is found, and asks for confirmation before the
    ''' file dialog opens.
    ''' </summary>
    Public Sub createSecuredGallery()

        Dim filename As String
        Dim openFileDlg As OpenFileDialog


        Collection = New IxratroDocCollection(validity)

        Collection.secured = True

        '/////////////////////////////////////////////////////////////////////////
        'Create the list of autorized recipients
        '/////////////////////////////////////////////////////////////////////////

        Dim oRecips As Outlook.Recipients = Item.Recipients
        Collection.recipients = New List(Of String)

        Dim msg As String = My.Resources.IxratroRessources.alertSecuredLink1


        ' The recipients are resolved all at once and then again one by one; the Outlook
        ' Recipients collection is 1-based, hence the loop from 1 to Count.
        oRecips.ResolveAll()

        IxratroHelper.setLanguage()

        For i As Integer = 1 To oRecips.Count

            Dim oRecip As Outlook.Recipient = oRecips.Item(i)

            If Not oRecip Is Nothing Then

                oRecip.Resolve()

                ' A single unresolved recipient ends the whole operation; Collection is left
                ' marked secured, holding whatever addresses were gathered so far.
                If Not oRecip.Resolved Then

                    MsgBox(oRecip.Name & ":" & My.Resources.IxratroRessources.unResolvedRecipient)
                    Return

                End If

                Dim addr As Outlook.AddressEntry = oRecip.AddressEntry

                If Not addr Is Nothing Then

                    Collection.recipients.Add(addr.Address.ToLower.Trim)
                    msg = msg & vbNewLine & addr.Address.ToLower.Trim

                End If

            End If


        Next

        ' Resolved recipients without an AddressEntry add nothing, so this catches both an empty
        ' recipient list and one with no usable addresses.
        If Collection.recipients.Count = 0 Then

            MsgBox(My.Resources.IxratroRessources.alertSecuredLink2)
            Return

        End If


        ' The message lists each stored address under the alert text; answering No ends the
        ' operation before any file is chosen.
        Dim MsgResult As DialogResult = MessageBox.Show(msg, My.Resources.IxratroRessources.labelSecuredGallery, MessageBoxButtons.YesNo)

        If MsgResult = System.Windows.Forms.DialogResult.No Then
            Exit Sub
        End If


        '////////////////////////////////////////////////////////////////////////
        'Get the doc to create a gallery of links
        '///////////////////////////////////////////////////////////////////////

        openFileDlg = New OpenFileDialog
        openFileDlg.Filter = "All files (*.*)|*.*"
        openFileDlg.Multiselect = True
        openFileDlg.Title = My.Resources.IxratroRessources.labelSecuredGallery2


        Dim DialogResult As DialogResult = openFileDlg.ShowDialog()

        If DialogResult = System.Windows.Forms.DialogResult.OK Then

            For Each filename In openFileDlg.FileNames

                Try

                    Collection.Add(New IxratroAsyncUploadObject(filename, Item))

                Catch sEx As System.Security.SecurityException

                    MessageBox.Show("Security error. Please contact your administrator for details." & vbLf & vbLf & _
                                "Error message: " & sEx.Message & vbLf & vbLf & _
                                "Details (send to Support):" & vbLf & vbLf & sEx.StackTrace)

                Catch ex As Exception

                    MessageBox.Show("Cannot display the document: " & filename.Substring(filename.LastIndexOf(IO.Path.DirectorySeparatorChar)) & _
                                    ". You may not have permission to read the file, or it may be corrupt." & vbLf & vbLf & _
                                    "Reported error: " & ex.Message)

                End Try

            Next

            Globals.ThisAddIn.MyCollection.DispLink(Collection)

        End If


    End Sub

    ''' <summary>
    ''' Same file-picking flow as createGallery, but the batch is displayed through DispLinks
    ''' instead of DispLink.
    ''' </summary>
    Public Sub insertFiles()

        '/////////////////////////////////////////////////////////////////////////////
        'insert files without displaying a gallery of link
        '////////////////////////////////////////////////////////////////////////////

        IxratroHelper.setLanguage()

        Collection = New IxratroDocCollection(validity)
        Dim filename As String
        Dim openFileDlg As OpenFileDialog = New OpenFileDialog

        openFileDlg.Filter = "All files (*.*)|*.*"
        openFileDlg.Multiselect = True
        openFileDlg.Title = My.Resources.IxratroRessources.labelSecuredGallery2


        Dim DialogResult As DialogResult = openFileDlg.ShowDialog()

        If DialogResult = System.Windows.Forms.DialogResult.OK Then


            For Each filename In openFileDlg.FileNames

                Try

                    Collection.Add(New IxratroAsyncUploadObject(filename, Item))

                Catch sEx As System.Security.SecurityException

                    MessageBox.Show("Security error. Please contact your administrator for details." & vbLf & vbLf & _
                                "Error message: " & sEx.Message & vbLf & vbLf & _
                                "Details (send to Support):" & vbLf & vbLf & sEx.StackTrace)

                Catch ex As Exception

                    MessageBox.Show("Cannot display the document: " & filename.Substring(filename.LastIndexOf(IO.Path.DirectorySeparatorChar)) & _
                                    ". You may not have permission to read the file, or it may be corrupt." & vbLf & vbLf & _
                                    "Reported error: " & ex.Message)

                End Try

            Next

            Globals.ThisAddIn.MyCollection.DispLinks(Collection)

        End If


    End Sub

    ''' <summary>
    ''' Flips the AutoConvert flag for this window only; the add-in default is left untouched.
    ''' </summary>
    Public Sub toggleAutoConvert()

        If Me.AutoConvert Then

            DeActivateAutoConvert()

        Else

            ActivateAutoConvert()

        End If


    End Sub

    Public Sub ActivateAutoConvert()

        AutoConvert = True

    End Sub

    Public Sub DeActivateAutoConvert()

        AutoConvert = False

    End Sub

    ''' <summary>
    ''' Rebuilds the batch from all attachments currently on Item, using the Attachment parameter as
    ''' the loop variable.
    ''' </summary>
    Public Sub HandleAttchmentsNow(ByVal Attachment As Object, ByRef Cancel As Boolean)

        Collection = New IxratroDocCollection(validity)

        For Each Attachment In Item.Attachments

            ' Strictly greater than the configured minimum: with replaceMinSize at 1000, an
            ' attachment of 1000 bytes is left out and one of 1001 bytes is converted.
            If Attachment.Size > My.Settings.replaceMinSize Then
                Collection.Add(New IxratroAsyncUploadObject(Attachment))
            End If

        Next

        Globals.ThisAddIn.MyCollection.DispLinks(Collection)

    End Sub

End Class
