' Writes audit log records for data changes made by the other services. Write with a where
' condition records a batch entry naming the table and condition. Without one, it lists the
' record's key or identity fields, plus the changed fields for updates. Each message is stamped
' with the current request's user name, placed in Data and stored through CreateInstance.
Imports Zenvanex.DAL
Imports Zenvanex.DAL.ComponentModel
Imports ZenvaNex.ComponentModel
Imports System.Web

Namespace Log
    Public Class Logs
        Inherits Zenvanex.DAL.InstancesBase

        ''' <summary>
        ''' Backing field for Data, created empty on first read. Each Write call replaces it with
        ''' the new entry.
        ''' </summary>
        Private log As Log
        Public Overrides Property Data() As Zenvanex.DAL.IData
            Get
                If log Is Nothing Then
                    log = New Log
                End If
                Return log
            End Get
            Set(ByVal value As Zenvanex.DAL.IData)
                log = value
            End Set
        End Property

        ''' <summary>
        ''' Deliberately empty, so log records passed through this hook are not logged again.
        ''' </summary>
        Public Overrides Sub WriteLog(ByVal idate As Zenvanex.DAL.IData, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")
        End Sub

        Public Sub Write(ByVal obj As Object, ByVal type As Zenvanex.DAL.LogType, Optional ByVal where As String = "")
            ' A non-empty where goes to the batch overload, with the arguments reordered.
            If where <> "" Then
                Write(obj, where, type)
            Else
                Dim descovery As String = ""
                Dim log As Log = New Log
                Select Case type
                    Case DAL.LogType.Add
                        descovery = "新增 { "
                        Dim itemdate As IData = obj
                        ' A Nothing record ends the call without writing a log. A non-Nothing
                        ' object that is not IData throws on the conversion above.
                        If itemdate Is Nothing Then Return
                        Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(obj, True)
                        For Each prop As System.ComponentModel.PropertyDescriptor In props
                            Dim editAttr As EditAttribute = ZenvaNex.PropertyDescriptor.EditAttribute(prop)
                            Dim dataAttr As DataAttribute = prop.DataAttribute()
                            Dim lableStr As String = editAttr.PropertyName
                            ' Properties whose EditAttribute PropertyName is empty are left out of
                            ' every message.
                            If lableStr = "" Then Continue For
                            ' For Add, only key or identity fields are listed, using `Or`, so both
                            ' tests run.
                            If dataAttr.FieldType = DataType.Key Or dataAttr.FieldType = DataType.Identity Then
                                If prop.GetValue(obj) IsNot Nothing Then
                                    descovery &= lableStr & " : " & prop.GetValue(obj).ToString & " , "
                                End If
                            End If
                        Next
                    Case DAL.LogType.Update
                        descovery = "更新 { "
                        Dim itemdate As IData = obj
                        If itemdate Is Nothing Then Return
                        Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(obj, True)
                        For Each prop As System.ComponentModel.PropertyDescriptor In props
                            Dim editAttr As EditAttribute = ZenvaNex.PropertyDescriptor.EditAttribute(prop)
                            Dim dataAttr As DataAttribute = prop.DataAttribute()
                            Dim lableStr As String = editAttr.PropertyName
                            If lableStr = "" Then Continue For
                            If dataAttr.FieldType = DataType.Key Or dataAttr.FieldType = DataType.Identity Then
                                If prop.GetValue(obj) IsNot Nothing Then
                                    descovery &= lableStr & " : " & prop.GetValue(obj).ToString & " , "
                                End If
                            Else
                                ' Non-key fields appear in an update message only if their setter
                                ' marked them through Updated with this index.
                                If itemdate.UpdatedFields(dataAttr.Index) = DataUpdatedType.Updated Then
                                    If prop.GetValue(obj) IsNot Nothing Then
                                        descovery &= lableStr & " : " & prop.GetValue(obj).ToString & " , "
                                    End If
                                End If
                            End If

                        Next
                    Case DAL.LogType.Delete
                        descovery = "删除 { "
                        Dim itemdate As IData = obj
                        If itemdate Is Nothing Then Return
                        Dim props As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(obj, True)
                        For Each prop As System.ComponentModel.PropertyDescriptor In props
                            Dim editAttr As EditAttribute = ZenvaNex.PropertyDescriptor.EditAttribute(prop)
                            Dim dataAttr As DataAttribute = prop.DataAttribute()

                            Dim lableStr As String = editAttr.PropertyName
                            If lableStr = "" Then Continue For
                            If dataAttr.FieldType = DataType.Key Or dataAttr.FieldType = DataType.Identity Then

                                If prop.GetValue(obj) IsNot Nothing Then
                                    descovery &= lableStr & " : " & prop.GetValue(obj).ToString & " , "
                                End If
                            End If
                        Next
                End Select
                ' Removes the trailing ", ". Example: "新增 { L : V , " becomes "新增 { L : V " and
                ' then "新增 { L : V }". With no listed fields, "新增 { " becomes "新增 }". A type
                ' matching none of the cases leaves the string empty, and this Substring throws.
                descovery = descovery.Substring(0, descovery.Length - 2)
                descovery &= "}"
                ' HttpContext.Current is Nothing outside a web request, so this line throws there.
                log.UserName = HttpContext.Current.User.Identity.Name
                log.Message = descovery
                ' The entry is stored by making it Data and calling CreateInstance, so Data on
                ' this shared instance changes with each call.
                Me.Data = log
                Me.CreateInstance()
            End If

        End Sub

        ''' <summary>
        ''' Records a bulk operation by table and condition instead of listing fields.
        ''' </summary>
        Public Sub Write(ByVal obj As Object, ByVal where As String, ByVal type As Zenvanex.DAL.LogType)
            Dim log As Log = New Log
            Dim descovery As String
            Select Case type
                Case DAL.LogType.Add
                    descovery = "批量新增 { "
                Case DAL.LogType.Update
                    descovery = "批量更新 { "
                Case DAL.LogType.Delete
                    descovery = "批量删除 { "
            End Select
            ' obj must be IData, or DirectCast throws. If type is none of the three cases, the
            ' prefix is Nothing, and & treats it as empty.
            descovery &= "表名称 : " & DirectCast(obj, DAL.IData).TableName & " 条件 : " & where & " } "
            log.UserName = HttpContext.Current.User.Identity.Name
            log.Message = descovery
            Me.Data = log
            Me.CreateInstance()
        End Sub

    End Class

    ''' <summary>
    ''' Singleton provider for the log service and new log objects, registered under the "BLL" and
    ''' "Log" keys.
    ''' </summary>
    Public Class Provider
        Inherits ZenvaNex.Activator.ProviderBase
        Private Shared _Instance As Provider = New Provider
        Private Sub New()
            MyBase.New("BLL", "Log")
        End Sub

        Public Shared ReadOnly Property Logs() As Logs
            Get
                Return _Instance.GetInstance(Of Logs)("Logs")
            End Get
        End Property

        ''' <summary>
        ''' New log objects come from ProviderBase under the name "Log", not from New.
        ''' </summary>
        Public Shared Function NewLog() As ILog
            Return _Instance.NewInstance(Of Log)("Log")
        End Function

    End Class
End Namespace
