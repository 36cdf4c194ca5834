' Describes media servers stored in DT_Media_Servers and chooses which file server to use. Server
' is one row with a Guid key, a type, a domain and a running flag. Servers keeps one current
' Server as its Data. updateRunning and GetFileServer load a row by its Guid and then update or
' return it. GetServerSrc and the fallback in GetFileServer query for running file servers. Some
' calls go through the shared Provider.Servers instance and others through the current instance,
' and each of these instances keeps the Server it loaded as its Data.
Imports System
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.IO
Imports ZenvaNex.ComponentModel
Imports System.Collections

Namespace Server
    Public Class Server
		Inherits DataBase
		Implements IServer

		''' <summary>
		''' A new Server gets a fresh Guid, so it has a distinct key before it is saved.
		''' </summary>
		Private _ID As Guid = Guid.NewGuid()
        Private _Type As Media.ServerType = Media.ServerType.Web
        Private _Domain As String = String.Empty
		Private _Path As String = String.Empty
		Private _Running As Boolean = False
        Private _LastActiveTime As DateTime = DateTime.Now
		Private _FMSPath As String = String.Empty

		''' <summary>
		''' Seven columns, matching DataAttribute indices 0 to 6.
		''' </summary>
		Public Overrides ReadOnly Property Columns() As Integer
			Get
				Return 7
			End Get
		End Property

		Public Overrides ReadOnly Property TableName() As String
			Get
				Return "DT_Media_Servers"
			End Get
		End Property

		<DataAttribute(0, DataType.Guid)> _
		<EditAttribute(True, "服务器ID", True, EditTagType.Label, False)> _
		Public Property ID() As Guid Implements IServer.ID
			Get
				Return _ID
			End Get
			Set(ByVal value As Guid)
				_ID = value
			End Set
		End Property

		<DataAttribute(1)> _
		<EditAttribute(True, "类型", True, EditTagType.Label, False)> _
		Public Property Type() As Media.ServerType Implements IServer.Type
			Get
				Return _Type
			End Get
			Set(ByVal value As Media.ServerType)
				_Type = value
                Updated(1)
			End Set
		End Property

		<DataAttribute(2)> _
		<EditAttribute(True, "域名", True, EditTagType.Label, False)> _
		Public Property Domain() As String Implements IServer.Domain
            Get
                ' The getter makes the value end with a slash: a stored 'abc' reads as 'abc/', and
                ' the empty default reads as '/'. Only the getter adds the slash; the stored value
                ' stays as it was set.
                If Not _Domain.EndsWith("/") Then
                    Return _Domain + "/"
                Else
                    Return _Domain
                End If
            End Get
            Set(ByVal value As String)
                _Domain = value
                Updated(2)
            End Set
		End Property

        <DataAttribute(3)> _
        <EditAttribute(True, "物理路径", True, EditTagType.Label, False)> _
        Public Property Path() As String Implements IServer.Path
            Get
                Return _Path
            End Get
            Set(ByVal value As String)
                _Path = value
                Updated(3)
            End Set
        End Property

		<DataAttribute(4)> _
		<EditAttribute(True, "运行状态", True, EditTagType.Label, False)> _
		Public Property Running() As Boolean Implements IServer.Running
			Get
				Return _Running
			End Get
			Set(ByVal value As Boolean)
				_Running = value
                Updated(4)
			End Set
		End Property

		<DataAttribute(5)> _
		<EditAttribute(True, "最后运行时间", True, EditTagType.Label, False)> _
		Public Property LastActiveTime() As DateTime Implements IServer.LastActiveTime
			Get
				Return _LastActiveTime
			End Get
			Set(ByVal value As DateTime)
				_LastActiveTime = value
                Updated(5)
			End Set
		End Property

		<DataAttribute(6)> _
		<EditAttribute(True, "FMS路径", True, EditTagType.Label, False)> _
		Public Property FMSPath() As String Implements IServer.FMSPath
			Get
				Return _FMSPath
			End Get
			Set(ByVal value As String)
				_FMSPath = value
                Updated(6)
			End Set
		End Property


    End Class

    Public Class Servers
        Inherits Zenvanex.DAL.InstancesBase


        Private _server As Server


        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If _server Is Nothing Then
                    _server = New Server
                End If
                Return _server
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                _server = CType(value, Server)
            End Set
        End Property



        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")
            Zenvanex.BLL.Log.Provider.Logs.Write(idate, type, where)

        End Sub

		''' <summary>
		''' Loads the server whose Guid text is id, sets its Running flag to run and saves it as
		''' this collection's Data. Returns False when no row is found; otherwise returns the result
		''' of UpdateInstance. New Guid throws FormatException when id is not Guid text.
		''' </summary>
		Public Function updateRunning(ByVal id As String, ByVal Optional run As Boolean = True) As Boolean
			Dim s As Server = Provider.NewServer()
			s.ID = New Guid(id)
			If sqlOp.SelectSingle(s, True) Then
				s.Running = run
				Data = s
				Return UpdateInstance(True)
			End If
			Return False
		End Function

		''' <summary>
		''' Returns the Domain of a running file server, chosen by the ID argument to
		''' ScalarFieldValue, and reads it through the shared Provider.Servers instance.
		''' </summary>
		Public Function GetServerSrc() As String
			Dim al As New ArrayList
			Dim p As New Zenvanex.DAL.SqlWhereParam("Type", ServerType.Files, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.None)
			al.Add(p)
			p = New Zenvanex.DAL.SqlWhereParam("Running", 1, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.And)
			al.Add(p)
			Return Provider.Servers.ScalarFieldValue(al, "Domain", "ID").ToString()
		End Function

		''' <summary>
		''' 查询文件服务器
		''' </summary>
		''' <param name="serverId">指定服务器</param>
		''' <returns>文件服务器</returns>
		Public Function GetFileServer(ByVal serverId As String) As Server
			Dim s As Server = Nothing
			'查询指定服务器
			If Not "" = serverId Then
				s = Provider.NewServer()
				s.ID = New Guid(serverId)
				' This lookup runs on the shared Provider.Servers instance, whose Data is replaced
				' by s.
				Provider.Servers.Data = s
				If Provider.Servers.SelectSingleInstance() Then
					s = Provider.Servers.Data
				Else
					s = Nothing
				End If
			End If

			' The fallback below runs when serverId is empty or names no stored server.
			If Not s Is Nothing Then
				Return s
			End If

			Dim al As New ArrayList
			Dim p As New Zenvanex.DAL.SqlWhereParam("Type", ServerType.Files, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.None)
			al.Add(p)
			p = New Zenvanex.DAL.SqlWhereParam("Running", 1, Zenvanex.DAL.SqlWhereType.Equal, Zenvanex.DAL.LogicType.And)
			al.Add(p)

			' Orders running file servers by LastActiveTime ascending, so the one that has been
			' inactive the longest is chosen. When no ID comes back, the method returns Nothing.
			Dim id As String = Me.ScalarFieldValue(al, "ID", "LastActiveTime ASC").ToString()
			If id = "" Then
				Return Nothing
			End If

			s = Provider.NewServer()
			s.ID = New Guid(id)
			' This time the row is loaded through the current instance, which keeps s as its Data.
			Data = s
			If SelectSingleInstance() = True Then
				Return s
			End If
			Return Nothing
		End Function

    End Class
End Namespace
