' Stand-in for Microsoft.Office.Core and Microsoft.Office.Tools.Outlook: the ribbon interfaces and the
' add-in base class that Outlook's add-in runtime gives an add-in. The host program sets Application,
' raises Startup and asks for the ribbon object.
Namespace Microsoft.Office.Core
    Public Interface IRibbonExtensibility
        Function GetCustomUI(ByVal RibbonID As String) As String
    End Interface

    Public Interface IRibbonUI
        Sub Invalidate()
    End Interface

    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
    End Interface
End Namespace

Namespace Microsoft.Office.Tools.Outlook
    Public MustInherit Class OutlookAddInBase
        Public Event Startup As EventHandler

        Public Property Application As Microsoft.Office.Interop.Outlook.Application

        Protected Overridable Function CreateRibbonExtensibilityObject() As Microsoft.Office.Core.IRibbonExtensibility
            Return Nothing
        End Function

        ' What the host calls when it loads the add-in.
        Public Sub RaiseStartup()
            RaiseEvent Startup(Me, EventArgs.Empty)
        End Sub

        Public Function RequestRibbon() As Microsoft.Office.Core.IRibbonExtensibility
            Return CreateRibbonExtensibilityObject()
        End Function
    End Class

    Public Interface IFormRegion
    End Interface

    Public Class FormRegionCollectionBase
        Private ReadOnly m_list As IList(Of IFormRegion)

        Public Sub New(ByVal list As IList(Of IFormRegion))
            m_list = list
        End Sub
    End Class
End Namespace
