Imports System.Configuration
Imports System.Data.SqlClient

' Against the SQL stand-in that test.sh starts (stubs/SqlServer), through SqlClient as the project uses it.
Public Class SqlServerTests
    Private Shared ReadOnly ConnStr As String = ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString

    Private Shared Function Table(sql As String, ParamArray ps() As SqlParameter) As DataTable
        Using conn As New SqlConnection(ConnStr), cmd As New SqlCommand(sql, conn)
            cmd.Parameters.AddRange(ps)
            Dim dt As New DataTable
            conn.Open()
            dt.Load(cmd.ExecuteReader())
            Return dt
        End Using
    End Function

    Private Shared Function NonQuery(sql As String, ParamArray ps() As SqlParameter) As Integer
        Using conn As New SqlConnection(ConnStr), cmd As New SqlCommand(sql, conn)
            cmd.Parameters.AddRange(ps)
            conn.Open()
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    <Fact>
    Public Sub ParameterisedInsertReadsBackTyped()
        Dim id = Guid.NewGuid(), article = Guid.NewGuid(), created = New DateTime(2024, 3, 5, 7, 8, 9)
        Assert.Equal(1, NonQuery("INSERT INTO DT_Comment (ID, ArticleID, ArticleType, Context, CreationDate, IsApproved, Title) VALUES (@ID, @A, @T, @C, @D, @B, N'标题')",
            New SqlParameter("@ID", id), New SqlParameter("@A", article), New SqlParameter("@T", 7), New SqlParameter("@C", "评论内容"),
            New SqlParameter("@D", created), New SqlParameter("@B", True)))
        Dim row = Table("SELECT TOP 1 * FROM dbo.[DT_Comment] WHERE [ID] = @ID", New SqlParameter("@ID", id.ToString())).Rows(0)
        Assert.Equal(article, CType(row("ArticleID"), Guid))
        Assert.Equal(7, CInt(row("ArticleType")))
        Assert.True(CBool(row("IsApproved")))
        Assert.False(CBool(row("IsHd")))
        Assert.Equal(created, CDate(row("CreationDate")))
        Assert.Equal("评论内容", row("Context"))
        Assert.Equal("标题", row("Title"))
    End Sub

    <Fact>
    Public Sub DalLiteralsMatchGuidsDatesAndEscapedLike()
        Dim id = Guid.NewGuid(), uploaded = New DateTime(2023, 11, 20, 18, 30, 0)
        NonQuery(" INSERT INTO [DT_Media_Convert] ( [ID],[FileName],[IsHD],[UploadDate] ) VALUES ( '" & id.ToString() & "','a_b " & id.ToString("N") & "',1,'" & uploaded.ToString() & "' ) ")
        Dim where = " WHERE [ID] = '" & id.ToString().ToUpper() & "' AND [UploadDate] = '" & uploaded.ToString() & "' AND [FileName] LIKE '%a[_]b%'"
        Assert.Equal(1, Table("SELECT TOP 5 * FROM [DT_Media_Convert]" & where).Rows.Count)
        Assert.Equal(1, Table("SELECT * FROM [DT_Media_Convert] WHERE [UploadDate] >= '2023-11-20' AND [UploadDate] < '2023-11-21' AND [ID] = '" & id.ToString() & "'").Rows.Count)
        Assert.Equal(1, NonQuery("UPDATE [DT_Media_Convert] SET [IsConverted] = 3" & where))
        Assert.Equal(3, CInt(Table("SELECT C.IsConverted FROM DT_MEDIA_CONVERT C WHERE C.ID=@ID", New SqlParameter("@ID", id)).Rows(0)(0)))
        Assert.Equal(1, NonQuery("DELETE [DT_Media_Convert] WHERE [ID] = '" & id.ToString() & "'"))
    End Sub

    <Fact>
    Public Sub PagingFormCountsAndSlices()
        Dim temp = Guid.NewGuid().ToString("N")
        For i = 1 To 5
            NonQuery("INSERT INTO DT_Script (TempName, Type, Val, Num) VALUES (@T, 1, '', " & i & ")", New SqlParameter("@T", temp))
        Next
        Dim inner = "SELECT * FROM [DT_Script] WHERE [TempName] = '" & temp & "'"
        Assert.Equal(5, CInt(Table("SELECT COUNT(*) FROM (" & inner & ") t").Rows(0)(0)))
        Dim page = Table("SELECT * FROM (SELECT t.*, ROW_NUMBER() OVER(ORDER BY Num DESC) AS PageRowIndex FROM (" & inner & ") t) p WHERE PageRowIndex BETWEEN 3 AND 4 ORDER BY PageRowIndex")
        Assert.Equal({3, 2}, page.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Num"))).ToArray())
        Assert.Equal(5, NonQuery("UPDATE DT_Script SET Num = 0 WHERE TempName = @T; UPDATE DT_Script SET Num = 1 WHERE TempName = 'none'", New SqlParameter("@T", temp)))
    End Sub

    <Fact>
    Public Sub FailuresRaiseSqlException()
        Assert.Equal(208, Assert.Throws(Of SqlException)(Function() Table("SELECT TOP 1 * FROM [DT_Missing]")).Number)
        Assert.Equal(2627, Assert.Throws(Of SqlException)(Function() NonQuery("INSERT INTO DT_Passport_Roles (ID, RoleName) VALUES (NEWID(), N'管理员')")).Number)
        Dim wrong = New SqlConnectionStringBuilder(ConnStr) With {.Password = "wrong", .Pooling = False}
        Using conn As New SqlConnection(wrong.ConnectionString)
            Assert.Equal(18456, Assert.Throws(Of SqlException)(Sub() conn.Open()).Number)
        End Using
    End Sub
End Class
