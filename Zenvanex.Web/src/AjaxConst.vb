''' <summary>
''' Holds the string keys shared by AJAX requests and responses: common field names such as message,
''' id and paging counts, the search targets and their query parameters, and the form field names
''' read during user registration. Each value is the name seen on the wire, so changing one means
''' both sides must change together.
''' </summary>
Public Class AjaxConst

    Public Const Common_param_Message As String = "msg"
    Public Const Common_Param_Type As String = "type"
    Public Const Common_Param_ID As String = "id"
    Public Const Common_Param_Name As String = "name"

    Public Const Common_param_page As String = "page"
    Public Const Common_param_pageSize As String = "pageSize"
    Public Const Common_param_pageCount As String = "pageCount"

    Public Const Common_param_recordCount As String = "recordCount"

#Region "搜索"
    Public Const Search_hdMedia As String = "hdmedia"
    Public Const Search_Media As String = "media"
    Public Const Search_User As String = "user"

    Public Const Search_param_val As String = "q"
    Public Const Search_param_type As String = "searchType"
#End Region

#Region "用户注册"

    Public Const Reg_Param_UserName As String = "UserName"
    Public Const Reg_Param_Nick As String = "Nick"
    Public Const Reg_Param_Password As String = "Password"
    Public Const Reg_Param_Password2 As String = "Password2"

    Public Const Reg_Param_PasswordQuestion As String = "PasswordQuestion"
    Public Const Reg_Param_PasswordAnswer As String = "PasswordAnswer"

    Public Const Reg_Param_Email As String = "Email"

#End Region
End Class
