Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Base of the item wrappers: follows one inspector window, runs Activate when the window comes to
''' the front and takes the wrapper out of the add-in's registry when the window closes.
''' </summary>
Class InspectorWrapper
    Private m_Inspector As Outlook.Inspector

    Public Sub New(ByVal inspector As Outlook.Inspector)
        m_Inspector = inspector
        AddHandler inspector.Activate, AddressOf Activate
        AddHandler inspector.Close, AddressOf Inspector_Close
    End Sub

    ''' <summary>
    ''' The ribbon asks its callbacks again for the window now in front.
    ''' </summary>
    Protected Overridable Sub Activate()
        Globals.ThisAddIn.appRibbonUI.Invalidate()
    End Sub

    Private Sub Inspector_Close()
        Globals.ThisAddIn.removeWrapper(m_Inspector)
    End Sub
End Class
