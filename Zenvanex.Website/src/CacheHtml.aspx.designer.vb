Option Strict On
Option Explicit On


Partial Public Class CacheHtml

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''imgBtn_Index 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_Index As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_ChannelsAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_ChannelsAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AlbumsAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumsAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AllVedios 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AllVedios As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_HDIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDIndex As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_HDChannelsAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDChannelsAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AlbumsHDAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumsHDAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AllHDVedios 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AllHDVedios As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AllOtherSystem 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AllOtherSystem As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_ALLALL 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_ALLALL As Global.System.Web.UI.WebControls.LinkButton

    '''<summary>
    '''Label1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Label1 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''imgBtn_ListAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_ListAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_channel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_channel As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_List 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_List As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_PlayerAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_PlayerAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_PlayerID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_PlayerID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''imgBtn_PlayerID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_PlayerID As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_StartDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_StartDate As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_EndData 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_EndData As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''imgBtn_PlayerDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_PlayerDate As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_PlayerChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_PlayerChannel As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_PlayerChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_PlayerChannel As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_HDList 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDList As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_HDListChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_HDListChannel As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_HDListChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDListChannel As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_HDPlayerAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDPlayerAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_HDPlayerID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_HDPlayerID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''imgBtn_HDPlayerID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDPlayerID As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_StartDate_HDPlayer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_StartDate_HDPlayer As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_EndData_HDPlayer 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_EndData_HDPlayer As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''imgBtn_HDPlayerDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDPlayerDate As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_HDPlayerChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_HDPlayerChannel As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_HDPlayerChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_HDPlayerChannel As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_UserAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_UserAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_UserID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_UserID As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''imgBtn_UserID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_UserID As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''txt_startDate_User 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_startDate_User As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''txt_endDate_User 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txt_endDate_User As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''imgBtn_UserDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_UserDate As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AlbumAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_Album 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_Album As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_AlbumByID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumByID As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_AlbumHDAll 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumHDAll As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_AlbumHD 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_AlbumHD As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_AlbumHDByID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_AlbumHDByID As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgBtn_Templates 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_Templates As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''ddl_Template 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ddl_Template As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''imgBtn_TemplateByID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgBtn_TemplateByID As Global.System.Web.UI.WebControls.ImageButton
End Class
