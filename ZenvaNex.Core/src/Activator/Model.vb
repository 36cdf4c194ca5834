' Turns short assembly, model and class names into live objects by composing fully qualified type
' names and resolving them through reflection. The Activator class builds "ZenvaNex."-prefixed
' names and returns Nothing on any failure. ProviderBase keeps one assembly and model pair and
' creates that pair's "Provider" object at construction for InvokeMethod. It also caches per-class
' instances in its inherited name/object collection: GetInstance calls NewInstance on a cache miss
' and leaves the provider prefix set for the object's life. The ComponentModel attributes carry
' edit, web-editor and XML markers, with value equality and default detection.
#Region "Imports"

Imports System.Reflection
Imports System.Xml
Imports System.Xml.Schema
Imports System.ComponentModel

#End Region

Namespace Activator

''' <summary>
''' Builds provider objects from names that follow the fixed
''' "ZenvaNex.&lt;assembly&gt;[.&lt;model&gt;].&lt;class&gt;" layout and loads the type from the
''' assembly "ZenvaNex.&lt;assembly&gt;".
''' </summary>
Public Class Activator
    ''' <summary>
    ''' Private, so the class can't be instantiated and callers go through the shared
    ''' CreateInstance.
    ''' </summary>
    Private Sub New()
    End Sub
    '动态加载类
    Public Shared Function CreateInstance(ByVal assemblyName As String, ByVal modelType As String, ByVal classType As String) As Object
        Dim ctypeFull As String = ""
        Dim [ctype] As String = ""

        ' An empty modelType drops the middle segment. For example, ("Data", "User", "Provider")
        ' gives "ZenvaNex.Data.User.Provider" and ("Data", "", "Provider") gives
        ' "ZenvaNex.Data.Provider".
        [ctype] = "ZenvaNex." + assemblyName + IIf(modelType <> "", "." + modelType, "") + "." + classType

        ' The prefix is added only after the type name is built; adding it earlier would give
        ' "ZenvaNex.ZenvaNex.Data..." as the type name.
        assemblyName = "ZenvaNex." + assemblyName

        ' The type name and the assembly must both be given, or GetType searches only the calling
        ' assembly and mscorlib. For example, "ZenvaNex.Data.User.Provider, ZenvaNex.Data".
        ctypeFull = [ctype] + ", " + assemblyName

        Try

            ' With throwOnError False an unknown type gives Nothing instead of an exception, and
            ' the True argument makes the type-name match case-insensitive.
            Dim t As Type = System.Type.GetType(ctypeFull, False, True)

            ' Needs a public parameterless constructor; a Nothing type from the line above makes
            ' this throw, and the Catch turns that into a Nothing result.
            Dim obj As Object = System.Activator.CreateInstance(t)

            Return obj

        Catch e As Exception

            ' A missing type and a throwing constructor both end here as Nothing, so callers must
            ' check the result.
            Return Nothing

        End Try
    End Function
End Class

#Region "ProviderBase"
''' <summary>
''' Acts as a keyed cache: the inherited collection stores each created object under its full type
''' string, and GetInstance fills it under a lock on this instance.
''' </summary>
Public MustInherit Class ProviderBase
    Inherits Specialized.NameObjectCollectionBase

#Region "属性"

    Private _ModelName As String
    Private _AssemblyName As String
    ''' <summary>
    ''' The "Provider" object made in the constructor; only InvokeMethod reads it, and only for its
    ''' runtime type.
    ''' </summary>
    Private _Object As Object
    ''' <summary>
    ''' Prefix that replaces "ZenvaNex" in NewInstance and GetInstance; empty means the Activator
    ''' class builds the name.
    ''' </summary>
    Private _Provider As String

#End Region

#Region "构造方法"

    Public Sub New(ByVal assemblyName As String, ByVal model As String)
        _ModelName = model
        _AssemblyName = assemblyName

        '默认为空
        _Provider = String.Empty

        ' Created eagerly; it stays Nothing when "ZenvaNex.<assembly>[.<model>].Provider" can't be
        ' loaded, because CreateInstance swallows the error.
        _Object = ZenvaNex.Activator.Activator.CreateInstance(_AssemblyName, _ModelName, "Provider")
    End Sub

#End Region

#Region "自定属性"
    ''' <summary>
    ''' Set it before the first GetInstance call to choose another prefix; GetInstance fills it in
    ''' only while it is empty.
    ''' </summary>
    Public Property Provider() As String
        Set(ByVal value As String)
            _Provider = value
        End Set
        Get
            Return _Provider
        End Get
    End Property

    Public ReadOnly Property ModelName() As String
        Get
            Return Me._ModelName
        End Get
    End Property
    Public ReadOnly Property AssemblyName() As Object
        Get
            Return Me._AssemblyName
        End Get
    End Property
    Public ReadOnly Property DataType() As String
        Get
            ' Read from AppSettings on every access, and Nothing when the "DataType" key is
            ' absent.
            Return System.Configuration.ConfigurationManager.AppSettings("DataType")
        End Get
    End Property

#End Region

#Region "创建具体实例"

    ''' <summary>
    ''' The Object result is converted to T on return, so an object of an unrelated type fails at
    ''' that conversion.
    ''' </summary>
    Public Function NewInstance(Of T)(ByVal className As String) As T
        If (String.IsNullOrEmpty(_Provider)) Then

            ' Activator here resolves to the class above rather than System.Activator, so a
            ' missing type gives Nothing instead of an exception.
            Return Activator.CreateInstance(_AssemblyName, _ModelName, className)

        Else
            ' The provider replaces "ZenvaNex" as the prefix of both type and assembly. For
            ' example, provider "Ext" with ("Data", "User", "Order") gives "Ext.Data.User.Order,
            ' Ext.Data".
            Dim CTypeFull As String = String.Format("{0}.{1}{2}.{3}, {0}.{1}", _Provider, _AssemblyName, IIf(_ModelName <> "", "." + _ModelName, ""), className)

            ' This branch has no Catch: for an unknown type GetType returns Nothing, and
            ' System.Activator.CreateInstance throws to the caller.
            Return System.Activator.CreateInstance(System.Type.GetType(CTypeFull, False, True))
        End If
    End Function

    ''' <summary>
    ''' Returns one shared instance per class name for each ProviderBase, created on first request.
    ''' For example, with no provider, ("Data", "User") and "Order" are cached under
    ''' "Zenvanex.Data.User.Order , Zenvanex.Data".
    ''' </summary>
    Public Function GetInstance(Of T)(ByVal className As String) As T
        Dim CTypeFull As String = ""


        If (String.IsNullOrEmpty(_Provider)) Then
            ' After this, NewInstance below and every later call take the explicit-provider branch
            ' with "Zenvanex" as the prefix, so the first call and later ones use the same key.
            _Provider = "Zenvanex"
        End If
        ' This string is only a cache key and never reaches GetType; it has a space before the
        ' comma that NewInstance's type string lacks.
        CTypeFull = String.Format("{0}.{1}{2}.{3} , {0}.{1}", _Provider, _AssemblyName, IIf(_ModelName <> "", "." + _ModelName, ""), className)

        ' A Nothing result is stored as is, and BaseGet still reports Nothing for it, so the next
        ' call creates again.
        ' One request at a time: the first requests after a start (a frameset's frames) come together.
        SyncLock Me
            If Me.BaseGet(CTypeFull) Is Nothing Then
                ' NewInstance runs inside the lock, so two threads asking for the same class don't
                ' both construct it.
                Me.BaseAdd(CTypeFull, NewInstance(Of T)(className))
            End If
        End SyncLock

        Return Me.BaseGet(CTypeFull)

    End Function

