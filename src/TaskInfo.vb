' Bundles one Outlook attachment with the authentication data and the upload target that go with
' it, so the three travel together as one object.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class TaskInfo
    Public doc As Outlook.Attachment
    Public auth_data As IxratroAuthItem
    Public upload_rep As uploadRepository

    'Constructor
    Sub New(ByVal auth_data_tup As IxratroAuthItem, ByVal doc_tup As Outlook.Attachment,
            ByVal upload_rep_tup As uploadRepository)
        Me.doc = doc_tup
        Me.auth_data = auth_data_tup
        Me.upload_rep = upload_rep_tup
    End Sub
End Class
