' Builds a SQL Server connection string from the four text boxes and tests it by opening a
' connection; only a successful test stores it in connStr and closes the form.
Imports System.Data.SqlClient

Public Class FormDbSetting
    Public connStr As String

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim builder As New SqlConnectionStringBuilder With {.DataSource = Txt_Server.Text, .InitialCatalog = Txt_DbName.Text, .UserID = Txt_UserName.Text, .Password = Txt_PassWord.Text}
        Dim connStr As String = builder.ConnectionString & ";"
        Using conn As New SqlConnection(connStr)
            Try
                conn.Open()
                conn.Close()
                ' The local connStr shadows the field and is copied to it here, so a failed test
                ' leaves the field unchanged.
                Me.connStr = connStr
                Me.Close()
            Catch ex As Exception
                ' On failure the form stays open so the entries can be corrected.
                MessageBox.Show(ex.Message, "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Me.Txt_DbName.Text = ""
        Me.Txt_PassWord.Text = ""
        Me.Txt_Server.Text = ""
        Me.Txt_UserName.Text = ""
    End Sub
End Class