#End Region

    ''' <summary>
    ''' Finds the member on _Object's runtime type but invokes it on target, so target may be
    ''' another instance of that type, or Nothing with BindingFlags.Static. The default binder
    ''' applies because the binder argument is Nothing. The constructor must have created _Object.
    ''' </summary>
    Public Function InvokeMethod(ByVal name As String, ByVal flags As System.Reflection.BindingFlags, ByVal target As Object, ByVal args() As Object) As Object
        Dim objType As Type = Me._Object.GetType()

        Return objType.InvokeMember(name, flags, Nothing, target, args)
    End Function

End Class
#End Region

End Namespace

Namespace ComponentModel
''' <summary>
''' 编辑属性
''' </summary>
<AttributeUsage(AttributeTargets.All, AllowMultiple:=False, Inherited:=True)> _
Public Class EditAttribute
    Inherits Attribute

    Private _Editable As Boolean
    Private _ListEditable As Boolean
    Private _PropertyName As String
    Private _ReadOnly As Boolean
    Private _TagType As EditTagType
    ''' <summary>
    ''' True when the constructor got every argument at its default value; IsDefaultAttribute reads
    ''' it.
    ''' </summary>
    Private _isDefault As Boolean

    Public Shared ReadOnly [No] As New EditAttribute(False)
    Public Shared ReadOnly [Yes] As New EditAttribute(True)
    ''' <summary>
    ''' Declared after [No] so the shared initializers, which run in order, make Default the same
    ''' instance as No; placed before it, Default would be Nothing.
    ''' </summary>
    Public Shared ReadOnly [Default] As EditAttribute = [No]

    Public Sub New(ByVal able As Boolean, Optional ByVal name As String = "", Optional ByVal list As Boolean = False, Optional ByVal tag As EditTagType = EditTagType.Normal, Optional ByVal read As Boolean = False)
        _Editable = able
        _ListEditable = list
        _PropertyName = name
        _TagType = tag
        _ReadOnly = read
        ' For example, New EditAttribute(False) gives True, while adding the name "Title" or a tag
        ' other than Normal gives False.
        _isDefault = Not (able OrElse list OrElse name <> "" OrElse _
                          tag <> EditTagType.Normal OrElse read)
    End Sub

    Public ReadOnly Property Editable() As Boolean
        Get
            Return _Editable
        End Get
    End Property

    Public ReadOnly Property ListEditable() As Boolean
        Get
            Return _ListEditable
        End Get
    End Property

    Public ReadOnly Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
    End Property

    Public ReadOnly Property TagType() As EditTagType
        Get
            Return _TagType
        End Get
    End Property

    Public ReadOnly Property [ReadOnly]() As Boolean
        Get
            Return _ReadOnly
        End Get
    End Property

    ''' <summary>
    ''' Value equality over the five public properties; _isDefault is left out because it is
    ''' computed from those same values.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Me) Then
            Return True
        End If
        Dim other As EditAttribute = TryCast(obj, EditAttribute)
        Return ((other IsNot Nothing) AndAlso (other.Editable = Me.Editable) AndAlso _
              (other.ListEditable = Me.ListEditable) AndAlso (other.PropertyName = Me.PropertyName) AndAlso _
              (other.TagType = Me.TagType) AndAlso (other.ReadOnly = Me.ReadOnly))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Mixes the same five values Equals compares, so equal attributes hash alike.
        Return _Editable.GetHashCode() Xor _ListEditable.GetHashCode() Xor _PropertyName.GetHashCode() Xor _
                            _TagType.GetHashCode() Xor _ReadOnly.GetHashCode()
    End Function
    Public Overrides Function IsDefaultAttribute() As Boolean
        ' Both tests pick the same instances here, because Default is New EditAttribute(False) and
        ' _isDefault is true for exactly that set of arguments.
        Return (Me.Equals(EditAttribute.Default) OrElse _isDefault)
    End Function
End Class

''' <summary>
''' AllowMultiple keeps its default of False.
''' </summary>
<AttributeUsage(AttributeTargets.All)> _
Public NotInheritable Class WebEditorAttribute
    Inherits Attribute

    Private _Editable As Boolean
    Private _Attributes As String
    Private _Children As String
    Private _isDefault As Boolean

    ''' <summary>
    ''' These shared fields hold EditAttribute instances, not WebEditorAttribute ones.
    ''' </summary>
    Public Shared ReadOnly [No] As New EditAttribute(False)
    Public Shared ReadOnly [Yes] As New EditAttribute(True)
    Public Shared ReadOnly [Default] As EditAttribute = EditAttribute.No

    Public Sub New(ByVal able As Boolean, Optional ByVal att As String = "", Optional ByVal child As String = "")
        _Editable = able
        _Attributes = att
        _Children = child
        ' True only when able is False and both att and child are empty.
        _isDefault = Not (able OrElse att <> "" OrElse child <> "")
    End Sub

    Public ReadOnly Property Editable() As Boolean
        Get
            Return _Editable
        End Get
    End Property

    Public ReadOnly Property Attributes() As String
        Get
            Return _Attributes
        End Get
    End Property

    Public ReadOnly Property Children() As String
        Get
            Return _Children
        End Get
    End Property
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Me) Then
            Return True
        End If
        Dim other As WebEditorAttribute = TryCast(obj, WebEditorAttribute)
        Return ((other IsNot Nothing) AndAlso (other.Editable = Me.Editable) AndAlso _
                (other.Attributes = Me.Attributes) AndAlso (other.Children = Me.Children))
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes the same three values Equals compares.
        Return _Editable.GetHashCode() Xor _Attributes.GetHashCode() Xor _Children.GetHashCode()
    End Function
    Public Overrides Function IsDefaultAttribute() As Boolean
        ' EditAttribute.Default isn't a WebEditorAttribute, so the TryCast in Equals yields
        ' Nothing and the result rests on _isDefault alone. New WebEditorAttribute(False) gives
        ' True; New WebEditorAttribute(False, "x") gives False.
        Return (Me.Equals(EditAttribute.Default) OrElse _isDefault)

    End Function
End Class

<AttributeUsage(AttributeTargets.Property)> _
Public NotInheritable Class XmlAttribute
    Inherits Attribute

    Private _Xmlable As Boolean
    Private _PropertyType As XmlPropertyType
    Private _PropertyName As String
    Private _isDefault As Boolean
    Private _CData As Boolean

    Public Shared ReadOnly [No] As New XmlAttribute(False)
    Public Shared ReadOnly [Yes] As New XmlAttribute(True)
    ''' <summary>
    ''' Declared after [No] so Default receives that instance rather than Nothing.
    ''' </summary>
    Public Shared ReadOnly [Default] As XmlAttribute = [No]

    Public Sub New(Optional ByVal able As Boolean = False, Optional ByVal type As XmlPropertyType = XmlPropertyType.Tag, Optional ByVal name As String = "", Optional ByVal data As Boolean = False)
        _Xmlable = able
        _PropertyType = type
        _PropertyName = name
        _CData = data
        ' The comparison is against Attribute while the parameter defaults to Tag. So New
        ' XmlAttribute() gets False here, and New XmlAttribute(False, XmlPropertyType.Attribute)
        ' gets True.
        _isDefault = Not (able OrElse type <> XmlPropertyType.Attribute OrElse name <> "" OrElse data)
    End Sub

    Public ReadOnly Property Xmlable() As Boolean
        Get
            Return _Xmlable
        End Get
    End Property

    Public ReadOnly Property PropertyType() As XmlPropertyType
        Get
            Return _PropertyType
        End Get
    End Property

    Public ReadOnly Property PropertyName() As String
        Get
            Return _PropertyName
        End Get
    End Property

    Public ReadOnly Property CData() As Boolean
        Get
            Return _CData
        End Get
    End Property

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If (obj Is Me) Then
            Return True
        End If
        Dim other As XmlAttribute = TryCast(obj, XmlAttribute)
        ' Compares the four constructor values; _isDefault is left out.
        Return ((other IsNot Nothing) AndAlso (other.Xmlable = Me.Xmlable) AndAlso _
                (other.PropertyType = Me.PropertyType) AndAlso (other.PropertyName = Me.PropertyName) AndAlso (other.CData = Me.CData))

    End Function

    Public Overrides Function GetHashCode() As Integer
        Return _Xmlable.GetHashCode() Xor _PropertyType.GetHashCode() Xor _PropertyName.GetHashCode() Xor _CData.GetHashCode()
    End Function

    Public Overrides Function IsDefaultAttribute() As Boolean
        ' New XmlAttribute() equals Default, which is No built with type Tag, so it counts as
        ' default through Equals even though its _isDefault is False.
        Return (Me.Equals(XmlAttribute.Default) OrElse _isDefault)

    End Function
End Class
End Namespace
