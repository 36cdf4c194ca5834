Option Strict On
Option Explicit On


'''<summary>
'''RoleAdd 类。
'''</summary>
'''<remarks>
'''自动生成的部分类。
'''</remarks>
Partial Public Class RoleAdd

    '''<summary>
    '''txtRoleName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtRoleName As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''chkIsSys 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents chkIsSys As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''btnSumbit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnSumbit As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''imgChong 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imgChong As Global.System.Web.UI.WebControls.ImageButton
End Class
