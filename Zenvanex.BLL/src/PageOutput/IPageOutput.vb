' Declares a record tying a page name to a page number and a count.
Imports Zenvanex.DAL

Namespace PageOutput
    Public Interface IPageOutput

#Region "属性"

        Property ID() As Integer

        Property PageName() As String

        Property Page() As Int32

        Property Numbers() As Int32

#End Region

    End Interface
End Namespace
