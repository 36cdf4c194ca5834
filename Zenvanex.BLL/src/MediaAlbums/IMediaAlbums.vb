' Declares a media album with the same members as IHDMediaAlbums: owner and channel, display text,
' view and per-period update counters, creation and update times, file counts, and approval and
' featured flags.
Namespace MediaAlbums
    Public Interface IMediaAlbums

#Region "IMediaAlbums 成员"

        Property ID() As System.Guid

        '频道
        Property ChannelID() As System.Guid

        '用户
        Property UserName() As String

        '相册名称
        Property Name() As String

        '图片
        Property ImageUrl() As String

        '标签
        Property Tag() As String

        '详情
        Property Detail() As String

        ''' <summary>
        ''' Views across all time, unlike the per-period fields below, which count updates.
        ''' </summary>
        Property TotalView() As Integer

        '今天更新
        Property TodayUpdate() As Integer

        '昨天更新
        Property YestodayUpdate() As Integer

        '本周更新
        Property WeekUpdate() As Integer

        '本月更新
        Property MonthUpdate() As Integer

        '创建时间
        Property CreateDate() As Date

        '最后更新时间
        Property LastUpdate() As Date

        Property FileCount() As Integer

        '新文件数
        Property NewCount() As Integer

        '是否审核
        Property IsApproved() As Boolean

        '是否精选
        Property IsBest() As Boolean
#End Region

    End Interface

End Namespace
