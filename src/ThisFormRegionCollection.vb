' Typed form-region collections for the add-in. The top-level collection looks up the regions of a
' given Explorer or Inspector window through the add-in object. The per-window collection only
' passes its list to the base class.
Imports Outlook = Microsoft.Office.Interop.Outlook

<System.Diagnostics.DebuggerNonUserCode()> _
NotInheritable Class ThisFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase

    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

    ''' <summary>
    ''' Default indexer by window, so callers can write collection(window); the Explorer and
    ''' Inspector overloads differ only in the window they hand to GetFormRegions.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal explorer As Outlook.Explorer) As WindowFormRegionCollection
        Get
            Return Globals.ThisAddIn.GetFormRegions(explorer, GetType(WindowFormRegionCollection))
        End Get
    End Property

    Default Friend ReadOnly Property Item(ByVal inspector As Outlook.Inspector) As WindowFormRegionCollection
        Get
            Return Globals.ThisAddIn.GetFormRegions(inspector, GetType(WindowFormRegionCollection))
        End Get
    End Property

End Class

<System.Diagnostics.DebuggerNonUserCode()> _
NotInheritable Class WindowFormRegionCollection
    Inherits Microsoft.Office.Tools.Outlook.FormRegionCollectionBase
    Public Sub New(ByVal list As System.Collections.Generic.IList(Of Microsoft.Office.Tools.Outlook.IFormRegion))
        MyBase.New(list)
    End Sub

End Class
