'##### Structure encapsulating object associated to a user in a particular MS Outlook session.

<Serializable()> _
Public Class IxratroAuthItem

    ''' <summary>
    ''' Sign-in session data for one user.
    ''' </summary>
    Private m_auth_token As String
    Private m_auth_validity As String
    Private m_account_id As UInteger
    Private m_key As String
    Private m_timeReceived As UInteger

    Property auth_token As String
        Get
            Return m_auth_token
        End Get
        Set(value As String)
            m_auth_token = value
        End Set
    End Property

    Property auth_validity As UInteger
        Get
            Return m_auth_validity
        End Get
        Set(value As UInteger)
            m_auth_validity = value
        End Set
    End Property

    Property account_id As UInteger
        Get
            Return m_account_id
        End Get
        Set(value As UInteger)
            m_account_id = value
        End Set
    End Property

    Property key As String
        Get
            Return m_key
        End Get
        Set(value As String)
            m_key = value
        End Set
    End Property

    Property timeReceived As UInteger
        Get
            Return m_timeReceived
        End Get
        Set(value As UInteger)
            m_timeReceived = value
        End Set
    End Property

    ' Declaration of Namespace for session data related to a specific Mapi ID
    Public Sub New(ByRef auth_token As String, ByVal auth_validity As UInteger, ByVal account_id As UInteger,
                   ByVal key As String)
        Me.m_auth_token = auth_token
        Me.m_auth_validity = auth_validity
        Me.m_account_id = account_id
        Me.m_key = key
        ' timeReceived holds only the seconds field of the current time, 0 to 59. It is not a full
        ' timestamp.
        Me.m_timeReceived = Date.Now.Second
    End Sub

    ' Declaration of Namespace for session data related to a specific Mapi ID
    Public Sub New()
        ' Token and key stay Nothing and the numeric fields stay zero until they are set through
        ' the properties.
        Me.m_timeReceived = Date.Now.Second
    End Sub
End Class
