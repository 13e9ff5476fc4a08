' Groups a mail item with a dictionary that maps file objects to strings, plus a type string. The
' constructor sets only the parent, so lAttachments and type stay Nothing until they are assigned.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class vAttachments
    Private m_Parent As Outlook.MailItem
    Private m_pAttachments As Outlook.MailItem
    Private m_lAttachments As Dictionary(Of IxratroFileObject, String)
    Private m_type As String


    ReadOnly Property Parent() As Outlook.MailItem
        Get
            Return m_Parent
        End Get
    End Property

    ''' <summary>
    ''' Reads through the parent on each access, so it reflects the mail item's current attachments.
    ''' </summary>
    ReadOnly Property pAttachments() As Outlook.Attachments
        Get
            Return m_Parent.Attachments
        End Get
    End Property


    Property lAttachments() As Dictionary(Of IxratroFileObject, String)
        Get
            Return m_lAttachments
        End Get
        Set(value As Dictionary(Of IxratroFileObject, String))
            m_lAttachments = value
        End Set
    End Property

    Property type() As String
        Get
            Return m_type
        End Get
        Set(value As String)
            m_type = value
        End Set
    End Property


    ' Constructor
    Sub New(ByVal mItem As Outlook.MailItem)
        Me.m_Parent = mItem
    End Sub

End Class
