' Keeps per-day records of what a visitor did with one media item, identified by date, user name,
' IP address, media ID and HD flag, with flags for playing, rating and voting. VisitIPList is the
' nine-column record, and VisitIPLists looks records up by those five values and inserts or
' updates them. Dates are cut to the day before saving and before searching, so all actions on one
' day share the same key values. UpdateIsPoint joins the steps: cut the date, find the row, then
' create it or set its rating flag.
Imports ZenvaNex.Collections.Hash
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace VisitIPList
    Public Class VisitIPList : Inherits DataBase : Implements IVisitIPList
#Region "IVisitIPList 成员"


        ''' <summary>
        ''' A fresh GUID for each new record; ExistByUserNameAndDate overwrites it with the stored
        ''' ID when a match is found.
        ''' </summary>
        Dim _ID As Guid = Guid.NewGuid
        ''' <summary>
        ''' Holds the full current time until CreateInstance or UpdateIsPoint cuts it to the day.
        ''' </summary>
        Dim _CreationDate As Date = Date.Now
        Dim _IPAddress As String
        Dim _UserName As String
        Dim _IsPoint As Boolean
        Dim _IsTreadOrPeak As Boolean
        Dim _IsPlayer As Boolean
        Dim _MediaID As Integer
        Dim _IsHd As Boolean

        ''' <summary>
        ''' Each setter reports its DataAttribute index to Updated; indices 0 to 8 must stay unique
        ''' and in step with Columns.
        ''' </summary>
        <ZenvaNex.ComponentModel.Edit(True, "ID"), DataAttribute(0, DataType.Num)> _
        Public Property ID() As Guid Implements IVisitIPList.ID
            Get
                Return _ID
            End Get
            Set(ByVal value As Guid)
                _ID = value
                MyBase.Updated(0)
            End Set
        End Property

        <DataAttribute(1, DataType.Num), ZenvaNex.ComponentModel.Edit(True, "创建时间")> _
        Public Property CreationDate() As Date Implements IVisitIPList.CreationDate
            Get
                Return _CreationDate
            End Get
            Set(ByVal value As Date)
                _CreationDate = value
                MyBase.Updated(1)
            End Set
        End Property

        <ZenvaNex.ComponentModel.Edit(True, "IP"), DataAttribute(2, DataType.Str)> _
        Public Property IPAddress() As String Implements IVisitIPList.IPAddress
            Get
                Return _IPAddress
            End Get
            Set(ByVal value As String)
                _IPAddress = value
                MyBase.Updated(2)
            End Set
        End Property

        <ZenvaNex.ComponentModel.Edit(True, "用户名"), DataAttribute(3, DataType.Str)> _
        Public Property UserName() As String Implements IVisitIPList.UserName
            Get
                Return _UserName
            End Get
            Set(ByVal value As String)
                _UserName = value
                MyBase.Updated(3)
            End Set
        End Property

        <ZenvaNex.ComponentModel.Edit(True, "是否播放"), DataAttribute(4, DataType.Str)> _
        Public Property IsPlayer() As Boolean Implements IVisitIPList.IsPlayer
            Get
                Return _IsPlayer
            End Get
            Set(ByVal value As Boolean)
                _IsPlayer = value
                MyBase.Updated(4)
            End Set
        End Property

        <ZenvaNex.ComponentModel.Edit(True, "是否评分"), DataAttribute(5, DataType.Str)> _
        Public Property IsPoint() As Boolean Implements IVisitIPList.IsPoint
            Get
                Return _IsPoint
            End Get
            Set(ByVal value As Boolean)
                _IsPoint = value
                MyBase.Updated(5)
            End Set
        End Property

        <DataAttribute(6, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "是否踩或顶")> _
        Public Property IsTreadOrPeak() As Boolean Implements IVisitIPList.IsTreadOrPeak
            Get
                Return _IsTreadOrPeak
            End Get
            Set(ByVal value As Boolean)
                _IsTreadOrPeak = value
                MyBase.Updated(6)
            End Set
        End Property
        <DataAttribute(7, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "是否高清")> _
        Public Property IsHD() As Boolean Implements IVisitIPList.IsHD
            Get
                Return _IsHd
            End Get
            Set(ByVal value As Boolean)
                _IsHd = value
                MyBase.Updated(7)
            End Set
        End Property

        <DataAttribute(8, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "视频ID")> _
        Public Property MediaID() As Integer Implements IVisitIPList.MediaID
            Get
                Return _MediaID
            End Get
            Set(ByVal value As Integer)
                _MediaID = value
                MyBase.Updated(8)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Equals the count of DataAttribute indices, 0 through 8.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 9
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_VisteIPList"
            End Get
        End Property

    End Class

    Public Class VisitIPLists : Inherits InstancesBase
        Dim visits As VisitIPList
        ''' <summary>
        ''' Formatting a Date with this pattern and assigning the string back to a Date drops the
        ''' time of day, e.g. 15:30 on some day becomes 00:00 of that day.
        ''' </summary>
        Const dateFormat As String = "yyyy-MM-dd"
        ''' <summary>
        ''' Lazily created; UpdateIsPoint reads the visits field directly after
        ''' ExistByUserNameAndDate has stored its record here.
        ''' </summary>
        Public Overrides Property Data() As IData
            Get
                If visits Is Nothing Then visits = New VisitIPList
                Return visits
            End Get
            Set(ByVal value As IData)
                visits = value
            End Set
        End Property
        Public Msg As String
        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "")
            BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        ''' <summary>
        ''' 创建IP记录
        ''' </summary>
        ''' <param name="idata"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateInstance(ByVal idata As IData) As Boolean
            ' Works on the passed record rather than Data, and changes the caller's CreationDate
            ' in place.
            Dim obj As VisitIPList = idata
            obj.CreationDate = obj.CreationDate.ToString(dateFormat)
            ' Success means the insert reported at least one affected row.
            Dim result As Boolean = sqlOp.Insert(idata) > 0
            Return result
        End Function

        ''' <summary>
        ''' 用用户名和时间查找ID
        ''' </summary>
        ''' <param name="idata"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExistByUserNameAndDate(ByRef idata As IVisitIPList) As Boolean
            Dim id As String = GetIDByUserNameAndDate(idata)
            ' An empty ID means no stored row matched the five lookup values.
            If Not String.IsNullOrEmpty(id) Then
                ' Copying the stored ID in lets SelectSingleInstance find that row; the record
                ' then becomes Data, so visits refers to it afterwards.
                idata.ID = New Guid(id)
                Me.Data = idata
                Return SelectSingleInstance()
            End If
            Return False
        End Function

        ''' <summary>
        ''' 用用户名和时间查找ID
        ''' </summary>
        ''' <param name="idata"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetIDByUserNameAndDate(ByVal idata As IVisitIPList) As String
            Dim sqlWhereArr As New ArrayList
            ' Compared as stored, so callers must cut CreationDate to the day first, as
            ' UpdateIsPoint does; a full timestamp would not match a stored midnight.
            Dim param As New SqlWhereParam("CreationDate", idata.CreationDate)
            sqlWhereArr.Add(param)
            param = New SqlWhereParam("Username", idata.UserName, SqlWhereType.Equel, LogicType.AND)
            sqlWhereArr.Add(param)
            param = New SqlWhereParam("IPAddress", idata.IPAddress, SqlWhereType.Equel, LogicType.AND)
            sqlWhereArr.Add(param)
            param = New SqlWhereParam("MediaID", idata.MediaID, SqlWhereType.Equel, LogicType.AND)
            sqlWhereArr.Add(param)
            param = New SqlWhereParam("IsHD", idata.IsHD, SqlWhereType.Equel, LogicType.AND)
            sqlWhereArr.Add(param)
            ' Returns the ID column of the matching row as text.
            Return ScalarFieldValue(sqlWhereArr, "ID").ToString
        End Function
        ''' <summary>
        ''' 评分
        ''' </summary>
        ''' <param name="idata"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function UpdateIsPoint(ByVal idata As IVisitIPList) As String
            ' Cut to the day before the lookup so it matches stored rows, and so the insert below
            ' keeps the same day.
            idata.CreationDate = idata.CreationDate.ToString(dateFormat)
            If Not ExistByUserNameAndDate(idata) Then
                ' This is the first action of the day, so the new row is created already marked as
                ' rated; the Boolean result comes back as the text True or False.
                idata.IsPoint = True
                Return CreateInstance(idata)
            End If
            ' visits is the record that ExistByUserNameAndDate placed in Data.
            With visits
                ' Only one rating per user, IP, media, HD flag and day: a second attempt returns
                ' the already-rated message and changes nothing.
                If .IsPoint Then
                    Return "您已经对此视频打过分了!"
                End If
                .IsPoint = True
                ' Saves the row with its rating flag set; callers receive True, or False if the
                ' update fails.
                If UpdateInstance(True) Then
                    Return True
                End If
            End With

            Return False
        End Function

    End Class
End Namespace
