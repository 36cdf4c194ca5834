' Declares a progress record: the current page index against a total page count.
Imports Zenvanex.DAL

Namespace Progress
    Public Interface IProgress
        Property ID() As Integer
        Property IndexPage() As Integer
        Property CountPage() As Integer
    End Interface
End Namespace
