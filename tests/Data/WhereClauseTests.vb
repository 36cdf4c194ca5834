Imports Zenvanex.DAL

Public Class WhereClauseTests

    <Fact>
    Public Sub LeadingConnectorBracketsAndBareNeighbours()
        ' As the services write them: a connector on the first condition, one after "(", none
        ' between two conditions.
        Dim list As New ArrayList From {
            New SqlWhereParam("Name", "a", SqlWhereType.Equals, LogicType.And),
            New SqlWhereParam("", "", SqlWhereType.Bracket0, LogicType.None),
            New SqlWhereParam("TempName", "t", SqlWhereType.Equal, LogicType.Or),
            New SqlWhereParam("TempName", "", SqlWhereType.Equal, LogicType.Or),
            New SqlWhereParam("", "", SqlWhereType.Bracket1, LogicType.None),
            New SqlWhereParam("Type", 2),
            New SqlWhereParam("Tag", "x_y", SqlWhereType.LIKE, LogicType.Or)}
        ' The first condition's AND and the OR right after "(" are dropped. The bracket and the
        ' bare Type condition are joined with AND. Equals and Equal both give =, and an empty
        ' value gives ''. LIKE wraps the value in % and escapes _ as [_].
        Assert.Equal("[Name] = 'a' AND ([TempName] = 't' OR [TempName] = '') AND [Type] = 2 OR [Tag] LIKE '%x[_]y%'",
                     SqlParams.GetWhereClause(list))
    End Sub

End Class
