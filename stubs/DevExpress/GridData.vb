' Stand-in for DevExpress.Data, DevExpress.Data.Filtering (criteria: parse, text, in-memory evaluation) and DevExpress.Data.Helpers.
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Namespace DevExpress.Data
    Public Enum UnboundColumnType
        Bound
        [Integer]
        [Decimal]
        DateTime
        [String]
        [Boolean]
        [Object]
    End Enum

    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.Data.PivotGrid
    ''' <summary>
    ''' This stub has five summary types. DevExpress's PivotSummaryType also has StdDev, StdDevp,
    ''' Var, Varp and Custom.
    ''' </summary>
    Public Enum PivotSummaryType
        Count
        Sum
        Min
        Max
        Average
    End Enum
End Namespace

Namespace DevExpress.Data.Helpers
    ''' <summary>Reads and writes field values of list items (DataRowView, DataRow, objects).</summary>
    Public NotInheritable Class ListDataHelper
        Private Sub New()
        End Sub

        Public Shared Function ResolveList(ByVal dataSource As Object, ByVal dataMember As String) As IList
            If dataSource Is Nothing Then Return Nothing
            Dim o As Object = ListBindingHelper.GetList(dataSource, If(dataMember, String.Empty))
            If TypeOf o Is IList Then Return DirectCast(o, IList)
            If TypeOf o Is IEnumerable AndAlso Not TypeOf o Is String Then
                Dim l As New ArrayList
                For Each x As Object In DirectCast(o, IEnumerable)
                    l.Add(x)
                Next
                Return l
            End If
            Return Nothing
        End Function

        Public Shared Function GetValue(ByVal item As Object, ByVal props As PropertyDescriptorCollection, ByVal field As String) As Object
            If item Is Nothing OrElse String.IsNullOrEmpty(field) Then Return Nothing
            Dim row As DataRow = If(TypeOf item Is DataRowView, DirectCast(item, DataRowView).Row, TryCast(item, DataRow))
            If row IsNot Nothing Then
                If Not row.Table.Columns.Contains(field) Then Return Nothing
                If row.RowState = DataRowState.Deleted Then Return row(field, DataRowVersion.Original)
                Return row(field)
            End If
            Dim pd As PropertyDescriptor = If(props IsNot Nothing, props.Find(field, True), Nothing)
            If pd Is Nothing Then pd = TypeDescriptor.GetProperties(item).Find(field, True)
            If pd Is Nothing Then Return Nothing
            Return pd.GetValue(item)
        End Function

        Public Shared Sub SetValue(ByVal item As Object, ByVal props As PropertyDescriptorCollection, ByVal field As String, ByVal value As Object)
            If item Is Nothing OrElse String.IsNullOrEmpty(field) Then Return
            Dim row As DataRow = If(TypeOf item Is DataRowView, DirectCast(item, DataRowView).Row, TryCast(item, DataRow))
            If row IsNot Nothing Then
                If Not row.Table.Columns.Contains(field) Then Return
                Dim t As Type = row.Table.Columns(field).DataType
                If value Is Nothing OrElse (TypeOf value Is String AndAlso CStr(value).Length = 0 AndAlso t IsNot GetType(String)) Then value = DBNull.Value
                row(field) = value
                Return
            End If
            Dim pd As PropertyDescriptor = If(props IsNot Nothing, props.Find(field, True), Nothing)
            If pd Is Nothing Then pd = TypeDescriptor.GetProperties(item).Find(field, True)
            If pd Is Nothing OrElse pd.IsReadOnly Then Return
            pd.SetValue(item, ConvertTo(value, pd.PropertyType))
        End Sub

        Public Shared Function FieldType(ByVal list As IList, ByVal props As PropertyDescriptorCollection, ByVal field As String) As Type
            If TypeOf list Is DataView AndAlso DirectCast(list, DataView).Table IsNot Nothing AndAlso DirectCast(list, DataView).Table.Columns.Contains(field) Then
                Return DirectCast(list, DataView).Table.Columns(field).DataType
            End If
            Dim pd As PropertyDescriptor = If(props IsNot Nothing AndAlso field IsNot Nothing, props.Find(field, True), Nothing)
            If pd Is Nothing Then Return GetType(Object)
            Return If(Nullable.GetUnderlyingType(pd.PropertyType), pd.PropertyType)
        End Function

        Public Shared Function ConvertTo(ByVal value As Object, ByVal t As Type) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
            Dim u As Type = If(Nullable.GetUnderlyingType(t), t)
            If u.IsInstanceOfType(value) OrElse u Is GetType(Object) Then Return value
            If TypeOf value Is String AndAlso CStr(value).Length = 0 Then Return Nothing
            Try
                If u.IsEnum Then Return [Enum].Parse(u, value.ToString())
                Return Convert.ChangeType(value, u, CultureInfo.CurrentCulture)
            Catch ex As Exception
                Return value
            End Try
        End Function

        Public Shared Function DisplayText(ByVal value As Object) As String
            If value Is Nothing OrElse IsDBNull(value) Then Return String.Empty
            Return Convert.ToString(value, CultureInfo.CurrentCulture)
        End Function

        ''' <summary>Plain-text export: a header line of captions, then one line per row, tab separated.</summary>
        Public Shared Sub WriteText(ByVal path As String, ByVal headers As IList(Of String), ByVal rows As IEnumerable(Of String()))
            Dim sb As New StringBuilder
            sb.Append(String.Join(vbTab, headers)).Append(vbCrLf)
            For Each r As String() In rows
                sb.Append(String.Join(vbTab, r)).Append(vbCrLf)
            Next
            System.IO.File.WriteAllText(path, sb.ToString(), New UTF8Encoding(False))
        End Sub

        ''' <summary>Draws a header line and text rows in plain cells (the stand-in's whole rendering).</summary>
        Public Shared Sub DrawTable(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal font As Font, ByVal headers As IList(Of String), ByVal widths As IList(Of Integer), ByVal rows As IList(Of String()), ByVal top As Integer, ByVal focused As Integer)
            Dim y As Integer = bounds.Top
            DrawLine(g, bounds, y, font, headers, widths, SystemBrushes.Control, True)
            y += 22
            For i As Integer = Math.Max(0, top) To rows.Count - 1
                If y > bounds.Bottom Then Exit For
                DrawLine(g, bounds, y, font, rows(i), widths, If(i = focused, SystemBrushes.Highlight, SystemBrushes.Window), False)
                y += 20
            Next
        End Sub

        Private Shared Sub DrawLine(ByVal g As Graphics, ByVal bounds As Rectangle, ByVal y As Integer, ByVal font As Font, ByVal texts As IList(Of String), ByVal widths As IList(Of Integer), ByVal back As Brush, ByVal header As Boolean)
            Dim x As Integer = bounds.Left
            Dim h As Integer = If(header, 22, 20)
            For i As Integer = 0 To texts.Count - 1
                Dim w As Integer = If(i < widths.Count, widths(i), 100)
                Dim r As New Rectangle(x, y, w, h)
                g.FillRectangle(back, r)
                g.DrawRectangle(SystemPens.ControlDark, r)
                TextRenderer.DrawText(g, texts(i), font, r, SystemColors.ControlText, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.Left)
                x += w
            Next
        End Sub
    End Class
End Namespace

Namespace DevExpress.Data.Filtering
    ''' <summary>
    ''' This stub has only comparisons and Like. DevExpress's BinaryOperatorType also has arithmetic
    ''' members (Plus, Minus, Multiply, Divide, Modulo) and bitwise ones, which the stub's parser
    ''' and evaluator cannot produce.
    ''' </summary>
    Public Enum BinaryOperatorType
        Equal
        NotEqual
        Greater
        Less
        LessOrEqual
        GreaterOrEqual
        [Like]
    End Enum

    Public Enum GroupOperatorType
        [And]
        [Or]
    End Enum

    ''' <summary>
    ''' DevExpress's UnaryOperatorType also has BitwiseNot and Plus, which this stub lacks.
    ''' </summary>
    Public Enum UnaryOperatorType
        [Not]
        IsNull
        Minus
    End Enum

    Public Enum AutoFilterCondition
        [Default]
        [Like]
        Equals
        Contains
        BeginsWith
        EndsWith
        DoesNotContain
        DoesNotEqual
        Greater
        GreaterOrEqual
        Less
        LessOrEqual
    End Enum

    ''' <summary>A filter expression; text form like "[A] = 1 And Like([B], '%x%')".</summary>
    Public MustInherit Class CriteriaOperator
        Friend MustOverride Function Eval(ByVal getter As Func(Of String, Object)) As Object
        Friend MustOverride Function Text() As String

        Public Overrides Function ToString() As String
            Return Text()
        End Function

        ''' <summary>
        ''' The parameters array is ignored here: each ? in the text becomes a null value, whereas
        ''' DevExpress's Parse fills the ? placeholders with the given parameters in order.
        ''' Malformed text raises FormatException or other .NET exceptions in this stub, not
        ''' DevExpress's CriteriaParserException.
        ''' </summary>
        Public Shared Function Parse(ByVal criteria As String, ParamArray parameters() As Object) As CriteriaOperator
            If String.IsNullOrEmpty(criteria) OrElse criteria.Trim().Length = 0 Then Return Nothing
            Return New CriteriaParser(criteria).ParseAll()
        End Function

        Public Shared Function [And](ParamArray operands() As CriteriaOperator) As CriteriaOperator
            Dim l As List(Of CriteriaOperator) = operands.Where(Function(o) o IsNot Nothing).ToList()
            If l.Count = 0 Then Return Nothing
            If l.Count = 1 Then Return l(0)
            Return New GroupOperator(GroupOperatorType.And, l.ToArray())
        End Function

        ''' <summary>True when the criterion holds for the values the getter gives per property name.</summary>
        Public Function Fit(ByVal getter As Func(Of String, Object)) As Boolean
            Return ToBool(Eval(getter))
        End Function

        Friend Shared Function ToBool(ByVal v As Object) As Boolean
            If v Is Nothing OrElse IsDBNull(v) Then Return False
            If TypeOf v Is Boolean Then Return CBool(v)
            Try
                Return Convert.ToBoolean(v, CultureInfo.InvariantCulture)
            Catch ex As Exception
                Return False
            End Try
        End Function

        Friend Shared Function IsNull(ByVal v As Object) As Boolean
            Return v Is Nothing OrElse IsDBNull(v)
        End Function

        Friend Shared Function Str(ByVal v As Object) As String
            If IsNull(v) Then Return String.Empty
            Return Convert.ToString(v, CultureInfo.CurrentCulture)
        End Function

        Private Shared Function IsNum(ByVal v As Object) As Boolean
            Select Case Type.GetTypeCode(v.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    Return True
            End Select
            Return False
        End Function

        ''' <summary>Compares two values (numbers by value, strings without case); Nothing when either is null.</summary>
        Friend Shared Function Compare(ByVal a As Object, ByVal b As Object) As Integer?
            If IsNull(a) OrElse IsNull(b) Then Return Nothing
            If IsNum(a) AndAlso IsNum(b) Then Return Convert.ToDecimal(a).CompareTo(Convert.ToDecimal(b))
            If TypeOf a Is String OrElse TypeOf b Is String Then
                Dim other As Object = If(TypeOf a Is String, b, a)
                If Not TypeOf other Is String Then
                    Try
                        Dim conv As Object = Convert.ChangeType(If(TypeOf a Is String, a, b), other.GetType(), CultureInfo.CurrentCulture)
                        Return If(TypeOf a Is String, Compare(conv, b), Compare(a, conv))
                    Catch ex As Exception
                    End Try
                End If
                Return String.Compare(Str(a), Str(b), CultureInfo.CurrentCulture, CompareOptions.IgnoreCase)
            End If
            If a.GetType() IsNot b.GetType() Then
                Try
                    b = Convert.ChangeType(b, a.GetType(), CultureInfo.CurrentCulture)
                Catch ex As Exception
                    Return String.Compare(Str(a), Str(b), StringComparison.CurrentCultureIgnoreCase)
                End Try
            End If
            If TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
            Return If(a.Equals(b), 0, 1)
        End Function

        ''' <summary>SQL LIKE: % any run, _ one character; case-insensitive in the current culture.</summary>
        Friend Shared Function LikeMatch(ByVal value As Object, ByVal pattern As Object) As Boolean
            If IsNull(value) OrElse IsNull(pattern) Then Return False
            Dim c As CultureInfo = CultureInfo.CurrentCulture
            Dim p As String = Str(pattern).ToLower(c)
            Dim sb As New StringBuilder("^")
            For Each ch As Char In p
                If ch = "%"c Then
                    sb.Append(".*")
                ElseIf ch = "_"c Then
                    sb.Append(".")
                Else
                    sb.Append(Regex.Escape(ch.ToString()))
                End If
            Next
            sb.Append("$")
            Return Regex.IsMatch(Str(value).ToLower(c), sb.ToString(), RegexOptions.Singleline)
        End Function

        Friend Shared Function Wrap(ByVal op As CriteriaOperator) As String
            If op Is Nothing Then Return "null"
            If TypeOf op Is GroupOperator OrElse TypeOf op Is BinaryOperator Then Return "(" & op.Text() & ")"
            Return op.Text()
        End Function
    End Class

    Public Class OperandProperty
        Inherits CriteriaOperator
        Public Property PropertyName As String

        Public Sub New()
        End Sub
        Public Sub New(ByVal propertyName As String)
            Me.PropertyName = propertyName
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            Return getter(PropertyName)
        End Function
        Friend Overrides Function Text() As String
            Return "[" & PropertyName & "]"
        End Function
    End Class

    Public Class OperandValue
        Inherits CriteriaOperator
        Public Property Value As Object

        Public Sub New()
        End Sub
        Public Sub New(ByVal value As Object)
            Me.Value = value
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            Return Value
        End Function
        Friend Overrides Function Text() As String
            Dim v As Object = Value
            If IsNull(v) Then Return "null"
            If TypeOf v Is String OrElse TypeOf v Is Char OrElse TypeOf v Is Guid Then Return "'" & v.ToString().Replace("'", "''") & "'"
            If TypeOf v Is Boolean Then Return If(CBool(v), "True", "False")
            If TypeOf v Is Date Then
                Dim d As Date = CDate(v)
                Return "#" & d.ToString(If(d.TimeOfDay = TimeSpan.Zero, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture) & "#"
            End If
            If TypeOf v Is IFormattable Then Return DirectCast(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return "'" & v.ToString().Replace("'", "''") & "'"
        End Function
    End Class

    Public Class FunctionOperator
        Inherits CriteriaOperator
        Public Property Name As String
        Public ReadOnly Property Operands As New List(Of CriteriaOperator)

        ''' <summary>
        ''' This stub names the function by a plain string. DevExpress builds a FunctionOperator
        ''' from a FunctionOperatorType value, and a named custom function goes through
        ''' FunctionOperatorType.Custom with the name as the first operand.
        ''' </summary>
        Public Sub New(ByVal functionName As String, ParamArray operands() As CriteriaOperator)
            Name = functionName
            Me.Operands.AddRange(operands)
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            Dim a As List(Of Object) = Operands.Select(Function(o) If(o Is Nothing, Nothing, o.Eval(getter))).ToList()
            Dim c As CultureInfo = CultureInfo.CurrentCulture
            Dim s0 As String = If(a.Count > 0, Str(a(0)).ToLower(c), String.Empty)
            Dim s1 As String = If(a.Count > 1, Str(a(1)).ToLower(c), String.Empty)
            Select Case Name.ToLowerInvariant()
                Case "like" : Return LikeMatch(a(0), a(1))
                Case "contains" : Return Not IsNull(a(0)) AndAlso s0.Contains(s1)
                Case "startswith" : Return Not IsNull(a(0)) AndAlso s0.StartsWith(s1, StringComparison.Ordinal)
                Case "endswith" : Return Not IsNull(a(0)) AndAlso s0.EndsWith(s1, StringComparison.Ordinal)
                Case "isnull" : Return IsNull(a(0))
                Case "isnullorempty" : Return IsNull(a(0)) OrElse Str(a(0)).Length = 0
                Case "lower" : Return If(IsNull(a(0)), Nothing, CObj(s0))
                Case "upper" : Return If(IsNull(a(0)), Nothing, CObj(Str(a(0)).ToUpper(c)))
                Case "len" : Return If(IsNull(a(0)), Nothing, CObj(Str(a(0)).Length))
                Case "trim" : Return If(IsNull(a(0)), Nothing, CObj(Str(a(0)).Trim()))
            End Select
            ' Only the ten names above evaluate in this stub, and any other name throws
            ' NotSupportedException. DevExpress's evaluator supports many more built-in functions,
            ' such as Iif, Concat, Substring and the date functions.
            Throw New NotSupportedException("Function " & Name)
        End Function
        Friend Overrides Function Text() As String
            Return Name & "(" & String.Join(", ", Operands.Select(Function(o) If(o Is Nothing, "null", o.Text()))) & ")"
        End Function
    End Class

    Public Class BinaryOperator
        Inherits CriteriaOperator
        Public Property LeftOperand As CriteriaOperator
        Public Property RightOperand As CriteriaOperator
        Public Property OperatorType As BinaryOperatorType

        Public Sub New(ByVal left As CriteriaOperator, ByVal right As CriteriaOperator, ByVal type As BinaryOperatorType)
            LeftOperand = left : RightOperand = right : OperatorType = type
        End Sub
        Public Sub New(ByVal propertyName As String, ByVal value As Object, Optional ByVal type As BinaryOperatorType = BinaryOperatorType.Equal)
            Me.New(New OperandProperty(propertyName), New OperandValue(value), type)
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            Dim a As Object = LeftOperand.Eval(getter)
            Dim b As Object = RightOperand.Eval(getter)
            If OperatorType = BinaryOperatorType.Like Then Return LikeMatch(a, b)
            If IsNull(a) OrElse IsNull(b) Then
                Select Case OperatorType
                    Case BinaryOperatorType.Equal : Return IsNull(a) AndAlso IsNull(b)
                    Case BinaryOperatorType.NotEqual : Return IsNull(a) <> IsNull(b)
                    Case Else : Return False
                End Select
            End If
            Dim c As Integer = Compare(a, b).Value
            Select Case OperatorType
                Case BinaryOperatorType.Equal : Return c = 0
                Case BinaryOperatorType.NotEqual : Return c <> 0
                Case BinaryOperatorType.Greater : Return c > 0
                Case BinaryOperatorType.Less : Return c < 0
                Case BinaryOperatorType.GreaterOrEqual : Return c >= 0
                Case Else : Return c <= 0
            End Select
        End Function
        Friend Overrides Function Text() As String
            Dim op As String = {"=", "<>", ">", "<", "<=", ">=", "Like"}(CInt(OperatorType))
            Return Wrap(LeftOperand) & " " & op & " " & Wrap(RightOperand)
        End Function
    End Class

    Public Class GroupOperator
        Inherits CriteriaOperator
        Public Property OperatorType As GroupOperatorType
        Public ReadOnly Property Operands As New List(Of CriteriaOperator)

        Public Sub New(ParamArray operands() As CriteriaOperator)
            Me.New(GroupOperatorType.And, operands)
        End Sub
        Public Sub New(ByVal type As GroupOperatorType, ParamArray operands() As CriteriaOperator)
            OperatorType = type
            Me.Operands.AddRange(operands.Where(Function(o) o IsNot Nothing))
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            If OperatorType = GroupOperatorType.And Then Return Operands.All(Function(o) ToBool(o.Eval(getter)))
            Return Operands.Any(Function(o) ToBool(o.Eval(getter)))
        End Function
        Friend Overrides Function Text() As String
            Return String.Join(If(OperatorType = GroupOperatorType.And, " And ", " Or "), Operands.Select(Function(o) If(TypeOf o Is GroupOperator, "(" & o.Text() & ")", o.Text())))
        End Function
    End Class

    Public Class UnaryOperator
        Inherits CriteriaOperator
        Public Property OperatorType As UnaryOperatorType
        Public Property Operand As CriteriaOperator

        Public Sub New(ByVal type As UnaryOperatorType, ByVal operand As CriteriaOperator)
            OperatorType = type : Me.Operand = operand
        End Sub

        Friend Overrides Function Eval(ByVal getter As Func(Of String, Object)) As Object
            Dim v As Object = Operand.Eval(getter)
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return Not ToBool(v)
                Case UnaryOperatorType.IsNull : Return IsNull(v)
                Case Else : Return If(IsNull(v), Nothing, CObj(-Convert.ToDecimal(v)))
            End Select
        End Function
        Friend Overrides Function Text() As String
            Select Case OperatorType
                Case UnaryOperatorType.Not : Return "Not " & Wrap(Operand)
                Case UnaryOperatorType.IsNull : Return Wrap(Operand) & " Is Null"
                Case Else : Return "-" & Wrap(Operand)
            End Select
        End Function
    End Class

    ''' <summary>Recursive-descent parser of the criteria text the operators write.</summary>
    Friend Class CriteriaParser
        Private ReadOnly s As String
        Private p As Integer

        Public Sub New(ByVal text As String)
            s = text
        End Sub

        Public Function ParseAll() As CriteriaOperator
            Dim r As CriteriaOperator = ParseOr()
            Skip()
            If p < s.Length Then Throw New FormatException("Unexpected text at " & p & ": " & s.Substring(p))
            Return r
        End Function

        Private Sub Skip()
            While p < s.Length AndAlso Char.IsWhiteSpace(s(p))
                p += 1
            End While
        End Sub

        ''' <summary>Consumes a keyword (whole word, no case) or symbol when it comes next.</summary>
        Private Function Accept(ByVal token As String) As Boolean
            Skip()
            If String.Compare(s, p, token, 0, token.Length, StringComparison.OrdinalIgnoreCase) <> 0 Then Return False
            Dim e As Integer = p + token.Length
            If Char.IsLetter(token(0)) AndAlso e < s.Length AndAlso (Char.IsLetterOrDigit(s(e)) OrElse s(e) = "_"c) Then Return False
            p = e
            Return True
        End Function

        Private Sub Expect(ByVal token As String)
            If Not Accept(token) Then Throw New FormatException("'" & token & "' expected at " & p)
        End Sub

        Private Function ParseOr() As CriteriaOperator
            Dim l As New List(Of CriteriaOperator) From {ParseAnd()}
            While Accept("Or") OrElse Accept("||")
                l.Add(ParseAnd())
            End While
            Return If(l.Count = 1, l(0), New GroupOperator(GroupOperatorType.Or, l.ToArray()))
        End Function

        Private Function ParseAnd() As CriteriaOperator
            Dim l As New List(Of CriteriaOperator) From {ParseNot()}
            While Accept("And") OrElse Accept("&&")
                l.Add(ParseNot())
            End While
            Return If(l.Count = 1, l(0), New GroupOperator(GroupOperatorType.And, l.ToArray()))
        End Function

        Private Function ParseNot() As CriteriaOperator
            If Accept("Not") OrElse Accept("!") Then Return New UnaryOperator(UnaryOperatorType.Not, ParseNot())
            Return ParseCompare()
        End Function

        ''' <summary>
        ''' Only comparisons, Like and Is [Not] Null follow an operand here. DevExpress's criteria
        ''' language also accepts In (...), Between (...) and arithmetic operators, and this stub's
        ''' parser rejects all of these.
        ''' </summary>
        Private Function ParseCompare() As CriteriaOperator
            Dim l As CriteriaOperator = ParsePrimary()
            For Each op As String In {"<>", "!=", "<=", ">=", "==", "=", "<", ">"}
                If Accept(op) Then
                    Dim t As BinaryOperatorType
                    Select Case op
                        Case "<>", "!=" : t = BinaryOperatorType.NotEqual
                        Case "<=" : t = BinaryOperatorType.LessOrEqual
                        Case ">=" : t = BinaryOperatorType.GreaterOrEqual
                        Case "<" : t = BinaryOperatorType.Less
                        Case ">" : t = BinaryOperatorType.Greater
                        Case Else : t = BinaryOperatorType.Equal
                    End Select
                    Return New BinaryOperator(l, ParsePrimary(), t)
                End If
            Next
            If Accept("Like") Then Return New BinaryOperator(l, ParsePrimary(), BinaryOperatorType.Like)
            If Accept("Is") Then
                Dim neg As Boolean = Accept("Not")
                Expect("Null")
                Dim u As CriteriaOperator = New UnaryOperator(UnaryOperatorType.IsNull, l)
                Return If(neg, New UnaryOperator(UnaryOperatorType.Not, u), u)
            End If
            Return l
        End Function

        Private Function ParsePrimary() As CriteriaOperator
            Skip()
            If p >= s.Length Then Throw New FormatException("Operand expected")
            Dim ch As Char = s(p)
            If ch = "("c Then
                p += 1
                Dim r As CriteriaOperator = ParseOr()
                Expect(")")
                Return r
            ElseIf ch = "["c Then
                Dim e As Integer = s.IndexOf("]"c, p)
                Dim name As String = s.Substring(p + 1, e - p - 1)
                p = e + 1
                Return New OperandProperty(name)
            ElseIf ch = "'"c Then
                Dim sb As New StringBuilder
                p += 1
                Do
                    If p >= s.Length Then Throw New FormatException("Unclosed string")
                    If s(p) = "'"c Then
                        If p + 1 < s.Length AndAlso s(p + 1) = "'"c Then
                            sb.Append("'"c) : p += 2
                        Else
                            p += 1 : Exit Do
                        End If
                    Else
                        sb.Append(s(p)) : p += 1
                    End If
                Loop
                Return New OperandValue(sb.ToString())
            ElseIf ch = "#"c Then
                Dim e As Integer = s.IndexOf("#"c, p + 1)
                Dim d As String = s.Substring(p + 1, e - p - 1)
                p = e + 1
                Return New OperandValue(Date.Parse(d, CultureInfo.InvariantCulture))
            ElseIf ch = "-"c OrElse Char.IsDigit(ch) Then
                Dim b As Integer = p
                p += 1
                While p < s.Length AndAlso (Char.IsDigit(s(p)) OrElse s(p) = "."c)
                    p += 1
                End While
                Dim num As String = s.Substring(b, p - b)
                ' A trailing type suffix is skipped and ignored, so 5L still becomes an Integer
                ' and 2m an Integer, because only a decimal point selects Decimal. DevExpress
                ' reads such suffixes to choose the literal's type.
                While p < s.Length AndAlso Char.IsLetter(s(p))
                    p += 1
                End While
                If num = "-" Then Return New UnaryOperator(UnaryOperatorType.Minus, ParsePrimary())
                If num.Contains(".") Then Return New OperandValue(Decimal.Parse(num, CultureInfo.InvariantCulture))
                Dim lv As Long = Long.Parse(num, CultureInfo.InvariantCulture)
                Return New OperandValue(If(lv >= Integer.MinValue AndAlso lv <= Integer.MaxValue, CObj(CInt(lv)), CObj(lv)))
            ElseIf ch = "?"c Then
                p += 1
                Return New OperandValue(Nothing)
            ElseIf Char.IsLetter(ch) OrElse ch = "_"c Then
                Dim b As Integer = p
                While p < s.Length AndAlso (Char.IsLetterOrDigit(s(p)) OrElse s(p) = "_"c)
                    p += 1
                End While
                Dim id As String = s.Substring(b, p - b)
                Select Case id.ToLowerInvariant()
                    Case "true" : Return New OperandValue(True)
                    Case "false" : Return New OperandValue(False)
                    Case "null" : Return New OperandValue(Nothing)
                End Select
                Expect("(")
                Dim args As New List(Of CriteriaOperator)
                If Not Accept(")") Then
                    Do
                        args.Add(ParseOr())
                    Loop While Accept(",")
                    Expect(")")
                End If
                Return New FunctionOperator(id, args.ToArray())
            End If
            Throw New FormatException("Unexpected '" & ch & "' at " & p)
        End Function
    End Class
End Namespace
