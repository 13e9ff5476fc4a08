' Holds the upload side of the add-in. Two small classes pair a mail item with one attachment, and
' one of them also carries a shared dictionary keyed by mail item. uploadMsgBase is the shape the
' service's answer is read into. UploadQueue collects upload objects under a lock, and start
' launches a single thread-pool worker that drains the queue, streams each file, records its id or
' failure, and halts the progress bar once the queue is empty.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class AsyncReplaceInfo
    Public mailItem As Outlook.MailItem
    Public doc As Outlook.Attachment

    'Constructor
    Sub New(ByVal doc_tup As Outlook.Attachment, ByVal mailItem_tup As Outlook.MailItem)
        Me.mailItem = mailItem_tup
        Me.doc = doc_tup
    End Sub
End Class

Public Class AsyncReplaceInfobis
    Public mailItem As Outlook.MailItem
    Public doc As Outlook.Attachment
    Public mailEvent As Dictionary(Of Outlook.MailItem, Boolean)

    'Constructor
    Sub New(ByVal doc_tup As Outlook.Attachment, ByVal mailItem_tup As Outlook.MailItem, _
            ByRef mailEvent_tup As Dictionary(Of Outlook.MailItem, Boolean))
        Me.mailItem = mailItem_tup
        Me.doc = doc_tup
        Me.mailEvent = mailEvent_tup
    End Sub
End Class

'##### Message from IXRATRO to AuthController
<Serializable()> _
Public Class uploadMsgBase
    Private m_state As UInteger
    Private m_status As UInteger
    Private m_data As List(Of IxratroFileObject)

    Public Property state As UInteger
        Get
            Return m_state
        End Get
        Set(value As UInteger)
            m_state = value
        End Set
    End Property

    Public Property status As UInteger
        Get
            Return m_status
        End Get
        Set(value As UInteger)
            m_status = value
        End Set
    End Property

    Public Property data As List(Of IxratroFileObject)
        Get
            Return m_data
        End Get
        Set(value As List(Of IxratroFileObject))
            m_data = value
        End Set
    End Property
End Class


''' <summary>
''' The add-in's uploader: sends the queued files to the service one after the other on a worker
''' thread, keeping bytesUploaded current, while progressBar runs.
''' </summary>
Public Class UploadQueue
    Private Shared requestCounter As Integer
    ''' <summary>
    ''' The queue object is also the lock for m_isRunning, so checking for emptiness and clearing
    ''' the flag happen as one step.
    ''' </summary>
    Private m_queue As New Queue(Of IxratroAsyncUploadObject)
    Private m_isRunning As Boolean = False

    Public Sub add(ByVal IxratroAUO As IxratroAsyncUploadObject)
        SyncLock m_queue
            m_queue.Enqueue(IxratroAUO)
        End SyncLock
    End Sub

    Public Sub start()
        SyncLock m_queue
            ' Keeps at most one worker: a second start while the worker is draining returns here,
            ' and the running worker picks up anything added in the meantime.
            If m_isRunning Then Exit Sub
            m_isRunning = True
        End SyncLock
        Globals.ThisAddIn.progressBar.start()
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf run)
    End Sub

    Private Sub run(ByVal state As Object)
        Do
            Dim IxratroAUO As IxratroAsyncUploadObject
            SyncLock m_queue
                ' The flag is cleared under the same lock that add and start use, so a start
                ' called after this point sees False and launches a new worker rather than leaving
                ' a new item stranded.
                If m_queue.Count = 0 Then
                    m_isRunning = False
                    Globals.ThisAddIn.progressBar.halt()
                    Exit Sub
                End If
                IxratroAUO = m_queue.Dequeue()
            End SyncLock
            ' The upload runs outside the lock, so add is not blocked for the length of a
            ' transfer.
            upload(IxratroAUO)
        Loop
    End Sub

    ''' <summary>
    ''' The file gets the id that the service answers with; any failure marks it failed.
    ''' </summary>
    Private Sub upload(ByVal IxratroAUO As IxratroAsyncUploadObject)
        Try
            Dim request As Net.HttpWebRequest = IxratroHelper.createRequest("upload?name=" & Uri.EscapeDataString(IxratroAUO.file.name), My.Settings.uplTimeout)
            request.Method = "POST"
            ' With write buffering off, the body is streamed straight out, so ContentLength has to
            ' be set before GetRequestStream and has to match the bytes read from the file.
            request.AllowWriteStreamBuffering = False
            request.ContentLength = IxratroAUO.bytesSize
            Using input As IO.FileStream = IO.File.OpenRead(IxratroAUO.path), output As IO.Stream = request.GetRequestStream()
                Dim buffer(65535) As Byte
                Dim count As Integer = input.Read(buffer, 0, buffer.Length)
                While count > 0
                    output.Write(buffer, 0, count)
                    ' Progress grows one chunk at a time; a 150000-byte file read in full chunks
                    ' moves through 65536, 131072 and 150000.
                    IxratroAUO.bytesUploaded += count
                    count = input.Read(buffer, 0, buffer.Length)
                End While
            End Using
            Dim answer As uploadMsgBase = IxratroHelper.readAnswer(Of uploadMsgBase)(request)
            IxratroAUO.status = IxratroEnums.GTransferStatus.finished
            ' Takes the id from the first element of the answer's data; if that list is empty or
            ' Nothing, the indexing throws and the catch replaces finished with failed.
            IxratroAUO.file.id = answer.data(0).id
        Catch ex As Exception
            ' Any exception, from opening the file to reading the answer, ends here, so the worker
            ' loop goes on to the next item.
            IxratroAUO.status = IxratroEnums.GTransferStatus.failed
        End Try
    End Sub
End Class

'##### Structure encapsulating object representing upload target (remote storage path)
<Serializable()> _
Public Class uploadRepository
    Private m_path As String
    Private m_path_validity As String

    Property path As String
        Get
            Return m_path
        End Get
        Set(value As String)
            m_path = value
        End Set
    End Property

    Property path_validity As UInteger
        Get
            Return m_path_validity
        End Get
        Set(value As UInteger)
            m_path_validity = value
        End Set
    End Property
End Class
