Imports Microsoft.VisualBasic

Public Module ConstStrings

    ''' <summary>
    ''' Folder paths are rooted at the site and end in a slash, so a file name can be appended
    ''' directly.
    ''' </summary>
    Public Const SYSTEM_CONFIG_PATH As String = "/App_Data/Config/System/"
    Public Const PAGES_PATH As String = "/App_Data/Pages/"
    Public Const MASTER_PATH As String = "/App_Data/Master/"
    Public Const LANGUAGE_PATH As String = "/App_Data/Languages/"

    Public Const SKIN_PATH As String = "/Skins/"

    ''' <summary>
    ''' A bare file name, with no folder.
    ''' </summary>
    Public Const ERROR_PAGE As String = "Errors.aspx"

    Public Const USER_CENTER As String = "/My/"
    Public Const MANAGE_CENTER As String = "/Management/"
    Public Const USER_HOME As String = "/User/"
    Public Const HTML_HOME As String = "/HTML/"
End Module
