' Part of the small NVelocity replacement (see Api.vb): how $a.b and $a.M(args) reach .NET objects.
Imports System.Reflection

Namespace NVelocity
    Friend Class Introspector
        Private Const Flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.FlattenHierarchy Or BindingFlags.IgnoreCase

        ''' <summary>$a.b: a dictionary key, a property or field (Shared ones too), else get_Item(String) as on a DataRow.</summary>
        Public Shared Function GetMember(ByVal target As Object, ByVal name As String) As Object
            Dim d = TryCast(target, IDictionary)
            If d IsNot Nothing AndAlso d.Contains(name) Then Return d(name)
            Dim t = target.GetType
            Dim prop = t.GetProperties(Flags).Where(Function(x) x.GetIndexParameters.Length = 0 AndAlso String.Equals(x.Name, name, StringComparison.OrdinalIgnoreCase)).OrderBy(Function(x) If(x.Name = name, 0, 1)).FirstOrDefault
            If prop IsNot Nothing Then Return prop.GetValue(If(prop.GetGetMethod.IsStatic, Nothing, target), Nothing)
            Dim field = t.GetField(name, Flags)
            If field IsNot Nothing Then Return field.GetValue(If(field.IsStatic, Nothing, target))
            Dim getter = t.GetMethod("get_Item", New Type() {GetType(String)})
            If getter IsNot Nothing Then Return Unwrap(Function() getter.Invoke(target, New Object() {name}))
            Return Nothing
        End Function

        ''' <summary>$a.M(args): the first method of that name whose parameters take the arguments (Optional ones filled in).</summary>
        Public Shared Function Invoke(ByVal target As Object, ByVal name As String, ByVal args As Object()) As Object
            Dim methods = target.GetType.GetMethods(Flags).Where(Function(m) String.Equals(m.Name, name, StringComparison.OrdinalIgnoreCase)).OrderBy(Function(m) If(m.Name = name, 0, 1)).ThenBy(Function(m) m.GetParameters.Length)
            For Each m In methods
                Dim ps = m.GetParameters
                If ps.Length < args.Length OrElse ps.Skip(args.Length).Any(Function(x) Not x.IsOptional) Then Continue For
                Dim values(ps.Length - 1) As Object
                Dim ok = True
                For i = 0 To ps.Length - 1
                    If i >= args.Length Then
                        values(i) = ps(i).DefaultValue
                    ElseIf Not TryConvert(args(i), ps(i).ParameterType, values(i)) Then
                        ok = False
                        Exit For
                    End If
                Next
                If ok Then Return Unwrap(Function() m.Invoke(If(m.IsStatic, Nothing, target), values))
            Next
            Return Nothing
        End Function

        Private Shared Function TryConvert(ByVal v As Object, ByVal type As Type, ByRef result As Object) As Boolean
            If type.IsByRef Then type = type.GetElementType
            If v Is Nothing Then
                result = Nothing
                Return Not type.IsValueType
            End If
            If type.IsInstanceOfType(v) Then result = v : Return True
            If type Is GetType(String) Then result = v.ToString : Return True
            Try
                If type.IsEnum Then
                    result = If(TypeOf v Is String, [Enum].Parse(type, v, True), [Enum].ToObject(type, v))
                ElseIf TypeOf v Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(type) Then
                    result = Convert.ChangeType(v, type, Globalization.CultureInfo.InvariantCulture)
                Else
                    Return False
                End If
                Return True
            Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException OrElse TypeOf ex Is ArgumentException
                Return False
            End Try
        End Function

        Private Shared Function Unwrap(ByVal call_ As Func(Of Object)) As Object
            Try
                Return call_()
            Catch ex As TargetInvocationException
                Throw ex.InnerException
            End Try
        End Function
    End Class
End Namespace
