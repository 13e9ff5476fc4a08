' Stand-in for Microsoft.Office.Interop.Outlook: plain classes that keep a mail's state (recipients,
' attachments with their bytes, body and format, named properties) and the application's events.
Imports System.IO

Namespace Microsoft.Office.Interop.Outlook
    Public Enum OlBodyFormat
        olFormatPlain = 1
        olFormatHTML = 2
    End Enum

    Public Class Application
        Public Event ItemSend(ByVal Item As Object, ByRef Cancel As Boolean)
        Public ReadOnly Property Session As New [NameSpace]
        Public ReadOnly Property Inspectors As New Inspectors
        ' The sent mails folder.
        Public ReadOnly Property SentItems As New List(Of MailItem)

        Friend Sub Send(ByVal mail As MailItem)
            Dim cancel As Boolean = False
            RaiseEvent ItemSend(mail, cancel)
            If Not cancel Then
                SyncLock SentItems
                    SentItems.Add(mail)
                End SyncLock
            End If
        End Sub
    End Class

    Public Class [NameSpace]
        Public Property CurrentUser As Recipient
    End Class

    Public Class Inspectors
        Public Event NewInspector(ByVal Inspector As Inspector)

        Public Function Add(ByVal Item As Object) As Inspector
            Dim insp As New Inspector(Item)
            RaiseEvent NewInspector(insp)
            Return insp
        End Function
    End Class

    Public Class Inspector
        Public Event Activate()
        Public Event Close()
        Public ReadOnly Property CurrentItem As Object

        Public Sub New(ByVal item As Object)
            CurrentItem = item
        End Sub

        ' The host calls these when the window gets the focus or closes.
        Public Sub OnActivate()
            RaiseEvent Activate()
        End Sub

        Public Sub OnClose()
            RaiseEvent Close()
        End Sub
    End Class

    Public Class Explorer
    End Class

    Public Class PostItem
    End Class

    Public Class TaskItem
    End Class

    Public Class PropertyAccessor
        Private ReadOnly m_values As New Dictionary(Of String, Object)

        Public ReadOnly Property Names As ICollection(Of String)
            Get
                Return m_values.Keys
            End Get
        End Property

        ' A property never set gives Nothing.
        Public Function GetProperty(ByVal SchemaName As String) As Object
            ' Unlike Outlook, which raises an error when asked for a property that was never set,
            ' this lookup gives Nothing.
            Dim value As Object = Nothing
            m_values.TryGetValue(SchemaName, value)
            Return value
        End Function

        Public Sub SetProperty(ByVal SchemaName As String, ByVal Value As Object)
            m_values(SchemaName) = Value
        End Sub
    End Class

    Public Class MailItem
        Private ReadOnly m_app As Application
        Public Property Subject As String = ""
        ''' <summary>
        ''' Body and HTMLBody are separate fields here, whereas in Outlook setting one rewrites the
        ''' other.
        ''' </summary>
        Public Property Body As String = ""
        Public Property HTMLBody As String = ""
        Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatHTML
        Public ReadOnly Property Recipients As New Recipients
        Public ReadOnly Property Attachments As Attachments
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor

        Public Sub New(ByVal app As Application)
            m_app = app
            Attachments = New Attachments(Me)
        End Sub

        Public Sub Send()
            m_app.Send(Me)
        End Sub
    End Class

    Public Class Recipients
        Inherits List(Of Recipient)

        Public Overloads Function Add(ByVal Name As String) As Recipient
            Dim r As New Recipient With {.Name = Name}
            MyBase.Add(r)
            Return r
        End Function

        Public Overloads ReadOnly Property Item(ByVal Index As Integer) As Recipient
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property

        Public Function ResolveAll() As Boolean
            ' TrueForAll stops at the first name that fails, so later recipients stay unresolved,
            ' whereas Outlook's ResolveAll tries every one.
            Return TrueForAll(Function(r) r.Resolve())
        End Function
    End Class

    Public Class Recipient
        Public Property Name As String
        Public Property AddressEntry As AddressEntry
        Public ReadOnly Property Resolved As Boolean
            Get
                Return AddressEntry IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Address As String
            Get
                Return If(Resolved, AddressEntry.Address, Nothing)
            End Get
        End Property

        ' A name resolves when it is a mail address.
        Public Function Resolve() As Boolean
            ' Only a name shaped like a mail address resolves here, whereas Outlook also resolves
            ' names found in its address books.
            If AddressEntry Is Nothing AndAlso Text.RegularExpressions.Regex.IsMatch(Name.Trim(), "^[^@\s]+@[^@\s]+\.[^@\s]+$") Then
                AddressEntry = New AddressEntry With {.Address = Name.Trim()}
            End If
            Return Resolved
        End Function
    End Class

    Public Class AddressEntry
        Public Property Address As String
    End Class

    ''' <summary>
    ''' Item keeps List's zero-based index here, whereas Outlook's Attachments, like the Recipients
    ''' above, counts from one.
    ''' </summary>
    Public Class Attachments
        Inherits List(Of Attachment)
        Friend ReadOnly Mail As MailItem

        Friend Sub New(ByVal mail As MailItem)
            Me.Mail = mail
        End Sub

        ' The file is copied into the mail, as Outlook attaches by value.
        Public Overloads Function Add(ByVal Source As String) As Attachment
            Dim att As New Attachment(Me, Path.GetFileName(Source), File.ReadAllBytes(Source))
            SyncLock Me
                MyBase.Add(att)
            End SyncLock
            Return att
        End Function
    End Class

    Public Class Attachment
        Private ReadOnly m_parent As Attachments
        Private ReadOnly m_bytes As Byte()
        Public ReadOnly Property FileName As String
        Public ReadOnly Property PropertyAccessor As New PropertyAccessor

        Friend Sub New(ByVal parent As Attachments, ByVal name As String, ByVal bytes As Byte())
            m_parent = parent
            FileName = name
            m_bytes = bytes
        End Sub

        Public ReadOnly Property Size As Integer
            Get
                Return m_bytes.Length
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return m_parent.Mail
            End Get
        End Property

        Public Sub SaveAsFile(ByVal Path As String)
            File.WriteAllBytes(Path, m_bytes)
        End Sub

        Public Sub Delete()
            SyncLock m_parent
                m_parent.Remove(Me)
            End SyncLock
        End Sub
    End Class
End Namespace
