Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' The collection links written into a mail, kept in one of its named properties, one line each
''' with its secured flag, so that the mail still holds them once sent and read again.
''' </summary>
Public Class IxratroMailHeaderInterface
    Private Const BucketsProperty As String = "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/IxratroBuckets"
    Private m_mailItem As Outlook.MailItem

    Sub New(ByVal mItem As Outlook.MailItem)
        m_mailItem = mItem
    End Sub

    Public Sub addBucket(ByVal link As String, Optional ByVal secured As Boolean = False)
        m_mailItem.PropertyAccessor.SetProperty(BucketsProperty, m_mailItem.PropertyAccessor.GetProperty(BucketsProperty) & link & " " & secured & vbLf)
    End Sub

    Public Function getBuckets() As List(Of String)
        Dim lines As String = m_mailItem.PropertyAccessor.GetProperty(BucketsProperty)
        Return (From line In (lines & "").Split(vbLf) Where line <> "" Select line.Split(" "c)(0)).ToList()
    End Function

    Public Function getBucketsNumber() As Integer
        Return getBuckets().Count
    End Function
End Class
