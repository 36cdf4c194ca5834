Imports System.Configuration
Imports System.Data.SqlClient
Imports Zenvanex.DAL

' Through 002's SqlOperation (and SqlClient as DT_ConvertServer uses it) against the SQL stand-in that test.sh starts.
Public Class SqlServerTests
    Private Shared ReadOnly ConnStr As String = ConfigurationManager.ConnectionStrings("LocalSqlServer").ConnectionString
    Private ReadOnly sqlOp As New SqlOperation

    <Fact>
    Public Sub ExecRunsTopBracketsCountsAndTypes()
        Dim id = Guid.NewGuid(), uploaded = New DateTime(2023, 11, 20, 18, 30, 0)
        ' The ID, the name with an underscore and Chinese text, the HD flag and the upload time
        ' all go in as inline literals through ExecNonQuery, which returns the count of affected
        ' rows.
        Assert.Equal(1, sqlOp.ExecNonQuery(" INSERT INTO [DT_Media_Convert] ( [ID],[FileName],[IsHD],[UploadDate] ) VALUES ( '" & id.ToString() & "','a_b 文件',1,'" & uploaded.ToString() & "' ) "))
        ' The upper-case ID still matches because uniqueidentifier comparison ignores letter case.
        ' [_] makes LIKE match a literal underscore rather than any single character.
        Dim where = " WHERE [ID] = '" & id.ToString().ToUpper() & "' AND [FileName] LIKE '%a[_]b%'"
        Dim row = sqlOp.ExecDataTable("SELECT TOP 5 * FROM dbo.[DT_Media_Convert]" & where).Rows(0)
        Assert.Equal(id, CType(row("ID"), Guid))
        Assert.True(CBool(row("IsHD")))
        Assert.Equal(uploaded, CDate(row("UploadDate")))
        Assert.Equal("a_b 文件", row("FileName"))
        Assert.Equal(1, sqlOp.ExecNonQuery("UPDATE [DT_Media_Convert] SET [IsConverted] = 3" & where))
        ' ExecScalar answers the integer column as the string "3".
        Assert.Equal("3", sqlOp.ExecScalar("SELECT [IsConverted] FROM [DT_Media_Convert]" & where))
        ' DT_ConvertServer's own form: a parameter against the uniqueidentifier column
        Using conn As New SqlConnection(ConnStr), cmd As New SqlCommand("SELECT C.IsConverted FROM DT_MEDIA_CONVERT C WHERE C.ID=@ID", conn)
            ' A Guid parameter is compared against the uniqueidentifier column here, with no
            ' string conversion.
            cmd.Parameters.AddWithValue("@ID", id)
            conn.Open()
            Assert.Equal(3, CInt(cmd.ExecuteScalar()))
        End Using
        Assert.Equal(1, sqlOp.ExecNonQuery("DELETE [DT_Media_Convert] WHERE [ID] = '" & id.ToString() & "'"))
    End Sub
End Class
