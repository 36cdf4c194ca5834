Namespace Media
    ''' <summary>
    ''' 信息上传状态
    ''' </summary>
    <ZenvaNex.ComponentModel.Edit(True, "{PC:PC上传,WAP:手机上传,Iphone:Iphone上传,Android:安卓上传}", False, ZenvaNex.ComponentModel.EditTagType.CheckBox, False)> _
    Public Enum UploadType As Byte

        ''' <summary>
        ''' 网站后台
        ''' </summary>
        Internet = 0

        ''' <summary>
        ''' Wap上传
        ''' </summary>
        Phone = 1

        ''' <summary>
        ''' iPhone app upload, shown under the Iphone key in the edit options.
        ''' </summary>
        Iphone = 2
        ''' <summary>
        ''' Android app upload. As Byte, members must stay within 0 to 255.
        ''' </summary>
        Android = 3
    End Enum

End Namespace
