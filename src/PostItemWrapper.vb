' Wraps an inspector whose item is a post, handing the inspector to the InspectorWrapper base and
' exposing the post through a property that only the class itself can set.
Imports Microsoft.Office.Interop

Class PostItemWrapper
    Inherits InspectorWrapper
    Private m_Item As Outlook.PostItem
    Public Property Item() As Outlook.PostItem
        Get
            Return m_Item
        End Get
        Private Set(ByVal value As Outlook.PostItem)
            m_Item = value
        End Set
    End Property
    Public Sub New(ByVal inspector As Outlook.Inspector)
        MyBase.New(inspector)
    End Sub
    Private Sub Item_Open(ByRef Cancel As Boolean)
    End Sub
    Private Sub Item_Write(ByRef Cancel As Boolean)
    End Sub
End Class
