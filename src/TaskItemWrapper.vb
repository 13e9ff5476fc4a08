' Wraps an Outlook inspector for a task item, handing the inspector to the base wrapper and
' exposing the task through a property that only this class can set.
Imports Outlook = Microsoft.Office.Interop.Outlook

Class TaskItemWrapper
    Inherits InspectorWrapper

    Private m_Item As Outlook.TaskItem
    Public Property Item As Outlook.TaskItem
        Get
            Return Me.m_Item
        End Get
        Private Set(value As Outlook.TaskItem)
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
