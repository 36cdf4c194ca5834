Imports System.IO

Namespace VFun
    ''' <summary>
    ''' The .dgp descriptor the DGV player opens: the title, the .dgv URL and the detail, one per
    ''' line in UTF-8 (the detail last, as it may hold line breaks).
    ''' </summary>
    Public Class Dgp
        Public Shared Sub ToDGP(ByVal inName As String, ByVal inHttpPath As String, ByVal inDetail As String, ByVal inDgpFilePath As String)
            File.WriteAllText(inDgpFilePath, inName & vbCrLf & inHttpPath & vbCrLf & inDetail)
        End Sub
    End Class
End Namespace
