' Records that one user visited another's space, keeping host, visitor and visit time in
' DT_Passport_VisitList. Visit is the three-column record. Visits.CreateInstance first looks up
' the current Data record; if one is found, it writes the caller's visit time back and updates,
' otherwise it inserts a new row.
Imports ZenvaNex.Collections.Hash
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports System

Namespace Visit
    Public Class Visit : Inherits DataBase : Implements IVisit
#Region "IVisit 成员"


        Dim _HostName As String
        Private _VisitorName As String
        Private _VisitTime As Date

        ''' <summary>
        ''' Each setter reports its DataAttribute index to Updated; keep the two in step when
        ''' reordering properties.
        ''' </summary>
        <DataAttribute(0, DataType.Num), ZenvaNex.ComponentModel.Edit(True, "主人用户名")> _
        Public Property HostName() As String Implements IVisit.HostName
            Get
                Return _HostName
            End Get
            Set(ByVal value As String)
                _HostName = value
                MyBase.Updated(0)
            End Set
        End Property

        <DataAttribute(1, DataType.Num), ZenvaNex.ComponentModel.Edit(True, "访问者用户名")> _
        Public Property VisitorName() As String Implements IVisit.VisitorName
            Get
                Return _VisitorName
            End Get
            Set(ByVal value As String)
                _VisitorName = value
                MyBase.Updated(1)
            End Set
        End Property

        <DataAttribute(2, DataType.Str), ZenvaNex.ComponentModel.Edit(True, "访问时间")> _
        Public Property VisitTime() As Date Implements IVisit.VisitTime
            Get
                Return _VisitTime
            End Get
            Set(ByVal value As Date)
                _VisitTime = value
                MyBase.Updated(2)
            End Set
        End Property

#End Region

        ''' <summary>
        ''' Matches the three DataAttribute indices, 0 to 2.
        ''' </summary>
        Public Overrides ReadOnly Property Columns() As Integer
            Get
                Return 3
            End Get
        End Property

        Public Overrides ReadOnly Property TableName() As String
            Get
                Return "DT_Passport_VisitList"
            End Get
        End Property

    End Class

    Public Class Visits : Inherits InstancesBase
        Dim visitData As Visit
        ''' <summary>
        ''' Lazily created; assigning any IData that is not a Visit fails the conversion at run
        ''' time.
        ''' </summary>
        Public Overrides Property Data() As IData
            Get

                If visitData Is Nothing Then visitData = New Visit
                Return visitData

            End Get
            Set(ByVal value As IData)
                visitData = value
            End Set
        End Property

        Public Overrides Sub WriteLog(ByVal idate As IData, ByVal type As LogType, Optional ByVal where As String = "")
            BLL.Log.Provider.Logs.Write(idate, type, where)
        End Sub

        Public Function CreateInstance() As Boolean
            Dim visitObj As Visit = Data
            ' Copied before the lookup because Data is read again afterwards, and the caller's
            ' time must be the one written back.
            Dim time As Date = visitObj.VisitTime
            If SelectSingleInstance() Then
                visitObj = Data
                ' This check runs only when a stored record was found; the insert path below does
                ' not test for empty names.
                If String.IsNullOrEmpty(visitObj.VisitorName) Or String.IsNullOrEmpty(visitObj.HostName) Then
                    Return False
                End If
                visitObj.VisitTime = time
                Data = visitObj
                Return UpdateInstance(True)
            End If


            ' No stored record matched, so the current Data is inserted as a new row.
            Return MyBase.CreateInstance()
        End Function
    End Class
End Namespace
