''' <summary>
''' The part of ThisAddIn that Outlook's add-in runtime needs: its base class, and Globals.ThisAddIn
''' set as soon as Outlook creates the add-in.
''' </summary>
Partial Public Class ThisAddIn
    Inherits Microsoft.Office.Tools.Outlook.OutlookAddInBase

    Public Sub New()
        Globals.ThisAddIn = Me
    End Sub

    ''' <summary>
    ''' No form region is declared, so a window's collection is always empty.
    ''' </summary>
    Friend Function GetFormRegions(ByVal window As Object, ByVal type As Type) As Object
        Return Activator.CreateInstance(type, New List(Of Microsoft.Office.Tools.Outlook.IFormRegion))
    End Function
End Class

Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
End Class
