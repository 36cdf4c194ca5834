' A small replacement of the NVelocity template engine, which no package registry serves. It has
' only the members 009's Handle_New calls (Velocity.Init/GetTemplate, ExtendedProperties,
' Template.Merge, VelocityContext) and the part of the Velocity template language the project's
' templates use: $var, $a.b, $a.M(args) (arguments: references, whole numbers, true, false),
' #foreach, #if with a comparison (== != < > <= >=), #set with + and -.
Imports System.IO
Imports System.Text

Namespace Commons.Collections
    ''' <summary>Settings for Velocity.Init; a repeated key keeps every value, in order.</summary>
    Public Class ExtendedProperties
        Inherits Hashtable
        Public Sub AddProperty(ByVal key As String, ByVal value As Object)
            If Not ContainsKey(key) Then
                Me(key) = value
            ElseIf TypeOf Me(key) Is ArrayList Then
                CType(Me(key), ArrayList).Add(value)
            Else
                Me(key) = New ArrayList From {Me(key), value}
            End If
        End Sub
        Friend Function GetStrings(ByVal key As String) As List(Of String)
            Dim v = Me(key)
            If v Is Nothing Then Return New List(Of String)
            If TypeOf v Is ArrayList Then Return CType(v, ArrayList).Cast(Of Object).Select(Function(o) o.ToString).ToList
            Return New List(Of String) From {v.ToString}
        End Function
    End Class
End Namespace

Namespace NVelocity.Context
    Public Interface IContext
        Function Put(ByVal key As String, ByVal value As Object) As Object
        Function [Get](ByVal key As String) As Object
        Function Remove(ByVal key As Object) As Object
    End Interface
End Namespace

Namespace NVelocity
    Public Class VelocityContext
        Implements NVelocity.Context.IContext
        Private ReadOnly _values As New Hashtable
        Public Function Put(ByVal key As String, ByVal value As Object) As Object Implements NVelocity.Context.IContext.Put
            Dim old = _values(key)
            _values(key) = value
            Return old
        End Function
        Public Function [Get](ByVal key As String) As Object Implements NVelocity.Context.IContext.Get
            Return _values(key)
        End Function
        Public Function Remove(ByVal key As Object) As Object Implements NVelocity.Context.IContext.Remove
            Dim old = _values(key)
            _values.Remove(key)
            Return old
        End Function
    End Class

    ''' <summary>A parsed template; Merge renders it with the context's values.</summary>
    Public Class Template
        Private ReadOnly _nodes As List(Of Node)
        Public Property Name As String
        Friend Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            _nodes = New Parser(text).ParseAll()
        End Sub
        Public Sub Merge(ByVal context As NVelocity.Context.IContext, ByVal writer As TextWriter)
            For Each n In _nodes
                n.Render(context, writer)
            Next
        End Sub
    End Class
End Namespace

Namespace NVelocity.App
    ''' <summary>The engine: Init takes the file loader paths and encodings, GetTemplate reads and parses a file.</summary>
    Public Class Velocity
        Private Shared _props As New Commons.Collections.ExtendedProperties
        Public Shared Sub Init(ByVal props As Commons.Collections.ExtendedProperties)
            _props = props
        End Sub
        Public Shared Function GetTemplate(ByVal name As String) As NVelocity.Template
            Dim enc = _props.GetStrings("input.encoding")
            Return GetTemplate(name, If(enc.Count > 0, enc(0), "utf-8"))
        End Function
        ''' <summary>Looks for name (e.g. /template/x.html) under each file.resource.loader.path in turn.</summary>
        Public Shared Function GetTemplate(ByVal name As String, ByVal encoding As String) As NVelocity.Template
            Dim rel = name.TrimStart("/"c, "\"c)
            For Each root In _props.GetStrings("file.resource.loader.path")
                Dim file = Path.Combine(root, rel)
                If IO.File.Exists(file) Then
                    Return New NVelocity.Template(name, IO.File.ReadAllText(file, Text.Encoding.GetEncoding(encoding)))
                End If
            Next
            Throw New FileNotFoundException("Unable to find resource '" & name & "'", name)
        End Function
    End Class
End Namespace
