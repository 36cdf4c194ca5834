' Part of the small NVelocity replacement (see Api.vb): the parser and renderer of the template
' language subset.
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports NVelocity.Context

Namespace NVelocity

    Friend MustInherit Class Node
        Public MustOverride Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
    End Class

    Friend Class TextNode
        Inherits Node
        Public Text As String
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            w.Write(Text)
        End Sub
    End Class

    ''' <summary>$a, $a.b, $a.M(args): rendered as its value, or as written when it has none.</summary>
    Friend Class RefNode
        Inherits Node
        Public Root As String
        Public Source As String
        Public Parts As New List(Of KeyValuePair(Of String, List(Of Expr)))
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            Dim v = Eval(ctx)
            If v Is Nothing Then
                w.Write(Source)
            Else
                w.Write(v.ToString)
            End If
        End Sub
        Public Function Eval(ByVal ctx As IContext) As Object
            Dim v = ctx.Get(Root)
            For Each p In Parts
                If v Is Nothing Then Return Nothing
                If p.Value Is Nothing Then
                    v = Introspector.GetMember(v, p.Key)
                Else
                    v = Introspector.Invoke(v, p.Key, p.Value.Select(Function(e) e.Eval(ctx)).ToArray)
                End If
            Next
            Return v
        End Function
    End Class

    Friend Class SetNode
        Inherits Node
        Public Name As String
        Public Value As Expr
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            ' As in Velocity, a null right-hand side leaves the variable as it was.
            Dim v = Value.Eval(ctx)
            If v IsNot Nothing Then ctx.Put(Name, v)
        End Sub
    End Class

    Friend Class IfNode
        Inherits Node
        Public Condition As Expr
        Public Body As List(Of Node)
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            If Expr.IsTrue(Condition.Eval(ctx)) Then RenderAll(Body, ctx, w)
        End Sub
        Public Shared Sub RenderAll(ByVal nodes As List(Of Node), ByVal ctx As IContext, ByVal w As TextWriter)
            For Each n In nodes
                n.Render(ctx, w)
            Next
        End Sub
    End Class

    ''' <summary>#foreach($x in list): any IEnumerable (a DataTable's Rows, an array...).</summary>
    Friend Class ForeachNode
        Inherits Node
        Public Name As String
        Public Items As Expr
        Public Body As List(Of Node)
        ''' <summary>
        ''' No loop counter is set for the body in this stub, unlike Velocity's #foreach, which puts
        ''' one ($velocityCount) in the context.
        ''' </summary>
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            Dim values = TryCast(Items.Eval(ctx), IEnumerable)
            If values Is Nothing OrElse TypeOf values Is String Then Return
            Dim oldItem = ctx.Get(Name)
            For Each item In values
                ctx.Put(Name, item)
                IfNode.RenderAll(Body, ctx, w)
            Next
            ctx.Put(Name, oldItem)
        End Sub
    End Class

    Friend MustInherit Class Expr
        Public MustOverride Function Eval(ByVal ctx As IContext) As Object
        Public Shared Function IsTrue(ByVal v As Object) As Boolean
            If v Is Nothing Then Return False
            If TypeOf v Is Boolean Then Return CBool(v)
            Return True
        End Function
        ''' <summary>A number, or a string that reads as one; Nothing otherwise.</summary>
        Public Shared Function ToNumber(ByVal v As Object) As Decimal?
            If v Is Nothing OrElse TypeOf v Is Boolean OrElse TypeOf v Is DBNull Then Return Nothing
            If TypeOf v Is String Then
                Dim d As Decimal
                If Decimal.TryParse(v, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, d) Then Return d
                Return Nothing
            End If
            If TypeOf v Is IConvertible AndAlso Not TypeOf v Is DateTime AndAlso Not TypeOf v Is Char Then Return Convert.ToDecimal(v)
            Return Nothing
        End Function
    End Class

    Friend Class ConstExpr
        Inherits Expr
        Public Value As Object
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Return Value
        End Function
    End Class

    Friend Class RefExpr
        Inherits Expr
        Public Ref As RefNode
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Return Ref.Eval(ctx)
        End Function
    End Class

    Friend Class BinaryExpr
        Inherits Expr
        Public Op As String
        Public Left, Right As Expr
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Dim a = Left.Eval(ctx), b = Right.Eval(ctx)
            Select Case Op
                Case "==" : Return AreEqual(a, b)
                Case "!=" : Return Not AreEqual(a, b)
                Case "<", ">", "<=", ">="
                    Dim c = Compare(a, b)
                    If Not c.HasValue Then Return False
                    Select Case Op
                        Case "<" : Return c < 0
                        Case ">" : Return c > 0
                        Case "<=" : Return c <= 0
                        Case Else : Return c >= 0
                    End Select
            End Select
            Return Arith(Op, a, b)
        End Function
        Private Shared Function AreEqual(ByVal a As Object, ByVal b As Object) As Boolean
            If a Is Nothing OrElse b Is Nothing Then Return a Is b
            Dim c = Compare(a, b)
            If c.HasValue Then Return c = 0
            Return a.ToString = b.ToString
        End Function
        Private Shared Function Compare(ByVal a As Object, ByVal b As Object) As Integer?
            If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.CompareOrdinal(a, b)
            Dim x = ToNumber(a), y = ToNumber(b)
            If x.HasValue AndAlso y.HasValue Then Return x.Value.CompareTo(y.Value)
            Return Nothing
        End Function
        ''' <summary>+ and - of two whole numbers; Nothing when either is no number.</summary>
        Private Shared Function Arith(ByVal op As String, ByVal a As Object, ByVal b As Object) As Object
            Dim x = ToNumber(a), y = ToNumber(b)
            If Not x.HasValue OrElse Not y.HasValue Then Return Nothing
            Return CInt(If(op = "+", x + y, x - y))
        End Function
    End Class


    ''' <summary>Reads a template into nodes.</summary>
    Friend Class Parser
        Private ReadOnly s As String
        Private p As Integer
        Public Sub New(ByVal text As String)
            s = text
        End Sub
        Public Function ParseAll() As List(Of Node)
            Dim stopped As String = Nothing
            Dim nodes = ParseBlock(stopped)
            If stopped IsNot Nothing Then Throw New Exception("#" & stopped & " without a matching block at " & p)
            Return nodes
        End Function

        ''' <summary>Reads nodes up to the end or to #end, whose name goes back in stopWord.</summary>
        Private Function ParseBlock(ByRef stopWord As String) As List(Of Node)
            Dim nodes As New List(Of Node)
            Dim text As New StringBuilder
            Dim flush = Sub()
                            If text.Length > 0 Then nodes.Add(New TextNode With {.Text = text.ToString}) : text.Clear()
                        End Sub
            stopWord = Nothing
            While p < s.Length
                Dim c = s(p)
                If c = "$"c Then
                    Dim r = TryReference()
                    If r IsNot Nothing Then
                        flush()
                        nodes.Add(r)
                        Continue While
                    End If
                ElseIf c = "#"c Then
                    Dim start = p
                    Dim name = DirectiveName()
                    ' Only end, if, foreach and set are known. Any other word (else, elseif,
                    ' macro, parse) and the ## and #* comments fall back to p = start and are
                    ' written out as text. Velocity runs those directives and drops those
                    ' comments.
                    Select Case name
                        Case "end"
                            flush()
                            stopWord = name
                            EatLineEnd()
                            Return nodes
                        Case "if"
                            flush()
                            nodes.Add(ParseIf())
                            Continue While
                        Case "foreach"
                            flush()
                            Open()
                            Dim v = ReadVarName()
                            SkipWs()
                            If Not At("in") Then Throw Fail("'in' expected")
                            p += 2
                            Dim n As New ForeachNode With {.Name = v, .Items = ParseExpr()}
                            Close()
                            EatLineEnd()
                            Dim sw As String = Nothing
                            n.Body = ParseBlock(sw)
                            If sw <> "end" Then Throw Fail("#end expected")
                            nodes.Add(n)
                            Continue While
                        Case "set"
                            flush()
                            Open()
                            Dim v = ReadVarName()
                            SkipWs()
                            If Not At("=") Then Throw Fail("'=' expected")
                            p += 1
                            nodes.Add(New SetNode With {.Name = v, .Value = ParseExpr()})
                            Close()
                            EatLineEnd()
                            Continue While
                    End Select
                    p = start
                End If
                text.Append(c)
                p += 1
            End While
            flush()
            Return nodes
        End Function

        Private Function ParseIf() As IfNode
            Dim n As New IfNode
            Open()
            n.Condition = ParseExpr()
            Close()
            EatLineEnd()
            Dim sw As String = Nothing
            n.Body = ParseBlock(sw)
            If sw <> "end" Then Throw Fail("#end expected")
            Return n
        End Function

        ' --- directives ---
        Private Function DirectiveName() As String
            p += 1
            Dim st = p
            While p < s.Length AndAlso Char.IsLetter(s(p))
                p += 1
            End While
            Return s.Substring(st, p - st)
        End Function
        Private Sub Open()
            SkipWs()
            If Not At("(") Then Throw Fail("'(' expected")
            p += 1
        End Sub
        Private Sub Close()
            SkipWs()
            If Not At(")") Then Throw Fail("')' expected")
            p += 1
        End Sub
        ''' <summary>As Velocity does, a directive that ends its line takes that line break with it.</summary>
        Private Sub EatLineEnd()
            Dim q = p
            While q < s.Length AndAlso (s(q) = " "c OrElse s(q) = ControlChars.Tab OrElse s(q) = ControlChars.Cr)
                q += 1
            End While
            If q < s.Length AndAlso s(q) = ControlChars.Lf Then p = q + 1
        End Sub
        Private Function ReadVarName() As String
            SkipWs()
            If Not At("$") Then Throw Fail("'$' expected")
            p += 1
            Dim name = Ident()
            If name = "" Then Throw Fail("name expected")
            Return name
        End Function

        ' --- references ---
        Private Function TryReference() As RefNode
            Dim start = p
            p += 1
            Dim r As New RefNode
            ' Only the plain $name form is read here. Velocity's quiet $!name and formal ${name}
            ' find no name after the $, so they come out as literal text, unlike Velocity, which
            ' renders them (a null $!name as nothing).
            r.Root = Ident()
            If r.Root = "" Then p = start : Return Nothing
            While At(".") AndAlso p + 1 < s.Length AndAlso IsIdentStart(s(p + 1))
                p += 1
                Dim name = Ident()
                Dim args As List(Of Expr) = Nothing
                If At("(") Then
                    p += 1
                    args = New List(Of Expr)
                    SkipWs()
                    If Not At(")") Then
                        Do
                            args.Add(ParseExpr())
                            SkipWs()
                            If At(",") Then p += 1 Else Exit Do
                        Loop
                    End If
                    Close()
                End If
                r.Parts.Add(New KeyValuePair(Of String, List(Of Expr))(name, args))
            End While
            r.Source = s.Substring(start, p - start)
            Return r
        End Function
        Private Shared Function IsIdentStart(ByVal c As Char) As Boolean
            Return Char.IsLetter(c) OrElse c = "_"c
        End Function
        Private Function Ident() As String
            Dim st = p
            If p < s.Length AndAlso IsIdentStart(s(p)) Then
                p += 1
                While p < s.Length AndAlso (Char.IsLetterOrDigit(s(p)) OrElse s(p) = "_"c)
                    p += 1
                End While
            End If
            Return s.Substring(st, p - st)
        End Function

        ' --- expressions: comparisons, + and -, references, whole numbers, true and false ---
        Private Function ParseExpr() As Expr
            Dim l = ParseAdd()
            For Each op In {"==", "!=", "<=", ">=", "<", ">"}
                If TakeOp(op) Then Return New BinaryExpr With {.Op = op, .Left = l, .Right = ParseAdd()}
            Next
            Return l
        End Function
        ''' <summary>
        ''' Velocity also has *, / and %. Here they end the expression, so inside a directive they
        ''' give a parse error.
        ''' </summary>
        Private Function ParseAdd() As Expr
            Dim l = ParsePrimary()
            Do
                Dim op = If(TakeOp("+"), "+", If(TakeOp("-"), "-", Nothing))
                If op Is Nothing Then Return l
                l = New BinaryExpr With {.Op = op, .Left = l, .Right = ParsePrimary()}
            Loop
        End Function
        ''' <summary>
        ''' Unlike Velocity, there are no string literals, negative numbers, decimals, lists or
        ''' [a..b] ranges. For example, -1 or "x" reach the Fail below, and 1.5 stops after 1 so the
        ''' directive's Close fails.
        ''' </summary>
        Private Function ParsePrimary() As Expr
            SkipWs()
            If p >= s.Length Then Throw Fail("value expected")
            Dim c = s(p)
            If c = "$"c Then
                Dim r = TryReference()
                If r Is Nothing Then Throw Fail("reference expected")
                Return New RefExpr With {.Ref = r}
            ElseIf Char.IsDigit(c) Then
                Dim st = p
                While p < s.Length AndAlso Char.IsDigit(s(p))
                    p += 1
                End While
                Return New ConstExpr With {.Value = Integer.Parse(s.Substring(st, p - st))}
            End If
            Dim w = Ident()
            Select Case w
                Case "true" : Return New ConstExpr With {.Value = True}
                Case "false" : Return New ConstExpr With {.Value = False}
            End Select
            Throw Fail("value expected")
        End Function

        Private Function TakeOp(ByVal op As String) As Boolean
            SkipWs()
            If Not At(op) Then Return False
            ' "<" must not take the first character of "<=".
            If op.Length = 1 AndAlso p + 1 < s.Length AndAlso s(p + 1) = "="c AndAlso "<>".Contains(op) Then Return False
            p += op.Length
            Return True
        End Function
        Private Function At(ByVal t As String) As Boolean
            Return String.CompareOrdinal(s, p, t, 0, t.Length) = 0
        End Function
        Private Sub SkipWs()
            While p < s.Length AndAlso Char.IsWhiteSpace(s(p))
                p += 1
            End While
        End Sub
        ''' <summary>
        ''' A parse error is a plain Exception in this stub, where Velocity throws its own
        ''' ParseErrorException.
        ''' </summary>
        Private Function Fail(ByVal msg As String) As Exception
            Dim line = s.Substring(0, Math.Min(p, s.Length)).Count(Function(ch) ch = ControlChars.Lf) + 1
            Return New Exception("Template parse error, line " & line & ": " & msg)
        End Function
    End Class
End Namespace
