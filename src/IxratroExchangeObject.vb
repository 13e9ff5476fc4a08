''' <summary>
''' With Serializable, formatter-based serialization stores the private fields below rather than the
''' properties. Renaming or retyping a field therefore breaks reading data written earlier, and
''' IxratroFileObject must be serializable as well.
''' </summary>
<Serializable()> Public Class IxratroExchangeObject
    '###################################
    'Strukturvariabeln
    '###################################

    'private Field, das verwendet wird
    Private m_state As UInt32
    Private m_status As UInt32
    ''' <summary>
    ''' Like m_state, this starts at zero because nothing here assigns it a value, and setting one
    ''' of the two fields leaves the other unchanged.
    ''' </summary>
    Private m_data As List(Of IxratroFileObject)
    ''' <summary>
    ''' This class does nothing to keep its count or values in step with m_data or m_files.
    ''' </summary>
    Private m_index As List(Of UInt32)
    Private m_path As String
    Private m_validity As UInt32
    Private m_links As Dictionary(Of String, String)
    ''' <summary>
    ''' Has the same element type as m_data, but the two are separate fields and this class never
    ''' copies between them.
    ''' </summary>
    Private m_files As List(Of IxratroFileObject)
    Private m_collectionLink As String
    Private m_recipients As List(Of String)
    '###################################
    'Property-Declarations
    '###################################

    Property state() As UInt32
        Get
            Return Me.m_state
        End Get
        Set(ByVal Value As UInt32)
            Me.m_state = Value
        End Set
    End Property

    Property status() As UInt32
        Get
            Return Me.m_status
        End Get
        Set(ByVal Value As UInt32)
            Me.m_status = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the stored list itself, so a caller's changes to it show up in this
    ''' object and are serialized with it.
    ''' </summary>
    Property data() As List(Of IxratroFileObject)
        Get
            Return Me.m_data
        End Get
        Set(ByVal Value As List(Of IxratroFileObject))
            ' Stores the given reference without copying it, so the caller and this object share
            ' one list afterwards.
            Me.m_data = Value
        End Set
    End Property

    Property index() As List(Of UInt32)
        Get
            Return Me.m_index
        End Get
        Set(ByVal Value As List(Of UInt32))
            Me.m_index = Value
        End Set
    End Property

    Property path() As String
        Get
            Return Me.m_path
        End Get
        Set(ByVal Value As String)
            Me.m_path = Value
        End Set
    End Property

    Property validity() As UInt32
        Get
            Return Me.m_validity
        End Get
        Set(ByVal Value As UInt32)
            Me.m_validity = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds Nothing until a dictionary is set; Add with an existing key throws, while the indexer
    ''' replaces that key's value.
    ''' </summary>
    Property links() As Dictionary(Of String, String)
        Get
            Return Me.m_links
        End Get
        Set(ByVal Value As Dictionary(Of String, String))
            Me.m_links = Value
        End Set
    End Property

    Property files() As List(Of IxratroFileObject)
        Get
            Return Me.m_files
        End Get
        Set(ByVal Value As List(Of IxratroFileObject))
            Me.m_files = Value
        End Set
    End Property


    Property collectionLink() As String
        Get
            Return Me.m_collectionLink
        End Get
        Set(ByVal Value As String)
            Me.m_collectionLink = Value
        End Set
    End Property

    ''' <summary>
    ''' Shares the stored list the same way data does, and holds Nothing until one is assigned.
    ''' </summary>
    Property recipients() As List(Of String)
        Get
            Return Me.m_recipients
        End Get
        Set(ByVal Value As List(Of String))
            Me.m_recipients = Value
        End Set
    End Property

End Class
