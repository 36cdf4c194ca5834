' Looks up media ad records through the InstancesBase query helpers and their current Data record.
' Data creates a fresh record from Provider the first time it is read. getAllMediAda,
' getMediaAdaByid and GetAdsByName each assign their record to Data before they call
' SelectAllInstance or SelectSingleInstance, so calls on one service object replace each other's
' current record. Name lookups first fetch only the ID with ScalarFieldValue and then load the
' full record by that ID. Log writes are passed to the Log provider.
Imports Zenvanex.DAL
Imports System.Data
Imports Zenvanex.BLL.Log

Namespace MediaAds
    Public Class MediaAdsService
        Inherits InstancesBase
        Private DT_mediaAds As MediaAds
        Public Overrides Property Data() As IData
            Get
                If DT_mediaAds Is Nothing Then DT_mediaAds = Provider.NewMediaAds
                Return DT_mediaAds
            End Get
            Set(ByVal value As IData)
                DT_mediaAds = value
            End Set
        End Property

        Public Function getAllMediAda(ByVal media As IData) As DataTable
            Data = media
            Return SelectAllInstance()
        End Function

        Public Function getMediaAdaByid(ByRef media As IData) As Boolean
            Data = media
            Return SelectSingleInstance()
        End Function

        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")

            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub


        ''' <summary>
        ''' Counts rows whose Name equals name, and adds an And condition ID &lt;&gt; rejectID when
        ''' rejectID is given. Passing a record's own ID lets an edit keep that record's current
        ''' name, because then only other rows with the same name make the result True.
        ''' </summary>
        Public Function ExistByName(ByVal name As String, Optional ByVal rejectID As String = "") As Boolean

            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam

            sqlWhere = New SqlWhereParam("Name", name, SqlWhereType.Equals, LogicType.None)
            sqlWhereList.Add(sqlWhere)

            If Not ZenvaNex.String.IsNullOrEmpty(rejectID) Then

                sqlWhere = New SqlWhereParam("ID", rejectID, SqlWhereType.NotEquals, LogicType.And)
                sqlWhereList.Add(sqlWhere)

            End If

            Return GetCount(sqlWhereList) > 0
        End Function


        ''' <summary>
        ''' 获取默认广告
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetDefaultAds() As IMediaAds
            Return GetAdsByName("默认广告")
        End Function

        ''' <summary>
        ''' 获取暂停广告
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSuspendAds() As IMediaAds
            Return GetAdsByName("暂停广告")
        End Function

        ''' <summary>
        ''' 获取结束广告
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetOverAds() As IMediaAds
            Return GetAdsByName("结束广告")
        End Function

        ''' <summary>
        ''' Returns Nothing when no row has that name, or when loading by the found ID fails. A
        ''' successful load leaves the record in Data as well as returning it. The ID text must
        ''' parse as a Guid, or New Guid throws.
        ''' </summary>
        Public Function GetAdsByName(ByVal name As String) As IMediaAds
            Dim ad As MediaAds
            Dim sqlWhereList As New ArrayList
            Dim sqlWhere As SqlWhereParam

            sqlWhere = New SqlWhereParam("Name", name, SqlWhereType.Equals)
            sqlWhereList.Add(sqlWhere)

            Dim adid As String
            adid = ScalarFieldValue(sqlWhereList, "ID", "").ToString
            ad = Provider.NewMediaAds
            If Not String.IsNullOrEmpty(adid) Then

                ad.ID = New Guid(adid)
                Data = ad
                If SelectSingleInstance() Then
                    Return ad

                End If
            End If
            Return Nothing


        End Function

    End Class

End Namespace
