Namespace Expression

    ''' <summary>
    ''' Computes the formulas written in the formula dialogs, such as "=SUM([a],[b])*0.01".
    ''' A formula may start with "="; variables stand in [ ]; the functions are those the dialogs
    ''' list, written NAME(arg, ...), case-insensitive; a bracketed name followed by "(" is a
    ''' function ("[MOD](7,3)"), not a variable. Operators: + - * / ( ) and unary minus.
    ''' Evaluate binds values(i) to the i-th variable occurrence, in the order GetVariables returns.
    ''' Numbers come back as Double, the text functions give a String. On an error both calls
    ''' return Nothing and ErrorMessage tells why; every call resets ErrorMessage.
    ''' </summary>
    Public Class ExpressionParser

        ''' <summary>
        ''' Holds the message of the exception caught by the last GetVariables or Evaluate call.
        ''' </summary>
        Private m_strErrorMessage As String = ""

        ' The aggregate functions take any number of arguments and expand list values.
        Private Shared ReadOnly AggregateNames As String() = {"SUM", "AVERAGE", "MAX", "MIN", "PRODUCT"}

        ' Least and most argument count of each function; -1 = any number.
        Private Shared ReadOnly FunctionArgs As New Dictionary(Of String, Integer())(StringComparer.OrdinalIgnoreCase) From {
            {"ABS", {1, 1}}, {"ACOS", {1, 1}}, {"ASIN", {1, 1}}, {"ATAN", {1, 1}}, {"COS", {1, 1}},
            {"SIN", {1, 1}}, {"TAN", {1, 1}}, {"EXP", {1, 1}}, {"LN", {1, 1}}, {"SQRT", {1, 1}},
            {"LOG", {1, 2}}, {"LOG10", {1, 1}}, {"INT", {1, 1}}, {"FLOOR", {1, 1}}, {"ROUND", {1, 2}},
            {"DEGREE", {1, 1}}, {"RADIANS", {1, 1}}, {"FACT", {1, 1}}, {"INV", {1, 1}},
            {"SQUARE", {1, 1}}, {"POWER", {2, 2}}, {"PI", {0, 0}}, {"MOD", {2, 2}},
            {"SUM", {1, -1}}, {"AVERAGE", {1, -1}}, {"MAX", {1, -1}}, {"MIN", {1, -1}}, {"PRODUCT", {1, -1}},
            {"CHAR", {1, 1}}, {"DATE", {3, 3}}, {"NOW", {0, 0}}, {"LEFT", {1, 2}}, {"LEN", {1, 1}},
            {"LOWER", {1, 1}}, {"UPPER", {1, 1}}, {"SUBSTRING", {2, 3}}, {"RTRIM", {1, 1}}}

        ''' <summary>Why the last call failed; "" when it succeeded.</summary>
        Public ReadOnly Property ErrorMessage() As String
            Get
                Return m_strErrorMessage
            End Get
        End Property

        ''' <summary>
        ''' The names in [ ] of a formula, one per occurrence, left to right, duplicates kept.
        ''' A blank formula gives an empty list; a malformed one gives Nothing.
        ''' </summary>
        Public Function GetVariables(ByVal formula As String) As ArrayList
            m_strErrorMessage = ""
            Dim variables As New ArrayList
            Try
                ' The reader adds each variable it meets to the list while parsing; Call is needed
                ' because VB cannot use a New expression on its own as a statement.
                Call New FormulaReader(formula, variables).ReadFormula()
                Return variables
            Catch ex As Exception
                m_strErrorMessage = ex.Message
                ' Returns Nothing rather than a partial list: any variables read before the error
                ' are dropped.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The value of a formula; values(i) is the value of the i-th variable occurrence.
        ''' Nothing, DBNull and "" count as 0; a text "5,0,3" (a trailing comma ends the list) is a
        ''' list that the aggregate functions expand. Maths errors give Infinity or NaN as Double
        ''' arithmetic does, so a formula checked with every variable = 1 is not refused for a
        ''' division by zero.
        ''' </summary>
        Public Function Evaluate(ByVal formula As String, ByVal values As ArrayList) As Object
            m_strErrorMessage = ""
            Try
                ' The variable list is thrown away here; each node's Index comes from the same
                ' left-to-right count that fills GetVariables' list, which is why values(i) lines
                ' up with it.
                Dim root As Node = New FormulaReader(formula, New ArrayList).ReadFormula()
                ' A blank formula, or just "=", is an error here, although GetVariables accepts it
                ' with an empty list.
                If root Is Nothing Then Throw New FormatException("公式为空")
                Dim result As Object = Eval(root, values)
                ' A text result that reads as a number comes back as a Double: a formula "[a]"
                ' bound to "12" gives 12.0, while UPPER("ab") stays "AB" and a list text such as
                ' "5,0,3" is returned as that text.
                If TypeOf result Is String AndAlso Not IsNumber(CStr(result)) Then Return result
                Return ToNumber(result)
            Catch ex As Exception
                m_strErrorMessage = ex.Message
                ' Exceptions with an empty message get a fixed text, so ErrorMessage is not blank
                ' after a failure.
                If m_strErrorMessage = "" Then m_strErrorMessage = "公式计算出错"
                Return Nothing
            End Try
        End Function

