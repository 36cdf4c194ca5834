' Kinds of conversion work, stored as a Byte: Convert is 0 and Image is 1.
Imports Zenvanex.DAL
Imports Zenvanex.BLL.Convert

Namespace Convert
    Public Enum ConvertAction As Byte
        [Convert]
        Image
    End Enum
End Namespace
