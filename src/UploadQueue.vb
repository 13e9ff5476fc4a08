Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Pairs an attachment with the mail that holds it, for one replacement job.
''' </summary>
Public Class AsyncReplaceInfo
    Public mailItem As Outlook.MailItem
    Public doc As Outlook.Attachment

    'Constructor
    Sub New(ByVal doc_tup As Outlook.Attachment, ByVal mailItem_tup As Outlook.MailItem)
        Me.mailItem = mailItem_tup
        Me.doc = doc_tup
    End Sub
End Class

''' <summary>
''' The same pair plus a dictionary keyed by mail item.
''' </summary>
Public Class AsyncReplaceInfobis
    Public mailItem As Outlook.MailItem
    Public doc As Outlook.Attachment
    Public mailEvent As Dictionary(Of Outlook.MailItem, Boolean)

    'Constructor
    Sub New(ByVal doc_tup As Outlook.Attachment, ByVal mailItem_tup As Outlook.MailItem, _
            ByRef mailEvent_tup As Dictionary(Of Outlook.MailItem, Boolean))
        Me.mailItem = mailItem_tup
        Me.doc = doc_tup
        ' Only the reference is kept, so every holder sees changes made to the dictionary.
        Me.mailEvent = mailEvent_tup
    End Sub
End Class

'##### Message from IXRATRO to AuthController
<Serializable()> _
Public Class uploadMsgBase
    ''' <summary>
    ''' state and status are unsigned and cannot hold negative codes. data stays Nothing until it is
    ''' assigned.
    ''' </summary>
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


Public Class UploadQueue
    ''' <summary>
    ''' Shared, so the whole add-in has one counter rather than one per queue.
    ''' </summary>
    Private Shared requestCounter As Integer
End Class

'##### Structure encapsulating object representing upload target (remote storage path)
<Serializable()> _
Public Class uploadRepository
    Private m_path As String
    Private m_path_validity As String

    ''' <summary>
    ''' Remote storage path that files are uploaded to.
    ''' </summary>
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
