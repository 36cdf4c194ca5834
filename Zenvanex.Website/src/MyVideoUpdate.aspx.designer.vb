Option Strict On
Option Explicit On

Partial Public Class MyVideoUpdate

    '''<summary>
    '''videoName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents videoName As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''channalid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents channalid As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''albumid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents albumid As Global.System.Web.UI.HtmlControls.HtmlSelect

    '''<summary>
    '''ifUpload 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ifUpload As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''ifBest 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ifBest As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''ifTop 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ifTop As Global.System.Web.UI.HtmlControls.HtmlInputCheckBox

    '''<summary>
    '''videoTag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents videoTag As Global.System.Web.UI.HtmlControls.HtmlInputText

    '''<summary>
    '''videoDetail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents videoDetail As Global.System.Web.UI.HtmlControls.HtmlTextArea

    '''<summary>
    '''imgbtUpdate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgbtUpdate As Global.System.Web.UI.WebControls.ImageButton
End Class