#Region "Parsing"

        Private Enum NodeKind
            Literal
            Variable
            Negate
            Binary
            FunctionCall
        End Enum

        ''' <summary>
        ''' One node class serves every kind; Kind says which of Name, Value, Index and Args are
        ''' filled.
        ''' </summary>
        Private Class Node
            Public Kind As NodeKind
            Public Name As String       ' operator, function name or variable name
            Public Value As Object      ' literal value
            ''' <summary>
            ''' The node's place among the variable occurrences, counted from 0, which picks its
            ''' entry in Evaluate's values.
            ''' </summary>
            Public Index As Integer     ' variable occurrence number
            Public Args As New List(Of Node)
        End Class

        ''' <summary>Recursive descent over the formula text; collects the variables it meets.</summary>
        Private Class FormulaReader
            Private ReadOnly m_strText As String
            Private ReadOnly m_alVariables As ArrayList
            Private m_intPos As Integer

            Public Sub New(ByVal formula As String, ByVal variables As ArrayList)
                ' Nothing reads as blank; the text is trimmed before the "=" check, so " =1"
                ' works, and only one leading "=" is removed.
                m_strText = If(formula, "").Trim()
                If m_strText.StartsWith("=") Then m_strText = m_strText.Substring(1)
                m_alVariables = variables
            End Sub

            ''' <summary>The whole formula as a tree; Nothing when it is blank.</summary>
            Public Function ReadFormula() As Node
                SkipBlanks()
                ' A blank formula gives Nothing instead of an error; Evaluate turns that into its
                ' own error.
                If m_intPos >= m_strText.Length Then Return Nothing
                Dim result As Node = ReadSum()
                SkipBlanks()
                ' Anything left after a complete sum is an error at that character, for example
                ' the second number in "1 2" or a stray ")".
                If m_intPos < m_strText.Length Then Throw Unexpected()
                Return result
            End Function

            ''' <summary>
            ''' + and - have the lowest precedence and group to the left, because each new operand
            ''' wraps the tree built so far: "8-3-2" is (8-3)-2 = 3.
            ''' </summary>
            Private Function ReadSum() As Node
                Dim result As Node = ReadProduct()
                While Peek() = "+"c OrElse Peek() = "-"c
                    Dim op As Char = NextChar()
                    result = Binary(op, result, ReadProduct())
                End While
                Return result
            End Function

            ''' <summary>
            ''' * and / bind tighter than + and -: "1+2*3" is 1+(2*3) = 7, and "8/4/2" is (8/4)/2 =
            ''' 1.
            ''' </summary>
            Private Function ReadProduct() As Node
                Dim result As Node = ReadUnary()
                While Peek() = "*"c OrElse Peek() = "/"c
                    Dim op As Char = NextChar()
                    result = Binary(op, result, ReadUnary())
                End While
                Return result
            End Function

            ''' <summary>
            ''' Unary signs bind tighter than * and /: "-2*3" is (-2)*3. "--2" nests two Negate
            ''' nodes and gives 2, and a unary "+" adds no node.
            ''' </summary>
            Private Function ReadUnary() As Node
                If Peek() = "-"c Then
                    NextChar()
                    Dim n As New Node With {.Kind = NodeKind.Negate}
                    n.Args.Add(ReadUnary())
                    Return n
                ElseIf Peek() = "+"c Then
                    NextChar()
                    Return ReadUnary()
                End If
                Return ReadPrimary()
            End Function

            Private Function ReadPrimary() As Node
                Dim c As Char = Peek()
                If c = "("c Then
                    NextChar()
                    Dim inner As Node = ReadSum()
                    Expect(")"c)
                    Return inner
                ElseIf Char.IsDigit(c) OrElse c = "."c Then
                    Return ReadNumber()
                ElseIf c = """"c Then
                    ' A string literal has no escapes: it runs to the next double quote, so it
                    ' cannot contain a quote itself.
                    Dim endPos As Integer = m_strText.IndexOf(""""c, m_intPos + 1)
                    If endPos < 0 Then Throw New FormatException("公式语法错误：引号不匹配")
                    Dim lit As New Node With {.Kind = NodeKind.Literal, .Value = m_strText.Substring(m_intPos + 1, endPos - m_intPos - 1)}
                    m_intPos = endPos + 1
                    Return lit
                ElseIf c = "["c Then
                    Dim endPos As Integer = m_strText.IndexOf("]"c, m_intPos + 1)
                    Dim nextOpen As Integer = m_strText.IndexOf("["c, m_intPos + 1)
                    ' A "[" before the next "]" means an unclosed or nested bracket; "[a[b]" is
                    ' refused, not read as a name.
                    If endPos < 0 OrElse (nextOpen >= 0 AndAlso nextOpen < endPos) Then
                        Throw New FormatException("公式语法错误：方括号不匹配")
                    End If
                    Dim name As String = m_strText.Substring(m_intPos + 1, endPos - m_intPos - 1)
                    ' The name is kept exactly as written, including spaces, so "[ a ]" and "[a]"
                    ' are separate entries in the list; a name of only spaces is refused.
                    If name.Trim() = "" Then Throw New FormatException("公式语法错误：变量名为空")
                    m_intPos = endPos + 1
                    ' Peek skips blanks, so "[MOD] (7,3)" is also read as a call, and a call adds
                    ' nothing to the variable list.
                    If Peek() = "("c Then Return ReadCall(name)
                    ' The index is taken before Add, so the first occurrence gets 0; a repeated
                    ' name gets a new index each time.
                    Dim v As New Node With {.Kind = NodeKind.Variable, .Name = name, .Index = m_alVariables.Count}
                    m_alVariables.Add(name)
                    Return v
                ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                    Dim start As Integer = m_intPos
                    While m_intPos < m_strText.Length AndAlso (Char.IsLetterOrDigit(m_strText(m_intPos)) OrElse m_strText(m_intPos) = "_"c)
                        m_intPos += 1
                    End While
                    Dim name As String = m_strText.Substring(start, m_intPos - start)
                    ' A name without brackets can only be a function: "x+1" is refused as an
                    ' unknown name, because variables need [ ].
                    If Peek() <> "("c Then Throw New FormatException("公式语法错误：未知名称 " & name)
                    Return ReadCall(name)
                End If
                Throw Unexpected()
            End Function

            Private Function ReadCall(ByVal name As String) As Node
                Dim limits As Integer() = Nothing
                ' The name is trimmed for the lookup and stored upper-cased, so Eval can compare
                ' it exactly; "[ sum ](1)" becomes SUM.
                If Not FunctionArgs.TryGetValue(name.Trim(), limits) Then
                    Throw New FormatException("未知函数：" & name)
                End If
                Dim n As New Node With {.Kind = NodeKind.FunctionCall, .Name = name.Trim().ToUpperInvariant()}
                Expect("("c)
                ' Empty parentheses give no arguments, which only PI and NOW allow; "SUM()" is
                ' then refused by the count check.
                If Peek() <> ")"c Then
                    n.Args.Add(ReadSum())
                    While Peek() = ","c
                        NextChar()
                        n.Args.Add(ReadSum())
                    End While
                End If
                Expect(")"c)
                ' A most-count of -1 means no upper bound: SUM takes one argument or more, ROUND
                ' one or two, and POWER exactly two.
                If n.Args.Count < limits(0) OrElse (limits(1) >= 0 AndAlso n.Args.Count > limits(1)) Then
                    Throw New FormatException("函数 " & name & " 的参数个数不正确")
                End If
                Return n
            End Function

            Private Function ReadNumber() As Node
                Dim start As Integer = m_intPos
                ' Digits and dots are taken greedily and TryParse decides afterwards; "1.2.3"
                ' fails, and the error points at its first character because the position is
                ' reset.
                While m_intPos < m_strText.Length AndAlso (Char.IsDigit(m_strText(m_intPos)) OrElse m_strText(m_intPos) = "."c)
                    m_intPos += 1
                End While
                ' An exponent may follow, as in "1e5" or "2.5E-3"; "1e" with no digits is taken in
                ' too and then fails TryParse.
                If m_intPos < m_strText.Length AndAlso (m_strText(m_intPos) = "e"c OrElse m_strText(m_intPos) = "E"c) Then
                    m_intPos += 1
                    If m_intPos < m_strText.Length AndAlso (m_strText(m_intPos) = "+"c OrElse m_strText(m_intPos) = "-"c) Then m_intPos += 1
                    While m_intPos < m_strText.Length AndAlso Char.IsDigit(m_strText(m_intPos))
                        m_intPos += 1
                    End While
                End If
                Dim d As Double
                ' The invariant culture makes "." the decimal point whatever the system's number
                ' settings are.
                If Not Double.TryParse(m_strText.Substring(start, m_intPos - start), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then
                    m_intPos = start
                    Throw Unexpected()
                End If
                Return New Node With {.Kind = NodeKind.Literal, .Value = d}
            End Function

            Private Shared Function Binary(ByVal op As Char, ByVal left As Node, ByVal right As Node) As Node
                Dim n As New Node With {.Kind = NodeKind.Binary, .Name = op}
                n.Args.Add(left)
                n.Args.Add(right)
                Return n
            End Function

            Private Sub SkipBlanks()
                While m_intPos < m_strText.Length AndAlso Char.IsWhiteSpace(m_strText(m_intPos))
                    m_intPos += 1
                End While
            End Sub

            ''' <summary>The next non-blank character, or NUL at the end.</summary>
            Private Function Peek() As Char
                SkipBlanks()
                ' NUL marks the end of the text; it matches none of the characters the reader
                ' compares against, so every loop stops there.
                If m_intPos >= m_strText.Length Then Return ChrW(0)
                Return m_strText(m_intPos)
            End Function

            Private Function NextChar() As Char
                Dim c As Char = Peek()
                ' Peek has already skipped blanks, so the step moves past the character it
                ' returned and not past a space.
                m_intPos += 1
                Return c
            End Function

            Private Sub Expect(ByVal c As Char)
                If Peek() <> c Then Throw Unexpected()
                m_intPos += 1
            End Sub

            Private Function Unexpected() As Exception
                If m_intPos >= m_strText.Length Then Return New FormatException("公式语法错误：公式不完整")
                ' The position in the message counts from 1: an error at index 3 reports 第 4 个字符.
                Return New FormatException(String.Format("公式语法错误：第 {0} 个字符 '{1}' 不能出现在此处", m_intPos + 1, m_strText(m_intPos)))
            End Function
        End Class

#End Region

#Region "Evaluation"

        Private Shared Function Eval(ByVal n As Node, ByVal values As ArrayList) As Object
            Select Case n.Kind
                Case NodeKind.Literal
                    Return n.Value
                Case NodeKind.Variable
                    ' Every node is evaluated, because operators and functions evaluate all of
                    ' their operands, so too few values is always an error naming the first
                    ' missing variable; extra values are ignored.
                    If values Is Nothing OrElse n.Index >= values.Count Then
                        Throw New ArgumentException("缺少变量 [" & n.Name & "] 的值")
                    End If
                    ' The raw value is returned and each caller converts it, so a text value
                    ' reaches the text functions unchanged.
                    Return values(n.Index)
                Case NodeKind.Negate
                    Return -ToNumber(Eval(n.Args(0), values))
                Case NodeKind.Binary
                    ' Both sides go through ToNumber, so "+" adds numbers and never joins text:
                    ' values "2" and "3" give 5, and a text that is not a number throws.
                    Dim a As Double = ToNumber(Eval(n.Args(0), values))
                    Dim b As Double = ToNumber(Eval(n.Args(1), values))
                    Select Case n.Name
                        Case "+" : Return a + b
                        Case "-" : Return a - b
                        Case "*" : Return a * b
                        ' "/" is the only other operator the reader builds; division by zero
                        ' follows Double rules and gives Infinity or NaN without an exception.
                        Case Else : Return a / b
                    End Select
                Case Else
                    Return CallFunction(n, values)
            End Select
        End Function

        Private Shared Function CallFunction(ByVal n As Node, ByVal values As ArrayList) As Object
            ' All arguments are evaluated before dispatch, so an error in any argument fails the
            ' call even where the function would not use that argument.
            Dim args As New List(Of Object)
            For Each a As Node In n.Args
                args.Add(Eval(a, values))
            Next

            ' ReadCall stores the name upper-cased, so exact matching against AggregateNames works
            ' for any case the user wrote.
            If Array.IndexOf(AggregateNames, n.Name) >= 0 Then
                Dim items As New List(Of Double)
                For Each a As Object In args
                    items.AddRange(ExpandList(a))
                Next
                Dim result As Double
                Select Case n.Name
                    Case "SUM", "AVERAGE"
                        For Each d As Double In items
                            result += d
                        Next
                        ' Lists are expanded before counting: AVERAGE("5,0,3", 4) sums 5+0+3+4 =
                        ' 12 over 4 items and gives 3.
                        If n.Name = "AVERAGE" Then result = result / items.Count
                    Case "PRODUCT"
                        result = If(items.Count = 0, 0, 1)
                        For Each d As Double In items
                            result *= d
                        Next
                    Case "MAX"
                        ' MAX starts from the most negative finite Double, so MAX("5,0,3", -2)
                        ' gives 5.
                        result = If(items.Count = 0, 0, Double.MinValue)
                        For Each d As Double In items
                            result = Math.Max(result, d)
                        Next
                    Case "MIN"
                        result = If(items.Count = 0, 0, Double.MaxValue)
                        For Each d As Double In items
                            result = Math.Min(result, d)
                        Next
                End Select
                Return result
            End If

            Select Case n.Name
                ' The argument becomes an Integer code point: CHAR(65) gives "A".
                Case "CHAR" : Return ChrW(CInt(ToNumber(args(0)))).ToString()
                ' With one argument, LEFT takes one character: LEFT("abc") gives "a", and
                ' LEFT("abc", 2) gives "ab".
                Case "LEFT" : Return Strings.Left(ToText(args(0)), If(args.Count > 1, CInt(ToNumber(args(1))), 1))
                ' The length comes back as a Double, so it can be used in arithmetic directly.
                Case "LEN" : Return CDbl(ToText(args(0)).Length)
                Case "LOWER" : Return ToText(args(0)).ToLower()
                Case "UPPER" : Return ToText(args(0)).ToUpper()
                ' 1-based start, as the other text functions count like the spreadsheet ones.
                Case "SUBSTRING"
                    ' SUBSTRING("abcdef", 2, 3) gives "bcd"; without a length it runs to the end,
                    ' so SUBSTRING("abcdef", 5) gives "ef".
                    If args.Count > 2 Then Return Mid(ToText(args(0)), CInt(ToNumber(args(1))), CInt(ToNumber(args(2))))
                    Return Mid(ToText(args(0)), CInt(ToNumber(args(1))))
                ' The dialogs name it Rtrim but describe it as removing all spaces except single
                ' spaces between words; the description is what the user is told, so it is followed.
                Case "RTRIM" : Return String.Join(" ", ToText(args(0)).Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
                ' The current time is returned as an OLE Automation date number, the same scale
                ' that DATE and ToNumber use for a DateTime.
                Case "NOW" : Return DateTime.Now.ToOADate()
                Case "PI" : Return Math.PI
            End Select

            ' A missing argument counts as 0; a function that needs an argument always has one by
            ' now, because ReadCall checked the count.
            Dim x As Double = If(args.Count > 0, ToNumber(args(0)), 0)
            Dim y As Double = If(args.Count > 1, ToNumber(args(1)), 0)
            Select Case n.Name
                Case "ABS" : Return Math.Abs(x)
                Case "ACOS" : Return Math.Acos(x)
                Case "ASIN" : Return Math.Asin(x)
                Case "ATAN" : Return Math.Atan(x)
                Case "COS" : Return Math.Cos(x)
                Case "SIN" : Return Math.Sin(x)
                Case "TAN" : Return Math.Tan(x)
                Case "EXP" : Return Math.Exp(x)
                Case "LN" : Return Math.Log(x)
                ' With one argument the base is 10: LOG(100) gives 2, and LOG(8, 2) gives 3.
                Case "LOG" : Return Math.Log(x, If(args.Count > 1, y, 10))
                Case "LOG10" : Return Math.Log10(x)
                Case "SQRT" : Return Math.Sqrt(x)
                ' INT rounds down and FLOOR cuts toward zero: INT(-2.5) gives -3, while
                ' FLOOR(-2.5) gives -2.
                Case "INT" : Return Math.Floor(x)
                Case "FLOOR" : Return Math.Truncate(x)
                ' The digits are truncated and default to 0: ROUND(2.675, 2.9) uses 2 digits and
                ' gives 2.68, and ROUND(2.5) gives 3.
                Case "ROUND" : Return RoundHalfUp(x, CInt(Math.Truncate(y)))
                Case "DEGREE" : Return x * 180 / Math.PI
                Case "RADIANS" : Return x * Math.PI / 180
                Case "INV" : Return 1 / x
                Case "SQUARE" : Return x * x
                Case "POWER" : Return Math.Pow(x, y)
                ' The remainder takes the divisor's sign, as the spreadsheet MOD the dialog describes.
                Case "MOD" : Return x - y * Math.Floor(x / y)
                Case "FACT"
                    ' Only the whole part counts: FACT(4.7) gives 4! = 24, and FACT(0) gives 1.
                    If x < 0 Then Return Double.NaN
                    Dim f As Double = 1
                    ' The loop stops at 171; 171! already overflows a Double to Infinity, so
                    ' larger arguments give the same result without looping further.
                    For i As Integer = 2 To CInt(Math.Min(Math.Truncate(x), 171))
                        f *= i
                    Next
                    Return f
                Case "DATE"
                    ' Months and days are added to January 1 of year x, so parts out of range roll
                    ' over: DATE(y, 13, 1) is January 1 of year y+1, and DATE(y, 1, 0) is the last
                    ' day of year y-1.
                    Return New DateTime(CInt(x), 1, 1).AddMonths(CInt(y) - 1).AddDays(ToNumber(args(2)) - 1).ToOADate()
            End Select
            Throw New FormatException("未知函数：" & n.Name)
        End Function

        ''' <summary>Rounds halves away from zero; through Decimal where it fits, so 2.675 gives 2.68.</summary>
        Private Shared Function RoundHalfUp(ByVal x As Double, ByVal digits As Integer) As Double
            ' The Decimal path covers 0 to 15 digits and |x| below 1e15, where CDec cannot
            ' overflow; other cases scale a Double instead: ROUND(1234, -2) gives 12.34, rounded
            ' to 12, times 100 = 1200.
            If digits >= 0 AndAlso digits <= 15 AndAlso Math.Abs(x) < 1.0E+15 Then
                ' Converting a Double to Decimal keeps 15 significant digits, which removes the
                ' binary error that puts 2.675 just below the half.
                Return CDbl(Math.Round(CDec(x), digits, MidpointRounding.AwayFromZero))
            End If
            Dim factor As Double = Math.Pow(10, digits)
            Return Math.Round(x * factor, MidpointRounding.AwayFromZero) / factor
        End Function

#End Region

#Region "Values"

        Private Shared Function IsNumber(ByVal s As String) As Boolean
            Dim d As Double
            ' Only called on String results; with the Float style, thousands separators are not
            ' accepted, so "1,000" is not a number here.
            Return Double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d)
        End Function

        Private Shared Function IsEmptyValue(ByVal v As Object) As Boolean
            ' Text of only spaces also counts as empty, and so as 0 wherever a number is needed.
            Return v Is Nothing OrElse TypeOf v Is DBNull OrElse (TypeOf v Is String AndAlso CStr(v).Trim() = "")
        End Function

        ''' <summary>
        ''' The numbers of a value: a list text "5,0,3" gives each item (a trailing comma only ends
        ''' the list, an empty item counts as 0); any other value gives itself.
        ''' </summary>
        Private Shared Function ExpandList(ByVal v As Object) As List(Of Double)
            Dim items As New List(Of Double)
            ' Only text containing a comma is a list; "5" and the number 5 both give a single
            ' item.
            If TypeOf v Is String AndAlso CStr(v).Contains(",") Then
                Dim s As String = CStr(v).Trim()
                ' Only one trailing comma is removed: "5,3," gives 5 and 3, but "5,3,," gives 5, 3
                ' and 0.
                If s.EndsWith(",") Then s = s.Substring(0, s.Length - 1)
                For Each item As String In s.Split(","c)
                    ' Each item goes through ToNumber, so "5, ,3" gives 5, 0 and 3, and an item
                    ' that is not a number throws.
                    items.Add(ToNumber(item))
                Next
            Else
                items.Add(ToNumber(v))
            End If
            Return items
        End Function

        ''' <summary>A value as a number: empty counts as 0; a list only where it holds one item.</summary>
        Private Shared Function ToNumber(ByVal v As Object) As Double
            If IsEmptyValue(v) Then Return 0
            If TypeOf v Is String Then
                Dim s As String = CStr(v).Trim()
                Dim d As Double
                ' A plain number is tried first; "1,000" fails here and goes to the list branch,
                ' where its two items make it an error outside the aggregates.
                If Double.TryParse(s, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
                If s.Contains(",") Then
                    Dim items As List(Of Double) = ExpandList(s)
                    ' A list with one item reads as that number: "5," gives 5.
                    If items.Count = 1 Then Return items(0)
                    Throw New ArgumentException("列表值 """ & s & """ 只能用于 SUM、AVERAGE、MAX、MIN、PRODUCT")
                End If
                Throw New ArgumentException("""" & s & """ 不是数字")
            End If
            If TypeOf v Is DateTime Then Return CDate(v).ToOADate()
            ' Other values go through Convert: Integer and Decimal convert as they are and True
            ' gives 1; a type Convert cannot handle throws, and Evaluate reports it in
            ' ErrorMessage.
            Return Convert.ToDouble(v, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function ToText(ByVal v As Object) As String
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return ""
            ' The invariant culture writes a Double with "." as the decimal point, so LEN(1.5)
            ' gives 3.
            Return Convert.ToString(v, CultureInfo.InvariantCulture)
        End Function

#End Region

    End Class

End Namespace
