''' <summary>
''' States of a file's transfer, and the kinds of item a file comes from.
''' </summary>
Public Module IxratroEnums
    Public Enum GTransferStatus
        nonInitialised = 0
        finished = 4
        ' The upload failed; ReqLinks drops such files.
        failed = 5
    End Enum

    Public Enum GMessageType
        ' A mail's attachment, removed from the mail once its link is written.
        doc = 1
    End Enum
End Module
