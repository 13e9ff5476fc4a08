''' <summary>
''' One file as the file-sharing service knows it: the id it gave, the name, size and checksum.
''' Serializable, as IxratroExchangeObject holds it.
''' </summary>
<Serializable()> Public Class IxratroFileObject
    Private m_id As String
    Private m_name As String
    Private m_size As UInt32
    Private m_checksum As String

    Property id() As String
        Get
            Return Me.m_id
        End Get
        Set(ByVal Value As String)
            Me.m_id = Value
        End Set
    End Property

    Property name() As String
        Get
            Return Me.m_name
        End Get
        Set(ByVal Value As String)
            Me.m_name = Value
        End Set
    End Property

    Property size() As UInt32
        Get
            Return Me.m_size
        End Get
        Set(ByVal Value As UInt32)
            Me.m_size = Value
        End Set
    End Property

    Property checksum() As String
        Get
            Return Me.m_checksum
        End Get
        Set(ByVal Value As String)
            Me.m_checksum = Value
        End Set
    End Property
End Class
