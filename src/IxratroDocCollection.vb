' Groups upload objects for outgoing Outlook mail, keyed by their Guid, and reports byte progress
' across the whole set or for one mail. A Disp method runs a worker (GetCollectionLinks or
' ReqLinks) on a thread-pool thread through the delegate's BeginInvoke. The worker queues uploads,
' polls until every surviving item has a reference id, and then fills CollectionLink and
' CollectionLinks from IxratroHelper.GetLinks. The completion callback (InsertCollectionLink or
' InsertCollectionLinks) confirms the worker succeeded, writes the links into the first item's
' mail, tags the mail header and hands the mail to sendPendingMail. ReqLinks also registers items
' into this instance, so this instance can serve as a shared registry for reusing files that are
' already uploaded.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Public Class IxratroDocCollection
    ''' <summary>
    ''' Both workers have this shape, so either can be started with BeginInvoke and finished with
    ''' EndInvoke in linksReceived.
    ''' </summary>
    Public Delegate Sub populateLinks(ByVal Reference As Object)
    ''' <summary>
    ''' Both totals fields are only scratch values. The matching properties reset them and re-sum
    ''' them from the collection on every read.
    ''' </summary>
    Private m_totalBytesUploaded As UInt32 = 0
    Private m_totalBytesToUpload As UInt32 = 0
    Private m_isUploading As Boolean


    ' Held locked wherever it is read or changed here: the link workers change it while the ribbon
    ' reads the totals.
    Private m_Collection As Dictionary(Of Guid, IxratroAsyncUploadObject) = New Dictionary(Of Guid, IxratroAsyncUploadObject)
    ''' <summary>
    ''' Maps each item's Id to its own file link. It is filled by the worker after GetLinks and read
    ''' by InsertCollectionLinks.
    ''' </summary>
    Private m_CollectionLinks As Dictionary(Of Guid, String) = New Dictionary(Of Guid, String)
    Private m_CollectionLink As String
    ''' <summary>
    ''' Used as seconds. InsertCollectionLinks adds it to the current time to print the expiry date,
    ''' and GetCollectionLinks passes it to GetLinks.
    ''' </summary>
    Private m_validity As UInt32
    ''' <summary>
    ''' Read only by InsertCollectionLink, which passes it to addBucket.
    ''' </summary>
    Private m_secured As Boolean
    Private m_recipients As List(Of String)

    Public ReadOnly Property totalBytesUploaded() As UInt32
        Get
            ' Re-summed under the lock on each read, so it always reflects items added or removed
            ' since the last read.
            m_totalBytesUploaded = 0
            SyncLock m_Collection
                For Each kvp In Collection
                    m_totalBytesUploaded += kvp.Value.bytesUploaded
                Next
            End SyncLock
            Return m_totalBytesUploaded
        End Get
    End Property
    Public ReadOnly Property totalBytesToUpload() As UInt32
        Get
            m_totalBytesToUpload = 0
            SyncLock m_Collection
                For Each kvp In Collection
                    m_totalBytesToUpload += kvp.Value.bytesSize
                Next
            End SyncLock
            Return m_totalBytesToUpload
        End Get
    End Property
    ''' <summary>
    ''' The multiplication is done in Int64 so large totals cannot overflow UInt32. For example, 100
    ''' × 50,000,000 = 5,000,000,000, which is above the UInt32 maximum of 4,294,967,295. Math.Floor
    ''' truncates the result: 333 of 1000 bytes gives 33300 / 1000 = 33.3, reported as 33.
    ''' </summary>
    Public ReadOnly Property PercentageUploaded() As UInt32
        Get
            ' Returning 0 for an empty or zero-byte collection avoids a division by zero.
            If totalBytesToUpload = 0 Then
                Return 0
            Else
                Return Math.Floor((CType(100, Int64) * totalBytesUploaded) / totalBytesToUpload)
            End If
        End Get
    End Property
    Public ReadOnly Property Collection As Dictionary(Of Guid, IxratroAsyncUploadObject)
        Get
            Return m_Collection
        End Get
    End Property
    ReadOnly Property CollectionLinks As Dictionary(Of Guid, String)
        Get
            Return m_CollectionLinks
        End Get
    End Property
    ReadOnly Property CollectionLink As String
        Get
            Return m_CollectionLink
        End Get
    End Property
    Public Property validity() As UInt32
        Get
            Return m_validity
        End Get

        Set(value As UInt32)
            m_validity = value
        End Set
    End Property
    Public Property secured() As Boolean
        Get
            Return m_secured
        End Get

        Set(value As Boolean)
            m_secured = value
        End Set
    End Property
    Public Property recipients() As List(Of String)
        Get
            Return m_recipients
        End Get

        Set(value As List(Of String))
            m_recipients = value
        End Set
    End Property

    Public Sub New()
        m_isUploading = False
        ' Without an argument, the validity comes from the add-in's default.
        m_validity = Globals.ThisAddIn.defautValidity
        m_secured = False
    End Sub

    Public Sub New(customValidity As UInt32)
        m_isUploading = False
        m_validity = customValidity
        m_secured = False
    End Sub

    Public Sub Add(ByVal IxratroAUO As IxratroAsyncUploadObject)
        SyncLock m_Collection
            ' Dictionary.Add throws on a duplicate Id, so an item can be registered only once.
            m_Collection.Add(IxratroAUO.Id, IxratroAUO)
            m_totalBytesToUpload = m_totalBytesToUpload + IxratroAUO.bytesSize
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on a thread-pool thread through BeginInvoke. It queues every item for upload, then
    ''' loops until each reports hasReferenceId before asking for links. A failed item is dropped, as
    ''' in ReqLinks, and with none left no links are asked for.
    ''' </summary>
    Private Sub GetCollectionLinks(ByVal Reference As Object)
        Dim IXRATRODocCol As IxratroDocCollection = Reference
        For Each kvp In IXRATRODocCol.Collection
            ' Each item is handed to the add-in's uploader, and start is called after every add.
            Globals.ThisAddIn.uploader.add(kvp.Value)
            Globals.ThisAddIn.uploader.start()
        Next
        Dim allChildren As Boolean
        Do
            allChildren = True
            ' Enumerates a snapshot taken with ToList, because failed items are removed from the
            ' live dictionary inside this loop.
            For Each kvp In IXRATRODocCol.Collection.ToList()
                If kvp.Value.status = IxratroEnums.GTransferStatus.failed Then
                    SyncLock IXRATRODocCol.Collection
                        IXRATRODocCol.Collection.Remove(kvp.Key)
                    End SyncLock
                Else
                    allChildren = allChildren And kvp.Value.hasReferenceId
                End If
            Next
            ' When every item has failed, the worker ends without links. The callback then exits
            ' on the empty collection.
            If IXRATRODocCol.Collection.Count = 0 Then Exit Sub
        Loop While (allChildren = False)
        ' Links come back keyed by the server file id. The loop below re-keys them by each item's
        ' local Id for InsertCollectionLinks.
        Dim WEO As IxratroExchangeObject = IxratroHelper.GetLinks(Me.Collection, m_validity)

        IXRATRODocCol.m_CollectionLink = WEO.collectionLink
        For Each kvp In Me.Collection
            Me.m_CollectionLinks.Add(kvp.Value.Id, WEO.links(kvp.Value.file.id))
        Next

    End Sub

    ''' <summary>
    ''' Starts GetCollectionLinks in the background. When it completes, InsertCollectionLinks writes
    ''' one link per file plus the collection link.
    ''' </summary>
    Public Sub DispCollectionLinks()
        If Collection.Count = 0 Then Exit Sub
        Dim populateCollectionLinks As populateLinks = AddressOf GetCollectionLinks
        Dim AsyncCbk As AsyncCallback = AddressOf InsertCollectionLinks
        populateCollectionLinks.BeginInvoke(Me, AsyncCbk, Nothing)
    End Sub

    ''' <summary>
    ''' Same as DispCollectionLinks, but completion runs InsertCollectionLink, which writes only the
    ''' single collection link.
    ''' </summary>
    Public Sub DispCollectionLink()
        If Collection.Count = 0 Then Exit Sub
        Dim populateCollectionLinks As populateLinks = AddressOf GetCollectionLinks
        Dim AsyncCbk As AsyncCallback = AddressOf InsertCollectionLink
        populateCollectionLinks.BeginInvoke(Me, AsyncCbk, Nothing)
    End Sub

    ''' <summary>
    ''' Ends the request for links that the callback completes. A failure is shown and gives False,
    ''' so the mail is neither changed nor sent.
    ''' </summary>
    Private Function linksReceived(ByVal IAR As IAsyncResult) As Boolean
        Try
            ' The delegate is recovered from the AsyncResult so EndInvoke can be called. EndInvoke
            ' rethrows any exception raised in the worker, which lands in the Catch below.
            CType(CType(IAR, Runtime.Remoting.Messaging.AsyncResult).AsyncDelegate, populateLinks).EndInvoke(IAR)
            Return True
        Catch ex As Exception
            IxratroHelper.showFailure(ex)
        End Try
        Return False
    End Function

    Public Sub InsertCollectionLink(ByVal IAR As IAsyncResult)
        If Collection.Count = 0 Then Exit Sub
        IxratroHelper.setLanguage()
        If Not linksReceived(IAR) Then Exit Sub
        ' Only the first item's mail, in dictionary order, is edited and sent. The count of items
        ' appears in the text below.
        Dim firstKvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) = Collection.First()
        ' The cid names the embedded logo image, which the header's img tag references.
        Dim cid As String = IxratroHelper.getLogoCid(firstKvp.Value.mailItem)
        Dim link As String = CollectionLink
        Dim mItem As Outlook.MailItem = firstKvp.Value.mailItem


        Dim header As String = "<div class=""MsoNormal"" ><table  cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td height=""32""><img style=""vertical-align:middle; display: block;"" valign=""middle"" width=" + CStr(My.Resources.IxratroRessources.IxratroIcon.Width) + " height=" + CStr(My.Resources.IxratroRessources.IxratroIcon.Height) + " id=""SmartSha.re"" src=""cid:" + cid + """></td><td><table cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td height=""32""><span style=""padding:0 0 0 0"">" + My.Resources.IxratroRessources.mailMsg6 + "</a></span></td></tr><tr><td height=""0""></td></tr></table></td></tr></table></div>"

        Dim subHeader As String = ("<div style='background-color : transparent'><table  cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td width=""32""></td><td> " + My.Resources.IxratroRessources.mailMsg2 + " <a href=" + link + ">" + My.Resources.IxratroRessources.mailMsg5 + " </a>(" + My.Resources.IxratroRessources.mailMsg3 + " : " + CStr(Collection.Count) + ")</td></tr></table> </div>")

        ' HTML mail gets the header block prepended, while plain-text mail only gets the bare link
        ' appended.
        If mItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML Then
            mItem.HTMLBody = header + subHeader + mItem.HTMLBody
        Else
            mItem.Body = mItem.Body + Environment.NewLine + link
        End If
        Dim mailHeader As New IxratroMailHeaderInterface(firstKvp.Value.mailItem)
        ' Records the link in the mail header along with the secured flag, before the mail is
        ' sent.
        mailHeader.addBucket(link, m_secured)
        Globals.ThisAddIn.sendPendingMail(firstKvp.Value.mailItem)
    End Sub
    Public Sub InsertCollectionLinks(ByVal IAR As IAsyncResult)
        If Collection.Count = 0 Then Exit Sub
        IxratroHelper.setLanguage()
        If Not linksReceived(IAR) Then Exit Sub
        Dim header As String
        Dim link As String = CollectionLink
        ' For example, a validity of 86400 seconds gives tomorrow's date, printed with
        ' ToShortDateString.
        Dim expirationDate As DateTime = DateTime.Now.AddSeconds(m_validity)
        Dim kvpF As KeyValuePair(Of Guid, IxratroAsyncUploadObject) = Collection.First()
        Dim firstCid As String = IxratroHelper.getLogoCid(kvpF.Value.mailItem)
        Dim mailTail As String = "<p class=""MsoNormal""><span style=""font-size:11.0pt""><u></u>&nbsp;<u></u></span></p>"
        header = mailTail + "<div class=""MsoNormal"" ><table  cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td height=""32""><img style=""vertical-align:middle; display: block;"" valign=""middle"" width=" + CStr(My.Resources.IxratroRessources.IxratroIcon.Width) + " height=" + CStr(My.Resources.IxratroRessources.IxratroIcon.Height) + " id=""SmartSha.re"" src=""cid:" + firstCid + """></td><td><table cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td height=""32""><span style=""padding:0 0 0 0"">" + My.Resources.IxratroRessources.mailMsg6 + "</a></span></td></tr><tr><td height=""0""></td></tr></table></td></tr></table></div>"

        ' For plain text, the separator line goes on top first, and the per-file lines below are
        ' then appended after the body.
        If Not Collection.First().Value.mailItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML Then
            Dim textTail As String = "__________________________________________"
            Collection.First.Value.mailItem.Body = textTail + Environment.NewLine + Collection.First.Value.mailItem.Body
        End If

        ' InsertLinkBis prepends each HTML row, so in HTML the file rows appear in reverse
        ' enumeration order; in plain text they are appended in order. A doc-type item's
        ' attachment is deleted once its link is written. A COMException is swallowed so the
        ' remaining files are still processed.
        For Each kvp As KeyValuePair(Of Guid, String) In CollectionLinks
            InsertLinkBis(Collection.Item(kvp.Key), kvp.Value)
            Try
                If Collection.Item(kvp.Key).inputType = GMessageType.doc And Not (Collection.Item(kvp.Key).attachment Is Nothing) Then Collection.Item(kvp.Key).attachment.Delete()
            Catch e As COMException

            End Try
        Next

        ' Prepended after the file rows, so the header with the expiry date and the collection
        ' link ends up above them.
        If Collection.First().Value.mailItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML Then

            Collection.First.Value.mailItem.HTMLBody = header + "<div style='background-color : transparent'><table  cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td width=""32""></td><td> " + My.Resources.IxratroRessources.mailMsg1 + " " + expirationDate.ToShortDateString + " " + My.Resources.IxratroRessources.mailMsg4 + "<a href=" + link + ">" + My.Resources.IxratroRessources.mailMsg5 + " </a></td></tr></table> </div>" + Collection.First.Value.mailItem.HTMLBody
        Else
            ' The plain-text branch adds only the message text, without the collection link or the
            ' date.
            Collection.First.Value.mailItem.Body = My.Resources.IxratroRessources.mailMsg1 + " " + Collection.First.Value.mailItem.Body

        End If

        Dim mailHeader As New IxratroMailHeaderInterface(Collection.First.Value.mailItem)
        ' Unlike InsertCollectionLink, this passes no secured flag.
        mailHeader.addBucket(link)
        Globals.ThisAddIn.sendPendingMail(Collection.First.Value.mailItem)

    End Sub


    ''' <summary>
    ''' Writes one file's line, made of its name, its formatted size and its link. HTML mail gets
    ''' the line prepended as a table row; plain-text mail gets "name [size] @ link" appended on a
    ''' new line.
    ''' </summary>
    Public Sub InsertLinkBis(ByVal IxratroAUO As IxratroAsyncUploadObject, ByVal link As String)
        Dim mItem As Outlook.MailItem = IxratroAUO.mailItem


        Dim fileUrl As String
        IxratroHelper.setLanguage()
        If mItem.BodyFormat = Outlook.OlBodyFormat.olFormatHTML Then
            fileUrl = "<div style='background-color : transparent'><table  cellspacing=""0"" cellpadding=""0"" border=""0""><tr><td width=""32"" align=""center"">|</td><td><a href=" + link + ">" + IxratroAUO.file.name + " [" + IxratroHelper.FormatStorageValue(IxratroAUO.file.size) + "] </a></td></tr></table></div>"
            mItem.HTMLBody = fileUrl + mItem.HTMLBody
        Else
            fileUrl = IxratroAUO.file.name + " [" + IxratroHelper.FormatStorageValue(IxratroAUO.file.size) + "] @ "
            mItem.Body = mItem.Body + Environment.NewLine + fileUrl + link
        End If


    End Sub
    ''' <summary>
    ''' Two items are the same file only when checksum, size and name all agree, and only an item
    ''' that already has its reference id can be matched. The first match in enumeration order wins,
    ''' and Nothing means no match.
    ''' </summary>
    Private Function Match(ByVal IxratroAUO As IxratroAsyncUploadObject) As IxratroAsyncUploadObject
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                Dim myIxratroAUO As IxratroAsyncUploadObject = kvp.Value
                If myIxratroAUO.hasReferenceId And myIxratroAUO.file.checksum = IxratroAUO.file.checksum And myIxratroAUO.file.size = IxratroAUO.file.size And myIxratroAUO.file.name = IxratroAUO.file.name Then
                    Return myIxratroAUO
                End If
            Next
        End SyncLock
        Return Nothing
    End Function
    ''' <summary>
    ''' Runs ReqLinks on this instance against IxratroDC in the background, and ends with
    ''' IxratroDC's InsertCollectionLinks. This lets this instance act as the registry that Match
    ''' searches.
    ''' </summary>
    Public Sub DispLinks(ByVal IxratroDC As IxratroDocCollection)
        If IxratroDC.Collection.Count = 0 Then Exit Sub
        Dim populateCollectionLinks As populateLinks = AddressOf ReqLinks
        Dim AsyncCbk As AsyncCallback = AddressOf IxratroDC.InsertCollectionLinks
        populateCollectionLinks.BeginInvoke(IxratroDC, AsyncCbk, Nothing)
    End Sub

    Public Sub DispLink(ByVal IxratroDC As IxratroDocCollection)
        If IxratroDC.Collection.Count = 0 Then Exit Sub
        Dim populateCollectionLinks As populateLinks = AddressOf ReqLinks
        Dim AsyncCbk As AsyncCallback = AddressOf IxratroDC.InsertCollectionLink
        populateCollectionLinks.BeginInvoke(IxratroDC, AsyncCbk, Nothing)
    End Sub

    ''' <summary>
    ''' For each item, it either reuses a matching finished file or queues an upload. It then waits
    ''' for all items, fetches links for IxratroDC and stores them there.
    ''' </summary>
    Sub ReqLinks(ByVal Reference As Object)
        Dim IXRATRODocCol As IxratroDocCollection = Reference
        For Each kvp In IXRATRODocCol.Collection
            ' Match runs before Add registers the item, so an item is never compared against
            ' itself.
            Dim IxratroAUO As IxratroAsyncUploadObject = Match(kvp.Value)
            Add(kvp.Value)
            If IxratroAUO Is Nothing Then
                Globals.ThisAddIn.uploader.add(kvp.Value)
                Globals.ThisAddIn.uploader.start()
            Else
                ' A match copies the existing file id and marks the item finished, so no upload is
                ' started for it.
                kvp.Value.file.id = IxratroAUO.file.id
                kvp.Value.status = IxratroEnums.GTransferStatus.finished
            End If
        Next
        Dim allChildren As Boolean
        ' The list is never cleared, so ids already removed are removed again on later passes.
        ' Dictionary.Remove just returns False for a missing key.
        Dim idToRemove As New List(Of Guid)
        Do
            allChildren = True
            For Each kvp In IXRATRODocCol.Collection
                ' Failed items are dropped from both collections and are not waited for. If
                ' none remain, the method returns early, and InsertCollectionLinks then exits on
                ' the empty collection.
                If kvp.Value.status = IxratroEnums.GTransferStatus.failed Then
                    idToRemove.Add(kvp.Value.Id)
                Else
                    allChildren = allChildren And kvp.Value.hasReferenceId
                End If
            Next
            For Each id As Guid In idToRemove
                SyncLock IXRATRODocCol.Collection
                    IXRATRODocCol.Collection.Remove(id)
                End SyncLock
                SyncLock m_Collection
                    Collection.Remove(id)
                End SyncLock
            Next
            If IXRATRODocCol.Collection.Count = 0 Then Exit Sub
            ' Polls every 100 ms until no remaining item lacks a reference id.
            System.Threading.Thread.Sleep(100)
        Loop While (allChildren = False)
        Dim WEO As IxratroExchangeObject = IxratroHelper.GetLinks(IXRATRODocCol)
        IXRATRODocCol.m_CollectionLink = WEO.collectionLink
        ' If links come back as Nothing, CollectionLinks stays empty and InsertCollectionLinks
        ' writes only its header.
        If Not WEO.links Is Nothing Then
            For Each kvp In IXRATRODocCol.Collection
                IXRATRODocCol.m_CollectionLinks.Add(kvp.Value.Id, WEO.links(kvp.Value.file.id))
            Next
        End If
    End Sub


    ''' <summary>
    ''' Each per-mail query counts only items for that mail that still lack a reference id, so
    ''' finished files drop out. For example, with files of 300 and 700 bytes where the first is
    ''' done, the bytes to upload are 700.
    ''' </summary>
    Public Function getMailItemTotalBytesLeftToUpload(ByVal mItem As Outlook.MailItem) As UInt32
        Dim totalBytes As UInt32 = 0
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                If Not kvp.Value.hasReferenceId And kvp.Value.mailItem.Equals(mItem) Then totalBytes += kvp.Value.bytesLeft
            Next
        End SyncLock
        Return totalBytes
    End Function
    Public Function getMailItemTotalBytesUploaded(ByVal mItem As Outlook.MailItem) As UInt32
        Dim totalBytes As UInt32 = 0
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                If Not kvp.Value.hasReferenceId And kvp.Value.mailItem.Equals(mItem) Then totalBytes += kvp.Value.bytesUploaded
            Next
        End SyncLock
        Return totalBytes
    End Function

    Public Function getMailItemTotalBytesToUpload(ByVal mItem As Outlook.MailItem) As UInt32
        Dim totalBytes As UInt32 = 0
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                If Not kvp.Value.hasReferenceId And kvp.Value.mailItem.Equals(mItem) Then totalBytes += kvp.Value.bytesSize
            Next
        End SyncLock
        Return totalBytes
    End Function

    ''' <summary>
    ''' Both sums exclude finished items, so the percentage covers only the files still uploading.
    ''' For example, 350 of 700 remaining bytes gives 50.
    ''' </summary>
    Public Function getMailItemPercentageUploaded(ByVal mItem As Outlook.MailItem) As UInt32
        Dim totalToUpload As UInt32 = getMailItemTotalBytesToUpload(mItem)
        If totalToUpload = 0 Then Return 0
        Return Math.Floor((CType(100, Int64) * getMailItemTotalBytesUploaded(mItem)) / totalToUpload)
    End Function
    ''' <summary>
    ''' Marks each of the mail's items nonInitialised and then removes them. Keys are collected
    ''' first because the dictionary cannot change while it is being enumerated.
    ''' </summary>
    Public Sub removeMailItemObjects(ByVal mItem As Outlook.MailItem)
        Dim Keys As New List(Of Guid)
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                If kvp.Value.mailItem.Equals(mItem) Then
                    Keys.Add(kvp.Key)
                    kvp.Value.status = IxratroEnums.GTransferStatus.nonInitialised
                End If
            Next
            For Each guid As Guid In Keys
                Collection.Remove(guid)
            Next
        End SyncLock
    End Sub
    ''' <summary>
    ''' True while any item for this mail still lacks a reference id. Failed items count as ongoing
    ''' until they are removed.
    ''' </summary>
    Public Function hasOngoingUpload(ByVal mItem As Outlook.MailItem) As Boolean
        SyncLock m_Collection
            For Each kvp As KeyValuePair(Of Guid, IxratroAsyncUploadObject) In Collection
                If Not kvp.Value.hasReferenceId And kvp.Value.mailItem.Equals(mItem) Then Return True
            Next
        End SyncLock
        Return False
    End Function

End Class
