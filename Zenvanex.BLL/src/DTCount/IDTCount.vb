' Declares one row of daily site statistics: counts of logins, registrations, media, comments and
' plays, keyed by a GUID and the day covered.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace DTCount
    Public Interface IDTCount

#Region "DTCount 成员"


        Property ID() As System.Guid

        Property LoginCount() As Integer

        Property RegisterCount() As Integer

        Property MediaCount() As Integer

        Property CommentCount() As Integer


        Property TodayDate() As System.DateTime

        Property PlayCount As Integer

#End Region

    End Interface


End Namespace
