Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO

''' <summary>
''' One file to upload, taken from a mail's attachment or from a file path, with the mail it goes
''' into and the state of its transfer. The file is read here, so a file that can't be read throws
''' from the constructor.
''' </summary>
Public Class IxratroAsyncUploadObject
    Private m_Id As Guid = Guid.NewGuid()
    Private m_file As New IxratroFileObject
    Private m_path As String
    Private m_mailItem As Outlook.MailItem
    Private m_attachment As Outlook.Attachment
    Private m_inputType As GMessageType
    Private m_status As GTransferStatus = GTransferStatus.nonInitialised
    Private m_bytesUploaded As UInt32 = 0

    ''' <summary>
    ''' Outlook gives an attachment's bytes only through SaveAsFile, so they are read from a copy.
    ''' </summary>
    Sub New(ByVal att As Outlook.Attachment)
        m_attachment = att
        m_mailItem = att.Parent
        m_inputType = GMessageType.doc
        m_path = IxratroHelper.tempFile(att.FileName)
        att.SaveAsFile(m_path)
        readFile()
    End Sub

    Sub New(ByVal filePath As String, ByVal mItem As Outlook.MailItem)
        m_path = filePath
        m_mailItem = mItem
        readFile()
    End Sub

    Private Sub readFile()
        m_file.name = IO.Path.GetFileName(m_path)
        Using stream As FileStream = IO.File.OpenRead(m_path), md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            m_file.size = stream.Length
            m_file.checksum = BitConverter.ToString(md5.ComputeHash(stream)).Replace("-", "")
        End Using
    End Sub

    Public ReadOnly Property Id As Guid
        Get
            Return m_Id
        End Get
    End Property

    Public ReadOnly Property file As IxratroFileObject
        Get
            Return m_file
        End Get
    End Property

    Public ReadOnly Property path As String
        Get
            Return m_path
        End Get
    End Property

    Public ReadOnly Property mailItem As Outlook.MailItem
        Get
            Return m_mailItem
        End Get
    End Property

    Public ReadOnly Property attachment As Outlook.Attachment
        Get
            Return m_attachment
        End Get
    End Property

    Public ReadOnly Property inputType As GMessageType
        Get
            Return m_inputType
        End Get
    End Property

    Public Property status As GTransferStatus
        Get
            Return m_status
        End Get
        Set(ByVal value As GTransferStatus)
            m_status = value
        End Set
    End Property

    Public Property bytesUploaded As UInt32
        Get
            Return m_bytesUploaded
        End Get
        Set(ByVal value As UInt32)
            m_bytesUploaded = value
        End Set
    End Property

    Public ReadOnly Property bytesSize As UInt32
        Get
            Return m_file.size
        End Get
    End Property

    Public ReadOnly Property bytesLeft As UInt32
        Get
            Return m_file.size - m_bytesUploaded
        End Get
    End Property

    ''' <summary>
    ''' True once the service has given the file its id, by an upload or by a match.
    ''' </summary>
    Public ReadOnly Property hasReferenceId As Boolean
        Get
            Return Not m_file.id Is Nothing
        End Get
    End Property
End Class
