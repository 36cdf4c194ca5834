Option Strict On
Option Explicit On

Partial Public Class Upload2

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''txtName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents txtName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''selChannel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents selChannel As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''selAlbum 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents selAlbum As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''chkDownload 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents chkDownload As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkUserBest 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents chkUserBest As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''chkUserTop 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents chkUserTop As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''second 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents second As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtTag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents txtTag As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''txtDetail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents txtDetail As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''FileUpload 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents FileUpload As Global.Zenvanex.Web.Controls.FileUpload

    '''<summary>
    '''ImageButton1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能移动控件声明位置。
    '''</remarks>
    Protected WithEvents ImageButton1 As Global.System.Web.UI.WebControls.ImageButton

End Class
