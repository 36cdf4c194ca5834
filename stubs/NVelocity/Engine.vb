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

    ''' <summary>$a, ${a}, $!a, $a.b, $a.M(args): rendered as its value, or as written when it has none.</summary>
    Friend Class RefNode
        Inherits Node
        Public Root As String
        Public Quiet As Boolean
        Public Source As String
        Public Parts As New List(Of KeyValuePair(Of String, List(Of Expr)))
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            Dim v = Eval(ctx)
            If v Is Nothing Then
                If Not Quiet Then w.Write(Source)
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
        Public Branches As New List(Of KeyValuePair(Of Expr, List(Of Node)))
        Public ElseBody As List(Of Node)
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            For Each b In Branches
                If Expr.IsTrue(b.Key.Eval(ctx)) Then
                    RenderAll(b.Value, ctx, w)
                    Return
                End If
            Next
            If ElseBody IsNot Nothing Then RenderAll(ElseBody, ctx, w)
        End Sub
        Public Shared Sub RenderAll(ByVal nodes As List(Of Node), ByVal ctx As IContext, ByVal w As TextWriter)
            For Each n In nodes
                n.Render(ctx, w)
            Next
        End Sub
    End Class

    ''' <summary>#foreach($x in list): any IEnumerable (a DataTable's Rows, an array...); $velocityCount counts from 1.</summary>
    Friend Class ForeachNode
        Inherits Node
        Public Name As String
        Public Items As Expr
        Public Body As List(Of Node)
        Public Overrides Sub Render(ByVal ctx As IContext, ByVal w As TextWriter)
            Dim values = TryCast(Items.Eval(ctx), IEnumerable)
            If values Is Nothing OrElse TypeOf values Is String Then Return
            Dim oldItem = ctx.Get(Name), oldCount = ctx.Get("velocityCount")
            Dim i = 0
            For Each item In values
                i += 1
                ctx.Put("velocityCount", i)
                ctx.Put(Name, item)
                IfNode.RenderAll(Body, ctx, w)
            Next
            ctx.Put(Name, oldItem)
            ctx.Put("velocityCount", oldCount)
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

    ''' <summary>A double-quoted string: references inside it are rendered.</summary>
    Friend Class InterpolatedExpr
        Inherits Expr
        Public Nodes As List(Of Node)
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Dim sw As New StringWriter
            IfNode.RenderAll(Nodes, ctx, sw)
            Return sw.ToString
        End Function
    End Class

    Friend Class ListExpr
        Inherits Expr
        Public Items As New List(Of Expr)
        Public RangeTo As Expr
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            If RangeTo IsNot Nothing Then
                Dim a = CLng(Expr.ToNumber(Items(0).Eval(ctx))), b = CLng(Expr.ToNumber(RangeTo.Eval(ctx)))
                Dim r As New ArrayList
                For i = a To b Step If(a <= b, 1, -1)
                    r.Add(CInt(i))
                Next
                Return r
            End If
            Return New ArrayList(Items.Select(Function(e) e.Eval(ctx)).ToArray)
        End Function
    End Class

    Friend Class UnaryExpr
        Inherits Expr
        Public Op As String
        Public Operand As Expr
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Dim v = Operand.Eval(ctx)
            If Op = "!" Then Return Not IsTrue(v)
            Return BinaryExpr.Arith("-", 0, v)
        End Function
    End Class

    Friend Class BinaryExpr
        Inherits Expr
        Public Op As String
        Public Left, Right As Expr
        Public Overrides Function Eval(ByVal ctx As IContext) As Object
            Select Case Op
                Case "&&"
                    Return IsTrue(Left.Eval(ctx)) AndAlso IsTrue(Right.Eval(ctx))
                Case "||"
                    Return IsTrue(Left.Eval(ctx)) OrElse IsTrue(Right.Eval(ctx))
            End Select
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
        Friend Shared Function Arith(ByVal op As String, ByVal a As Object, ByVal b As Object) As Object
            Dim x = ToNumber(a), y = ToNumber(b)
            If Not x.HasValue OrElse Not y.HasValue Then
                If op = "+" AndAlso a IsNot Nothing AndAlso b IsNot Nothing Then Return a.ToString & b.ToString
                Return Nothing
            End If
            Dim whole = IsWhole(a) AndAlso IsWhole(b)
            Dim r As Decimal
            Select Case op
                Case "+" : r = x + y
                Case "-" : r = x - y
                Case "*" : r = x * y
                Case "/"
                    If y = 0 Then Return Nothing
                    r = If(whole, Decimal.Truncate(x / y), x / y)
                Case "%"
                    If y = 0 Then Return Nothing
                    r = x Mod y
            End Select
            If whole AndAlso r >= Integer.MinValue AndAlso r <= Integer.MaxValue Then Return CInt(r)
            If whole Then Return CLng(r)
            Return CDbl(r)
        End Function
        Private Shared Function IsWhole(ByVal v As Object) As Boolean
            If TypeOf v Is Double OrElse TypeOf v Is Single OrElse TypeOf v Is Decimal Then Return False
            If TypeOf v Is String Then Return Not v.ToString.Contains(".")
            Return True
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

        ''' <summary>Reads nodes up to the end or to #end/#else/#elseif, whose name goes back in stopWord.</summary>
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
                    If At("##") Then
                        Dim e = s.IndexOf(ControlChars.Lf, p)
                        p = If(e < 0, s.Length, e + 1)
                        Continue While
                    ElseIf At("#*") Then
                        Dim e = s.IndexOf("*#", p + 2)
                        p = If(e < 0, s.Length, e + 2)
                        Continue While
                    End If
                    Dim start = p
                    Dim name = DirectiveName()
                    Select Case name
                        Case "end", "else", "elseif"
                            flush()
                            stopWord = name
                            If name <> "elseif" Then EatLineEnd()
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
            Dim word = "if"
            Do
                If word = "else" Then
                    Dim sw As String = Nothing
                    n.ElseBody = ParseBlock(sw)
                    If sw <> "end" Then Throw Fail("#end expected")
                    Return n
                End If
                Open()
                Dim cond = ParseExpr()
                Close()
                EatLineEnd()
                Dim body = ParseBlock(word)
                n.Branches.Add(New KeyValuePair(Of Expr, List(Of Node))(cond, body))
                If word = "end" Then Return n
                If word Is Nothing Then Throw Fail("#end expected")
            Loop
        End Function

        ' --- directives ---
        Private Function DirectiveName() As String
            p += 1
            Dim braced = At("{")
            If braced Then p += 1
            Dim st = p
            While p < s.Length AndAlso Char.IsLetter(s(p))
                p += 1
            End While
            Dim name = s.Substring(st, p - st)
            If braced Then
                If Not At("}") Then Return ""
                p += 1
            End If
            Return name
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
            If At("!") Then p += 1
            Dim braced = At("{")
            If braced Then p += 1
            Dim name = Ident()
            If name = "" Then Throw Fail("name expected")
            If braced Then p += 1
            Return name
        End Function

        ' --- references ---
        Private Function TryReference() As RefNode
            Dim start = p
            p += 1
            Dim r As New RefNode
            If At("!") Then r.Quiet = True : p += 1
            Dim braced = At("{")
            If braced Then p += 1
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
            If braced Then
                If Not At("}") Then p = start : Return Nothing
                p += 1
            End If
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

        ' --- expressions: || && ! comparisons + - * / % ---
        Private Function ParseExpr() As Expr
            Dim l = ParseAnd()
            While TakeOp("||")
                l = New BinaryExpr With {.Op = "||", .Left = l, .Right = ParseAnd()}
            End While
            Return l
        End Function
        Private Function ParseAnd() As Expr
            Dim l = ParseNot()
            While TakeOp("&&")
                l = New BinaryExpr With {.Op = "&&", .Left = l, .Right = ParseNot()}
            End While
            Return l
        End Function
        Private Function ParseNot() As Expr
            SkipWs()
            If At("!") AndAlso Not At("!=") Then
                p += 1
                Return New UnaryExpr With {.Op = "!", .Operand = ParseNot()}
            End If
            Dim l = ParseAdd()
            For Each op In {"==", "!=", "<=", ">=", "<", ">"}
                If TakeOp(op) Then Return New BinaryExpr With {.Op = op, .Left = l, .Right = ParseAdd()}
            Next
            Return l
        End Function
        Private Function ParseAdd() As Expr
            Dim l = ParseMul()
            Do
                Dim op = If(TakeOp("+"), "+", If(TakeOp("-"), "-", Nothing))
                If op Is Nothing Then Return l
                l = New BinaryExpr With {.Op = op, .Left = l, .Right = ParseMul()}
            Loop
        End Function
        Private Function ParseMul() As Expr
            Dim l = ParseUnary()
            Do
                Dim op = If(TakeOp("*"), "*", If(TakeOp("/"), "/", If(TakeOp("%"), "%", Nothing)))
                If op Is Nothing Then Return l
                l = New BinaryExpr With {.Op = op, .Left = l, .Right = ParseUnary()}
            Loop
        End Function
        Private Function ParseUnary() As Expr
            SkipWs()
            If At("-") Then
                p += 1
                Return New UnaryExpr With {.Op = "-", .Operand = ParseUnary()}
            End If
            Return ParsePrimary()
        End Function
        Private Function ParsePrimary() As Expr
            SkipWs()
            If p >= s.Length Then Throw Fail("value expected")
            Dim c = s(p)
            If c = "("c Then
                p += 1
                Dim e = ParseExpr()
                Close()
                Return e
            ElseIf c = "$"c Then
                Dim r = TryReference()
                If r Is Nothing Then Throw Fail("reference expected")
                Return New RefExpr With {.Ref = r}
            ElseIf c = """"c OrElse c = "'"c Then
                Dim e = s.IndexOf(c, p + 1)
                If e < 0 Then Throw Fail("unclosed string")
                Dim str = s.Substring(p + 1, e - p - 1)
                p = e + 1
                If c = "'"c Then Return New ConstExpr With {.Value = str}
                Return New InterpolatedExpr With {.Nodes = New Parser(str).ParseAll()}
            ElseIf Char.IsDigit(c) Then
                Dim st = p
                While p < s.Length AndAlso Char.IsDigit(s(p))
                    p += 1
                End While
                If At(".") AndAlso p + 1 < s.Length AndAlso Char.IsDigit(s(p + 1)) Then
                    p += 1
                    While p < s.Length AndAlso Char.IsDigit(s(p))
                        p += 1
                    End While
                    Return New ConstExpr With {.Value = Double.Parse(s.Substring(st, p - st), Globalization.CultureInfo.InvariantCulture)}
                End If
                Dim n = Long.Parse(s.Substring(st, p - st))
                Return New ConstExpr With {.Value = If(n <= Integer.MaxValue, CObj(CInt(n)), n)}
            ElseIf c = "["c Then
                p += 1
                Dim l As New ListExpr
                SkipWs()
                If Not At("]") Then
                    l.Items.Add(ParseExpr())
                    SkipWs()
                    If At("..") Then
                        p += 2
                        l.RangeTo = ParseExpr()
                    Else
                        While TakeOp(",")
                            l.Items.Add(ParseExpr())
                        End While
                    End If
                    SkipWs()
                End If
                If Not At("]") Then Throw Fail("']' expected")
                p += 1
                Return l
            End If
            Dim w = Ident()
            Select Case w
                Case "true" : Return New ConstExpr With {.Value = True}
                Case "false" : Return New ConstExpr With {.Value = False}
                Case "null" : Return New ConstExpr With {.Value = Nothing}
            End Select
            Throw Fail("value expected")
        End Function

        Private Function TakeOp(ByVal op As String) As Boolean
            SkipWs()
            If Not At(op) Then Return False
            ' "<" must not take the first character of "<=", nor "!" of "!=".
            If op.Length = 1 AndAlso p + 1 < s.Length AndAlso s(p + 1) = "="c AndAlso "<>!=".Contains(op) Then Return False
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
        Private Function Fail(ByVal msg As String) As Exception
            Dim line = s.Substring(0, Math.Min(p, s.Length)).Count(Function(ch) ch = ControlChars.Lf) + 1
            Return New Exception("Template parse error, line " & line & ": " & msg)
        End Function
    End Class
End Namespace
