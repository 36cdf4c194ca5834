' Shows counts between two dates from DTCountService in Repeater1. The first load fills the start
' box with the date one month back; the button checks both inputs and binds the service's result
' for that range.
Imports Zenvanex.Web
Imports ZenvaNex
Imports Zenvanex.BLL
Imports Zenvanex.BLL.DTCount
Imports Provider = Zenvanex.BLL.DTCount.Provider
Imports Zenvanex.DAL
Imports Ajax
Partial Public Class DTCountList
    Inherits ManagePage
    Dim DT_CountService As DTCountService = Provider.CountService
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Page.IsPostBack Then
            ' Written in yyyy-MM-dd form so the button's IsDate and CDate checks accept it.
            Me.txtStartTime.Text = Now.Date.AddMonths(-1).ToString("yyyy-MM-dd")
        End If


    End Sub

    Protected Sub countDataBind()


    End Sub

    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Dim startTimeStr As String = Me.txtStartTime.Text
        Dim endTimeStr As String = Me.txtEndTime.Text
        If ZenvaNex.[String].IsNullOrEmpty(startTimeStr) Then
            MsgBox.Show(Page, Me.[GetType](), "开始时间不能为空！")
            Return
        End If
        If ZenvaNex.[String].IsNullOrEmpty(endTimeStr) Then
            ' An empty end time becomes the current date and time, turned into a string so it
            ' passes the same checks.
            endTimeStr = Date.Now
        End If
        If Not IsDate(startTimeStr) Or Not IsDate(endTimeStr) Then
            MsgBox.Show(Page, Me.[GetType](), "开始时间或结束时间格式不正确！")
            Return
        End If
        Dim count As BLL.DTCount.DTCount = CType(Provider.NewDTCount(), BLL.DTCount.DTCount)

        Dim startTime As DateTime = CDate(startTimeStr)
        Dim endTime As DateTime = CDate(endTimeStr)



        Me.Repeater1.DataSource = DT_CountService.getCountByDate(startTime, endTime)
        Me.Repeater1.DataBind()

    End Sub
    ''' <summary>
    ''' Formats a date as yyyy-MM-dd with no time part.
    ''' </summary>
    Public Shared Function GetDate(ByRef da As DateTime) As String
        Return da.ToString("yyyy-MM-dd")
    End Function
End Class
