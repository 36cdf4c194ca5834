' Code-behind for the paged channel list, with single and bulk deletion. Page_Load registers the
' class for Ajax and, on the first load, binds the repeater to the page number from the query
' string. Shared helpers turn parent IDs and integer flags into display text. Row commands delete
' one channel and rebind, while the Ajax method Dels deletes a batch by ID.
Imports Ajax
Imports System.Web.UI.WebControls

Partial Public Class MediaChannelsList
    Inherits Web.ManagePage

    Private hdmediaChanService As BLL.MediaChannels.MediaChannelsService = BLL.MediaChannels.Provider.MediaChannelsService
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration lets client script call the AjaxMethod-marked Dels.
        Ajax.Utility.RegisterTypeForAjax(GetType(MediaChannelsList))
        If Not IsPostBack Then
            CahnDataBind()
        End If
    End Sub
    Protected Sub CahnDataBind()
       
        Dim info As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels
        Page2._urlPageIndexName = "page"
        Page2._pageSize = Me.PageSize
        ' With no page parameter, the list starts at page 1.
        If Web.Common.q("page").Length > 0 Then
            CurrentPage = Web.Common.q("page")
        Else
            CurrentPage = 1
        End If
        Repeater1.DataSource = hdmediaChanService.GetPageInstance(CurrentPage, PageSize, PageCount, "ID DESC")
        ' PageCount is read after GetPageInstance and handed to the pager.
        Page2.PageCount = PageCount
        Repeater1.DataBind()
    End Sub

    ''' <summary>
    ''' Because the method is Shared, it builds its own service instead of using the instance field;
    ''' a failed lookup returns a fixed placeholder string.
    ''' </summary>
    Public Shared Function getNameByParentId(ByVal id As Guid) As String
        If id.ToString = "00000000-0000-0000-0000-000000000000" Then
            Return "顶级分类"
        End If
        Dim docInfo As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels()
        Dim serv As BLL.MediaChannels.MediaChannelsService = BLL.MediaChannels.Provider.MediaChannelsService
        docInfo.ID = id
        serv.Data = docInfo
        If serv.SelectSingleInstance Then
            docInfo = serv.Data
            Return docInfo.Name
        Else
            Return "errro"
        End If
    End Function
     Public Shared Function getYesOrNo(ByVal id As Integer) As String
        ' 0 maps to the "no" text, and any other value to "yes".
        Return IIf(id = 0, "否", "是")
    End Function
    Public Function DelHdChan(ByVal id As String) As Boolean
        If id Is Nothing Or id = "" Then
            Return False
        End If
        Dim hdChanInfo As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels()
        ' A malformed id makes the Guid constructor throw.
        hdChanInfo.ID = New Guid(id) '如果id不为guid类型，需到dal文件中修改代码。
        hdmediaChanService.Data = hdChanInfo
        Return hdmediaChanService.DeleteInstance(True)
    End Function

    Protected Sub Repeater1_ItemCommand(ByVal source As Object, ByVal e As System.Web.UI.WebControls.RepeaterCommandEventArgs) Handles Repeater1.ItemCommand
        If e.CommandName = "myDel" Then
            Dim hdHelpID As String = e.CommandArgument.ToString()
            DelHdChan(hdHelpID)
            ' The list is rebound so the deleted row disappears.
            CahnDataBind()
        End If

    End Sub
    <Ajax.AjaxMethod()> _
    Public Function Dels(ByVal hdID As String()) As Boolean
        ' A null or empty array returns False before anything is deleted.
        If hdID Is Nothing OrElse hdID.Length = 0 Then
            Return False
        End If
      
        Dim ids(hdID.Length - 1) As String
        For i As Integer = 0 To hdID.Length - 1
            If hdID(i) Is Nothing Then
                Return False
            End If
            ' A Guid round trip normalises each id to lowercase hyphenated form and throws on a
            ' malformed one, so deletion starts only if every id parses.
            ids(i) = New Guid(hdID(i)).ToString()
        Next

        Dim hdChanInfo As BLL.MediaChannels.MediaChannels = BLL.MediaChannels.Provider.NewMediaChannels()
        hdmediaChanService.Data = hdChanInfo
        ' The ids go to ConvertWhereListByStrings with column "ID", and the result is True when
        ' the returned count is non-zero.
        Return 0 <> hdmediaChanService.DeletesIntance(ConvertWhereListByStrings(ids, "ID"), True)

    End Function
End Class
