Imports Parser = ExpressionParser.Expression.ExpressionParser

Public Class ExpressionParserTests

    Private Shared Function Values(ParamArray items As Object()) As ArrayList
        Return New ArrayList(items)
    End Function

    ''' <summary>
    ''' Each call builds a new parser, so no ErrorMessage from an earlier case can carry into the
    ''' next assertion.
    ''' </summary>
    Private Shared Function Eval(ByVal formula As String, ParamArray items As Object()) As Object
        Return New Parser().Evaluate(formula, Values(items))
    End Function

    ''' <summary>
    ''' Numeric results must come back as a Double even when every input is an integer. The overload
    ''' with a precision argument compares the two values rounded to 9 decimal places.
    ''' </summary>
    Private Shared Sub Near(ByVal expected As Double, ByVal actual As Object)
        Assert.IsType(Of Double)(actual)
        Assert.Equal(expected, CDbl(actual), 9)
    End Sub

    <Fact>
    Public Sub GetVariables_OneNamePerOccurrenceInOrder_FunctionsInBracketsLeftOut()
        Dim p As New Parser()
        ' Each occurrence gets its own entry, so [b] is listed twice. A sheet-qualified name like
        ' 表名!B3 stays whole. [MOD] is followed by "(", so it is taken as a function and left out
        ' even though it is in brackets.
        Assert.Equal(New Object() {"b", "表名!B3", "b", "c"},
                     p.GetVariables("=[b]+[表名!B3]*[b]+[MOD]([c],2)").ToArray())
        ' FormulaTool reads the variables before it prefixes "=".
        Assert.Equal(New Object() {"固定资产原值", "x"}, p.GetVariables("[固定资产原值]*0.01 - [x]").ToArray())
    End Sub

    <Fact>
    Public Sub GetVariables_NoVariables_GivesEmptyListNotNothing()
        Dim p As New Parser()
        Assert.Empty(p.GetVariables(""))
        Assert.Empty(p.GetVariables("="))
        Assert.Empty(p.GetVariables("=SUM(1,2)*PI()"))
        Assert.Equal("", p.ErrorMessage)
    End Sub

    <Fact>
    Public Sub GetVariables_MalformedFormula_GivesNothingAndMessage()
        Dim p As New Parser()
        ' Each formula breaks in a different way: an unclosed or nested bracket, an empty name, a
        ' dangling operator, an unbalanced parenthesis, two operands with no operator, a bare
        ' word, an unknown function, or too few arguments.
        For Each f As String In {"=[a", "=[a[b]]", "=[]+1", "=[a]+", "=([a]", "=[a] [b]", "=abc", "=FOO([a])", "=POWER([a])"}
            ' Failure gives Nothing rather than an empty list, so callers can tell a bad formula
            ' from one with no variables.
            Assert.Null(p.GetVariables(f))
            Assert.NotEqual("", p.ErrorMessage)
        Next
    End Sub

    <Fact>
    Public Sub Arithmetic_PrecedenceAssociativityAndUnaryMinus()
        Near(7, Eval("=1+2*3"))
        Near(9, Eval("=(1+2)*3"))
        ' Subtraction is left-associative: (10-4)-3 = 3, whereas 10-(4-3) would be 9.
        Near(3, Eval("=10-4-3"))
        ' Division is left-associative too: (8/4)/2 = 1, not 8/(4/2) = 4.
        Near(1, Eval("=8/4/2"))
        Near(-6, Eval("=-[a]*2", 3))
        Near(-6, Eval("=2*-3"))
        ' With a = 0, 0.01*0 + 1.5e2/100 = 0 + 150/100 = 1.5, which checks exponent notation.
        Near(1.5, Eval("=0.01*[a]+1.5e2/100", 0))
    End Sub

    <Fact>
    Public Sub Values_BoundByOccurrence_NumbersTextAndEmptyValues()
        ' Text "4" is converted to a number, so 10 - 4 = 6.
        Near(6, Eval("=[a]-[b]", 10, "4"))
        ' Binding is per occurrence, so [x] needs its value twice: 3*3 + 3 = 12.
        Near(12, Eval("=[x]*[x]+[y]", 3, 3, 3D))
        ' Nothing, DBNull and "" count as 0.
        Near(1, Eval("=[a]+[b]+[c]+1", Nothing, DBNull.Value, ""))
    End Sub

    <Fact>
    Public Sub MathFunctions_GiveTheDescribedResults()
        Near(2, Eval("=ABS(-2)"))
        Near(4, Eval("=SQRT(16)"))
        Near(2, Eval("=LN(EXP(2))"))
        Near(3, Eval("=LOG(8,2)"))
        ' With one argument LOG uses base 10; LOG(8,2) above takes the base as its second
        ' argument.
        Near(2, Eval("=LOG(100)"))
        Near(3, Eval("=LOG10(1000)"))
        Near(180, Eval("=DEGREE(PI())"))
        Near(Math.PI, Eval("=RADIANS(180)"))
        Near(Math.PI, Eval("=ATAN(1)*4"))
        Near(1, Eval("=COS(0)+SIN(0)+TAN(0)+ASIN(0)+ACOS(1)"))
        ' The pair pins INT(-2.5) = -3 and FLOOR(-2.5) = -2, so the two functions differ on
        ' negative numbers.
        Near(-3, Eval("=INT(-2.5)"))
        Near(-2, Eval("=FLOOR(-2.5)"))
        Near(2.68, Eval("=ROUND(2.675,2)"))
        Near(-2, Eval("=ROUND(-1.5)"))
        Near(120, Eval("=FACT(5)"))
        Near(0.25, Eval("=INV(4)"))
        Near(9, Eval("=SQUARE(3)"))
        Near(1024, Eval("=POWER(2,10)"))
        ' Called in brackets, MOD still works as a function, matching what GetVariables leaves
        ' out.
        Near(1, Eval("=[MOD](7,3)"))
        ' The name is case-insensitive. The result takes the sign of the divisor, giving 2,
        ' whereas VB's -7 Mod 3 gives -1.
        Near(2, Eval("=mod(-7,3)"))
    End Sub

    <Fact>
    Public Sub TextAndDateFunctions()
        ' Text functions return a String, not a Double.
        Assert.Equal("A", Eval("=[CHAR](65)"))
        Assert.Equal("ab", Eval("=LEFT([t],2)", "abc"))
        Near(3, Eval("=LEN([t])", "abc"))
        Assert.Equal("ABC", Eval("=UPPER([t])", "aBc"))
        Assert.Equal("abc", Eval("=LOWER(""aBc"")"))
        ' Start is 1-based and the third argument is a length: from position 2, three characters
        ' give "bcd".
        Assert.Equal("bcd", Eval("=SUBSTRING([t],2,3)", "abcdef"))
        ' Rtrim here also removes leading spaces and collapses inner runs: "  a   b " becomes "a
        ' b".
        Assert.Equal("a b", Eval("=Rtrim([t])", "  a   b "))
        ' DATE gives an OLE Automation date serial; 2000-01-01 is day 36526.
        Near(36526, Eval("=[DATE](2000,1,1)"))
        ' NOW is checked as an OADate within one minute either side, because the clock moves
        ' between the two readings.
        Assert.InRange(CDbl(Eval("=NOW()")), DateTime.Now.AddMinutes(-1).ToOADate(), DateTime.Now.AddMinutes(1).ToOADate())
    End Sub

    <Fact>
    Public Sub Aggregates_ExpandListValues()
        ' A comma-separated text value expands into items inside aggregates: 5+0+3 = 8.
        Near(8, Eval("=SUM([a])", "5,0,3"))
        ' A trailing comma only ends the list; an empty item counts as 0.
        Near(2, Eval("=average([a])", "1,2,3,"))
        ' The empty middle item counts as 0: (5+0+1)/3 = 2.
        Near(2, Eval("=AVERAGE([a])", "5,,1"))
        ' List items and plain arguments are pooled: max(5,0,3,7) = 7.
        Near(7, Eval("=MAX([a],7)", "5,0,3"))
        Near(-1, Eval("=MIN([a],[b])", "5,0,3", -1))
        ' 2 * 3 * 4 = 24.
        Near(24, Eval("=PRODUCT([a],4)", "2,3"))
    End Sub

    <Fact>
    Public Sub Evaluate_Errors_GiveNothingWithMessage_AndNextCallResetsIt()
        Dim p As New Parser()
        ' The cases are: an incomplete expression, an empty formula, an unknown function, too few
        ' arguments, non-numeric text, fewer values than variable occurrences, and a list value
        ' outside an aggregate.
        Dim cases As Object()() = {
            New Object() {"=1+", Values()},
            New Object() {"", Values()},
            New Object() {"=FOO(1)", Values()},
            New Object() {"=POWER(2)", Values()},
            New Object() {"=[a]+1", Values("abc")},
            New Object() {"=[a]+[b]", Values(1)},
            New Object() {"=[a]*2", Values("5,0,3")}}
        For Each c As Object() In cases
            Assert.Null(p.Evaluate(CStr(c(0)), CType(c(1), ArrayList)))
            Assert.NotEqual("", p.ErrorMessage)
        Next
        ' The same instance that just failed succeeds, and its ErrorMessage goes back to "".
        Near(2, p.Evaluate("=[a]+1", Values(1)))
        Assert.Equal("", p.ErrorMessage)
    End Sub

    <Fact>
    Public Sub Evaluate_DivisionByZero_IsNotAnError()
        ' The formula checks evaluate with every variable = 1, so this must still pass as valid.
        Dim p As New Parser()
        ' 1/(1-1) is a Double division by zero, which yields +Infinity instead of raising an
        ' error.
        Dim r As Object = p.Evaluate("=[a]/([b]-[c])", Values(1, 1, 1))
        Assert.True(Double.IsInfinity(CDbl(r)))
        Assert.Equal("", p.ErrorMessage)
    End Sub

End Class
