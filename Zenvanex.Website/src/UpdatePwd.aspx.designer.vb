Option Strict On
Option Explicit On


Partial Public Class UpdatePwd

    '''<summary>
    '''uopwd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents uopwd As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''uemail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents uemail As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''upwd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents upwd As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''ucpwd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ucpwd As Global.System.Web.UI.HtmlControls.HtmlInputPassword

    '''<summary>
    '''imgbt_update 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgbt_update As Global.System.Web.UI.WebControls.ImageButton
End Class
