' Stand-in for Microsoft SQL Server: turns the ScriptDom tree of a T-SQL query, DML statement or
' expression into SQLite. Variables become SQLite parameters, collected in Variables.
Imports System.Globalization
Imports Microsoft.SqlServer.TransactSql.ScriptDom

''' <summary>
''' Each method builds SQLite text recursively from ScriptDom nodes; an instance only collects
''' variable names and numbers unnamed result columns, so each command needs its own instance.
''' </summary>
Public Class SqlTranslator
  Public ReadOnly Variables As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
  Private m_Expressions As Integer

  Private Const CurrentTime As String = "strftime('%Y-%m-%d %H:%M:%f','now','localtime')"

  Public Shared Function Quote(name As String, Optional q As Char = """"c) As String
    Return q & name.Replace(q, q & q) & q
  End Function

  ' ---- Types -------------------------------------------------------------------------------

  Public Shared Function TypeName(type As DataTypeReference) As String
    If type Is Nothing Then Return Nothing
    Dim name = type.Name.BaseIdentifier.Value
    Dim sqlType = TryCast(type, ParameterizedDataTypeReference)
    If sqlType IsNot Nothing AndAlso sqlType.Parameters.Count > 0 Then
      name &= "(" & String.Join(",", sqlType.Parameters.Select(Function(p) p.Value)) & ")"
    End If
    Return name
  End Function

  Public Shared Function Kind(type As String) As SqlEngine.ColumnType
    Dim t = type.ToLowerInvariant()
    Select Case True
      Case t.StartsWith("bigint") : Return SqlEngine.ColumnType.BigInt
      Case t.StartsWith("int") OrElse t.StartsWith("smallint") OrElse t.StartsWith("tinyint") OrElse t = "integer" : Return SqlEngine.ColumnType.Int
      Case t.StartsWith("bit") : Return SqlEngine.ColumnType.Bit
      Case t.StartsWith("float") OrElse t.StartsWith("real") OrElse t.StartsWith("double") : Return SqlEngine.ColumnType.Float
      Case t.StartsWith("decimal") OrElse t.StartsWith("numeric") OrElse t.Contains("money") : Return SqlEngine.ColumnType.Decimal
      Case t.Contains("date") OrElse t.StartsWith("time") : Return SqlEngine.ColumnType.DateTime
      Case t.Contains("binary") OrElse t = "image" OrElse t = "blob" : Return SqlEngine.ColumnType.Binary
      Case Else : Return SqlEngine.ColumnType.NVarChar
    End Select
  End Function

  Public Shared Function Scale(type As String) As Integer
    Dim t = type.ToLowerInvariant()
    If t.Contains("money") Then Return 4
    Dim comma = t.IndexOf(","c)
    If comma < 0 Then Return 0
    Return Integer.Parse(t.Substring(comma + 1).TrimEnd(")"c).Trim(), CultureInfo.InvariantCulture)
  End Function

  Public Shared Function CreateTable(s As CreateTableStatement) As String
    Dim hasIdentity = s.Definition.ColumnDefinitions.Any(Function(c) c.IdentityOptions IsNot Nothing)
    Dim parts = s.Definition.ColumnDefinitions.Select(Function(c) ColumnDefinition(c, hasIdentity)).ToList()
    ' Only PRIMARY KEY and UNIQUE constraints are carried over; FOREIGN KEY and CHECK constraints,
    ' at table or column level, are dropped, where SQL Server enforces them.
    For Each constraint In s.Definition.TableConstraints.OfType(Of UniqueConstraintDefinition)()
      If constraint.IsPrimaryKey AndAlso hasIdentity Then Continue For
      parts.Add(If(constraint.IsPrimaryKey, "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", constraint.Columns.Select(Function(c) Quote(c.Column.MultiPartIdentifier.Identifiers.Last().Value))) & ")")
    Next
    Return "CREATE TABLE " & Quote(s.SchemaObjectName.BaseIdentifier.Value) & " (" & String.Join(", ", parts) & ")"
  End Function

  ''' <summary>An identity column becomes SQLite's INTEGER PRIMARY KEY AUTOINCREMENT; text compares without case.</summary>
  Public Shared Function ColumnDefinition(c As ColumnDefinition, hasIdentity As Boolean) As String
    Dim type = TypeName(c.DataType)
    Dim sql = Quote(c.ColumnIdentifier.Value) & " "
    ' IDENTITY seed and increment are ignored; numbering starts at 1 and steps by 1.
    If c.IdentityOptions IsNot Nothing Then Return sql & "INTEGER PRIMARY KEY AUTOINCREMENT"
    ' The declared length is not enforced, so a string that is too long is stored whole, where SQL
    ' Server raises a truncation error.
    sql &= type.Replace("(max)", "").Replace("(MAX)", "")
    If Kind(type) = SqlEngine.ColumnType.NVarChar Then sql &= " COLLATE NOCASE"
    For Each constraint In c.Constraints
      If TypeOf constraint Is NullableConstraintDefinition AndAlso Not CType(constraint, NullableConstraintDefinition).Nullable Then sql &= " NOT NULL"
      Dim unique = TryCast(constraint, UniqueConstraintDefinition)
      If unique IsNot Nothing Then sql &= If(unique.IsPrimaryKey, If(hasIdentity, " UNIQUE", " PRIMARY KEY"), " UNIQUE")
      Dim def = TryCast(constraint, DefaultConstraintDefinition)
      If def IsNot Nothing Then sql &= " DEFAULT (" & New SqlTranslator().Expr(def.Expression) & ")"
    Next
    If c.DefaultConstraint IsNot Nothing Then sql &= " DEFAULT (" & New SqlTranslator().Expr(c.DefaultConstraint.Expression) & ")"
    Return sql
  End Function

  ' ---- Statements and queries --------------------------------------------------------------

  Public Function Statement(s As TSqlStatement) As String
    Select Case True
      Case TypeOf s Is InsertStatement
        Dim spec = CType(s, InsertStatement).InsertSpecification
        Dim sql = "INSERT INTO " & Table(spec.Target)
        If spec.Columns.Count > 0 Then sql &= " (" & String.Join(", ", spec.Columns.Select(Function(c) Quote(c.MultiPartIdentifier.Identifiers.Last().Value))) & ")"
        Select Case True
          Case TypeOf spec.InsertSource Is ValuesInsertSource
            Dim values = CType(spec.InsertSource, ValuesInsertSource)
            If values.IsDefaultValues Then Return sql & " DEFAULT VALUES"
            Return sql & " VALUES " & String.Join(", ", values.RowValues.Select(Function(r) "(" & String.Join(", ", r.ColumnValues.Select(Function(v) Expr(v))) & ")"))
          Case TypeOf spec.InsertSource Is SelectInsertSource
            Return sql & " " & Query(CType(spec.InsertSource, SelectInsertSource).Select)
        End Select
      Case TypeOf s Is UpdateStatement
        Dim spec = CType(s, UpdateStatement).UpdateSpecification
        Dim sets = spec.SetClauses.OfType(Of AssignmentSetClause)().Select(Function(c) Quote(c.Column.MultiPartIdentifier.Identifiers.Last().Value) & " = " & Expr(c.NewValue))
        Dim sql = "UPDATE " & Table(spec.Target) & " SET " & String.Join(", ", sets)
        If spec.FromClause IsNot Nothing Then sql &= " FROM " & String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) TableRef(t)))
        If spec.WhereClause IsNot Nothing Then sql &= " WHERE " & Bool(spec.WhereClause.SearchCondition)
        Return sql
      Case TypeOf s Is DeleteStatement
        Dim spec = CType(s, DeleteStatement).DeleteSpecification
        ' A FROM clause on the DELETE, as in DELETE t FROM t JOIN ..., is not read.
        Dim sql = "DELETE FROM " & Table(spec.Target)
        If spec.WhereClause IsNot Nothing Then sql &= " WHERE " & Bool(spec.WhereClause.SearchCondition)
        Return sql
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not run " & s.GetType().Name & ".")
  End Function

  Private Function Table(t As TableReference) As String
    Dim named = TryCast(t, NamedTableReference)
    If named Is Nothing Then Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not write to " & t.GetType().Name & ".")
    Return TableName(named.SchemaObject)
  End Function

  Private Shared Function TableName(o As SchemaObjectName) As String
    Dim name = o.BaseIdentifier.Value
    If o.SchemaIdentifier IsNot Nothing AndAlso o.SchemaIdentifier.Value.Equals("sys", StringComparison.OrdinalIgnoreCase) AndAlso
       {"objects", "procedures", "tables", "triggers"}.Contains(name.ToLowerInvariant()) Then name = "sysobjects"
    Return Quote(name)
  End Function

  Public Function Query(q As QueryExpression) As String
    Dim sql As String
    Select Case True
      Case TypeOf q Is QuerySpecification
        Dim spec = CType(q, QuerySpecification)
        sql = "SELECT "
        If spec.UniqueRowFilter = UniqueRowFilter.Distinct Then sql &= "DISTINCT "
        sql &= String.Join(", ", spec.SelectElements.Select(Function(e) SelectElement(e)))
        If spec.FromClause IsNot Nothing Then sql &= " FROM " & String.Join(", ", spec.FromClause.TableReferences.Select(Function(t) TableRef(t)))
        If spec.WhereClause IsNot Nothing Then sql &= " WHERE " & Bool(spec.WhereClause.SearchCondition)
        If spec.GroupByClause IsNot Nothing Then
          sql &= " GROUP BY " & String.Join(", ", spec.GroupByClause.GroupingSpecifications.OfType(Of ExpressionGroupingSpecification)().Select(Function(g) Expr(g.Expression)))
        End If
        If spec.HavingClause IsNot Nothing Then sql &= " HAVING " & Bool(spec.HavingClause.SearchCondition)
        sql &= OrderBy(q.OrderByClause)
        ' TOP ... PERCENT and WITH TIES are not read; the number always caps the rows.
        If spec.TopRowFilter IsNot Nothing Then sql &= " LIMIT " & Expr(spec.TopRowFilter.Expression)
        Return sql
      Case TypeOf q Is BinaryQueryExpression
        Dim b = CType(q, BinaryQueryExpression)
        Dim op = b.BinaryQueryExpressionType.ToString().ToUpperInvariant() & If(b.All, " ALL", "")
        Return Query(b.FirstQueryExpression) & " " & op & " " & Query(b.SecondQueryExpression) & OrderBy(q.OrderByClause)
      Case TypeOf q Is QueryParenthesisExpression
        Return "SELECT * FROM (" & Query(CType(q, QueryParenthesisExpression).QueryExpression) & ")" & OrderBy(q.OrderByClause)
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not run " & q.GetType().Name & ".")
  End Function

  Private Function OrderBy(o As OrderByClause) As String
    If o Is Nothing Then Return ""
    Return " ORDER BY " & String.Join(", ", o.OrderByElements.Select(Function(e) Expr(e.Expression) & If(e.SortOrder = SortOrder.Descending, " DESC", "")))
  End Function

  Private Function SelectElement(e As SelectElement) As String
    Select Case True
      Case TypeOf e Is SelectStarExpression
        Dim star = CType(e, SelectStarExpression)
        If star.Qualifier Is Nothing Then Return "*"
        Return Quote(star.Qualifier.Identifiers.Last().Value) & ".*"
      Case TypeOf e Is SelectScalarExpression
        Dim s = CType(e, SelectScalarExpression)
        If s.ColumnName IsNot Nothing Then Return Expr(s.Expression) & " AS " & Quote(s.ColumnName.Value)
        If TypeOf s.Expression Is ColumnReferenceExpression Then Return Expr(s.Expression)
        m_Expressions += 1
        Return Expr(s.Expression) & " AS " & Quote("__expr" & m_Expressions)
      Case TypeOf e Is SelectSetVariable
        Return Expr(CType(e, SelectSetVariable).Expression)
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not run " & e.GetType().Name & ".")
  End Function

  Private Function TableRef(t As TableReference) As String
    Select Case True
      Case TypeOf t Is NamedTableReference
        Dim n = CType(t, NamedTableReference)
        Return TableName(n.SchemaObject) & If(n.Alias Is Nothing, "", " AS " & Quote(n.Alias.Value))
      Case TypeOf t Is QualifiedJoin
        Dim j = CType(t, QualifiedJoin)
        Dim kind = If(j.QualifiedJoinType = QualifiedJoinType.Inner, "INNER", If(j.QualifiedJoinType = QualifiedJoinType.LeftOuter, "LEFT OUTER",
                   If(j.QualifiedJoinType = QualifiedJoinType.RightOuter, "RIGHT OUTER", "FULL OUTER")))
        Return TableRef(j.FirstTableReference) & " " & kind & " JOIN " & TableRef(j.SecondTableReference) & " ON " & Bool(j.SearchCondition)
      Case TypeOf t Is UnqualifiedJoin
        Dim j = CType(t, UnqualifiedJoin)
        ' CROSS APPLY and OUTER APPLY also become CROSS JOIN here, so OUTER APPLY drops left rows
        ' that have no match.
        Return TableRef(j.FirstTableReference) & " CROSS JOIN " & TableRef(j.SecondTableReference)
      Case TypeOf t Is QueryDerivedTable
        Dim d = CType(t, QueryDerivedTable)
        Return "(" & Query(d.QueryExpression) & ")" & If(d.Alias Is Nothing, "", " AS " & Quote(d.Alias.Value))
      Case TypeOf t Is JoinParenthesisTableReference
        Return "(" & TableRef(CType(t, JoinParenthesisTableReference).Join) & ")"
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not read " & t.GetType().Name & ".")
  End Function

  ' ---- Expressions -------------------------------------------------------------------------

  Public Function Bool(b As BooleanExpression) As String
    Select Case True
      Case TypeOf b Is BooleanComparisonExpression
        Dim c = CType(b, BooleanComparisonExpression)
        Dim op As String
        Select Case c.ComparisonType
          Case BooleanComparisonType.Equals : op = "="
          Case BooleanComparisonType.GreaterThan : op = ">"
          Case BooleanComparisonType.LessThan : op = "<"
          Case BooleanComparisonType.GreaterThanOrEqualTo, BooleanComparisonType.NotLessThan : op = ">="
          Case BooleanComparisonType.LessThanOrEqualTo, BooleanComparisonType.NotGreaterThan : op = "<="
          Case Else : op = "<>"
        End Select
        Return Comparand(c.FirstExpression) & " " & op & " " & Comparand(c.SecondExpression)
      Case TypeOf b Is BooleanBinaryExpression
        Dim c = CType(b, BooleanBinaryExpression)
        Return "(" & Bool(c.FirstExpression) & If(c.BinaryExpressionType = BooleanBinaryExpressionType.And, " AND ", " OR ") & Bool(c.SecondExpression) & ")"
      Case TypeOf b Is BooleanNotExpression
        Return "NOT (" & Bool(CType(b, BooleanNotExpression).Expression) & ")"
      Case TypeOf b Is BooleanParenthesisExpression
        Return "(" & Bool(CType(b, BooleanParenthesisExpression).Expression) & ")"
      Case TypeOf b Is BooleanIsNullExpression
        Dim c = CType(b, BooleanIsNullExpression)
        Return Expr(c.Expression) & If(c.IsNot, " IS NOT NULL", " IS NULL")
      Case TypeOf b Is InPredicate
        Dim c = CType(b, InPredicate)
        Dim list = If(c.Subquery IsNot Nothing, Query(c.Subquery.QueryExpression), String.Join(", ", c.Values.Select(Function(v) Expr(v))))
        Return Expr(c.Expression) & If(c.NotDefined, " NOT IN (", " IN (") & list & ")"
      Case TypeOf b Is LikePredicate
        Dim c = CType(b, LikePredicate)
        ' SQLite's LIKE has no [...] character classes, so '[a-c]%' matches only text that starts
        ' with literal brackets.
        Return Expr(c.FirstExpression) & If(c.NotDefined, " NOT LIKE ", " LIKE ") & Expr(c.SecondExpression) &
               If(c.EscapeExpression Is Nothing, "", " ESCAPE " & Expr(c.EscapeExpression))
      Case TypeOf b Is ExistsPredicate
        Return "EXISTS (" & Query(CType(b, ExistsPredicate).Subquery.QueryExpression) & ")"
      Case TypeOf b Is BooleanTernaryExpression
        Dim c = CType(b, BooleanTernaryExpression)
        Return Expr(c.FirstExpression) & If(c.TernaryExpressionType = BooleanTernaryExpressionType.NotBetween, " NOT BETWEEN ", " BETWEEN ") &
               Expr(c.SecondExpression) & " AND " & Expr(c.ThirdExpression)
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not run " & b.GetType().Name & ".")
  End Function

  ''' <summary>'True' and 'False' compared with a bit column stand for 1 and 0.</summary>
  Private Function Comparand(e As ScalarExpression) As String
    Dim s = TryCast(e, StringLiteral)
    ' This applies in any comparison, so WHERE name = 'True' compares name with 1, where SQL
    ' Server compares text.
    If s IsNot Nothing AndAlso s.Value.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return "1"
    If s IsNot Nothing AndAlso s.Value.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return "0"
    Return Expr(e)
  End Function

  Public Function Expr(e As ScalarExpression) As String
    Select Case True
      Case TypeOf e Is ColumnReferenceExpression
        Dim c = CType(e, ColumnReferenceExpression)
        If c.ColumnType = ColumnType.Wildcard Then Return "*"
        Dim ids = c.MultiPartIdentifier.Identifiers
        Return String.Join(".", ids.Skip(Math.Max(0, ids.Count - 2)).Select(Function(i) Quote(i.Value)))
      Case TypeOf e Is StringLiteral : Return Quote(CType(e, StringLiteral).Value, "'"c)
      Case TypeOf e Is NullLiteral : Return "NULL"
      Case TypeOf e Is MoneyLiteral : Return CType(e, Literal).Value.TrimStart("$"c)
      Case TypeOf e Is BinaryLiteral : Return "X'" & CType(e, Literal).Value.Substring(2) & "'"
      Case TypeOf e Is Literal : Return CType(e, Literal).Value
      Case TypeOf e Is VariableReference
        Variables.Add(CType(e, VariableReference).Name)
        Return CType(e, VariableReference).Name
      Case TypeOf e Is GlobalVariableExpression
        Select Case CType(e, GlobalVariableExpression).Name.ToUpperInvariant()
          Case "@@IDENTITY" : Variables.Add("@__identity") : Return "@__identity"
          Case "@@ROWCOUNT" : Variables.Add("@__rowcount") : Return "@__rowcount"
          Case "@@TRANCOUNT" : Variables.Add("@__trancount") : Return "@__trancount"
          ' @@ERROR is always 0 and @@SPID always 51, and any other @@ name, @@VERSION included,
          ' gives this same fixed text.
          Case "@@ERROR" : Return "0"
          Case "@@SPID" : Return "51"
          Case Else : Return "'Microsoft SQL Server stand-in'"
        End Select
      Case TypeOf e Is ParenthesisExpression : Return "(" & Expr(CType(e, ParenthesisExpression).Expression) & ")"
      Case TypeOf e Is UnaryExpression
        Dim u = CType(e, UnaryExpression)
        Return If(u.UnaryExpressionType = UnaryExpressionType.Negative, "-", If(u.UnaryExpressionType = UnaryExpressionType.BitwiseNot, "~", "+")) & Expr(u.Expression)
      Case TypeOf e Is BinaryExpression
        Dim b = CType(e, BinaryExpression)
        If b.BinaryExpressionType = BinaryExpressionType.Add Then Return "tsql_add(" & Expr(b.FirstExpression) & ", " & Expr(b.SecondExpression) & ")"
        Dim op = {"-", "*", "/", "%", "&", "|"}(Array.IndexOf({BinaryExpressionType.Subtract, BinaryExpressionType.Multiply, BinaryExpressionType.Divide,
                 BinaryExpressionType.Modulo, BinaryExpressionType.BitwiseAnd, BinaryExpressionType.BitwiseOr}, b.BinaryExpressionType))
        ' SQLite gives NULL on division or modulo by zero, where SQL Server raises error 8134.
        Return "(" & Expr(b.FirstExpression) & " " & op & " " & Expr(b.SecondExpression) & ")"
      Case TypeOf e Is ScalarSubquery : Return "(" & Query(CType(e, ScalarSubquery).QueryExpression) & ")"
      Case TypeOf e Is SearchedCaseExpression
        Dim c = CType(e, SearchedCaseExpression)
        Return "CASE" & String.Concat(c.WhenClauses.Select(Function(w) " WHEN " & Bool(w.WhenExpression) & " THEN " & Expr(w.ThenExpression))) &
               If(c.ElseExpression Is Nothing, "", " ELSE " & Expr(c.ElseExpression)) & " END"
      Case TypeOf e Is SimpleCaseExpression
        Dim c = CType(e, SimpleCaseExpression)
        Return "CASE " & Expr(c.InputExpression) & String.Concat(c.WhenClauses.Select(Function(w) " WHEN " & Expr(w.WhenExpression) & " THEN " & Expr(w.ThenExpression))) &
               If(c.ElseExpression Is Nothing, "", " ELSE " & Expr(c.ElseExpression)) & " END"
      Case TypeOf e Is CoalesceExpression : Return "coalesce(" & String.Join(", ", CType(e, CoalesceExpression).Expressions.Select(Function(x) Expr(x))) & ")"
      Case TypeOf e Is NullIfExpression
        Dim n = CType(e, NullIfExpression)
        Return "nullif(" & Expr(n.FirstExpression) & ", " & Expr(n.SecondExpression) & ")"
      Case TypeOf e Is IIfCall
        Dim i = CType(e, IIfCall)
        Return "CASE WHEN " & Bool(i.Predicate) & " THEN " & Expr(i.ThenExpression) & " ELSE " & Expr(i.ElseExpression) & " END"
      Case TypeOf e Is CastCall
        Dim c = CType(e, CastCall)
        Return Cast(Expr(c.Parameter), TypeName(c.DataType), Nothing)
      Case TypeOf e Is ConvertCall
        Dim c = CType(e, ConvertCall)
        Return Cast(Expr(c.Parameter), TypeName(c.DataType), c.Style)
      Case TypeOf e Is LeftFunctionCall
        Dim p = CType(e, LeftFunctionCall).Parameters
        Return "substr(" & Expr(p(0)) & ", 1, " & Expr(p(1)) & ")"
      Case TypeOf e Is RightFunctionCall
        Dim p = CType(e, RightFunctionCall).Parameters
        Return "substr(" & Expr(p(0)) & ", -(" & Expr(p(1)) & "))"
      Case TypeOf e Is ParameterlessCall
        Return If(CType(e, ParameterlessCall).ParameterlessCallType = ParameterlessCallType.CurrentTimestamp, CurrentTime, "'dbo'")
      Case TypeOf e Is FunctionCall : Return FunctionCall(CType(e, FunctionCall))
    End Select
    Throw New SqlEngine.SqlError(50000, "The SQL Server stand-in does not run " & e.GetType().Name & ".")
  End Function

  Private Function Cast(value As String, type As String, style As ScalarExpression) As String
    Select Case Kind(type)
      ' SQLite casts non-numeric text to 0 instead of raising a conversion error.
      Case SqlEngine.ColumnType.Int, SqlEngine.ColumnType.BigInt : Return "CAST(" & value & " AS INTEGER)"
      Case SqlEngine.ColumnType.Float : Return "CAST(" & value & " AS REAL)"
      Case SqlEngine.ColumnType.Decimal : Return "round(CAST(" & value & " AS REAL), " & Scale(type) & ")"
      Case SqlEngine.ColumnType.Bit : Return "(CASE WHEN " & value & " IN (0, '0', 'false', 'False') THEN 0 WHEN " & value & " IS NULL THEN NULL ELSE 1 END)"
      Case SqlEngine.ColumnType.DateTime
        If type.ToLowerInvariant() = "date" Then Return "date(" & value & ")"
        Return value
      Case SqlEngine.ColumnType.Binary : Return "CAST(" & value & " AS BLOB)"
    End Select
    Dim styleValue = If(style Is Nothing, "", CType(style, Literal).Value)
    ' Only these four styles are formatted and no length is applied, so CONVERT(varchar(10),
    ' GETDATE(), 120) returns the full timestamp, where SQL Server returns only the date.
    Select Case styleValue
      Case "103" : Return "strftime('%d/%m/%Y', " & value & ")"
      Case "112" : Return "strftime('%Y%m%d', " & value & ")"
      Case "101" : Return "strftime('%m/%d/%Y', " & value & ")"
      Case "108" : Return "strftime('%H:%M:%S', " & value & ")"
    End Select
    Return "CAST(" & value & " AS TEXT)"
  End Function

  Private Shared Function DatePart(part As String) As String
    Select Case part.ToLowerInvariant()
      Case "year", "yy", "yyyy" : Return "year"
      Case "month", "mm", "m" : Return "month"
      Case "day", "dd", "d" : Return "day"
      Case "hour", "hh" : Return "hour"
      Case "minute", "mi", "n" : Return "minute"
      ' Week, quarter, weekday, millisecond and any other part are all treated as seconds.
      Case Else : Return "second"
    End Select
  End Function

  Private Function FunctionCall(f As FunctionCall) As String
    Dim name = f.FunctionName.Value.ToUpperInvariant()
    Dim p = f.Parameters
    Dim args = Function() String.Join(", ", p.Select(Function(x) Expr(x)))
    Select Case name
      Case "ISNULL" : Return "ifnull(" & args() & ")"
      Case "GETDATE", "SYSDATETIME", "GETUTCDATE" : Return CurrentTime
      Case "YEAR" : Return "CAST(strftime('%Y', " & Expr(p(0)) & ") AS INTEGER)"
      Case "MONTH" : Return "CAST(strftime('%m', " & Expr(p(0)) & ") AS INTEGER)"
      Case "DAY" : Return "CAST(strftime('%d', " & Expr(p(0)) & ") AS INTEGER)"
      Case "DATEPART"
        Dim format = New Dictionary(Of String, String) From {{"year", "%Y"}, {"month", "%m"}, {"day", "%d"}, {"hour", "%H"}, {"minute", "%M"}, {"second", "%S"}}
        Return "CAST(strftime('" & format(DatePart(CType(p(0), ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value)) & "', " & Expr(p(1)) & ") AS INTEGER)"
      Case "DATEADD"
        Dim part = DatePart(CType(p(0), ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value)
        ' SQLite normalises overflowing days, so adding one month to a 31st can land in the month
        ' after next, where SQL Server stops at the month's last day.
        Return "strftime('%Y-%m-%d %H:%M:%f', " & Expr(p(2)) & ", (" & Expr(p(1)) & ") || ' " & part & "')"
      Case "DATEDIFF"
        Dim part = DatePart(CType(p(0), ColumnReferenceExpression).MultiPartIdentifier.Identifiers(0).Value)
        Dim a = Expr(p(1)), b = Expr(p(2))
        Select Case part
          Case "year" : Return "(CAST(strftime('%Y', " & b & ") AS INTEGER) - CAST(strftime('%Y', " & a & ") AS INTEGER))"
          Case "month" : Return "((CAST(strftime('%Y', " & b & ") AS INTEGER) * 12 + CAST(strftime('%m', " & b & ") AS INTEGER)) - (CAST(strftime('%Y', " & a & ") AS INTEGER) * 12 + CAST(strftime('%m', " & a & ") AS INTEGER)))"
          Case "day" : Return "CAST(julianday(date(" & b & ")) - julianday(date(" & a & ")) AS INTEGER)"
          ' Hours and minutes also come here and are counted in seconds.
          Case Else : Return "CAST((julianday(" & b & ") - julianday(" & a & ")) * 86400 AS INTEGER)"
        End Select
      Case "LEN" : Return "length(rtrim(" & Expr(p(0)) & "))"
      Case "SUBSTRING" : Return "substr(" & args() & ")"
      Case "CHARINDEX" : Return "instr(" & Expr(p(1)) & ", " & Expr(p(0)) & ")"
      ' Gives 32 hex digits without the hyphens of a SQL Server uniqueidentifier.
      Case "NEWID" : Return "lower(hex(randomblob(16)))"
      Case "SCOPE_IDENTITY" : Variables.Add("@__identity") : Return "@__identity"
      ' The name is matched as given, so 'dbo.Name' finds nothing, and the type argument is
      ' ignored.
      Case "OBJECT_ID" : Return "(SELECT id FROM sysobjects WHERE name = " & Expr(p(0)) & ")"
      Case "COUNT"
        If p.Count = 1 AndAlso TypeOf p(0) Is ColumnReferenceExpression AndAlso CType(p(0), ColumnReferenceExpression).ColumnType = ColumnType.Wildcard Then Return "COUNT(*)"
        Return "COUNT(" & If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & args() & ")"
      Case "SUM", "MAX", "MIN", "AVG"
        Return name & "(" & If(f.UniqueRowFilter = UniqueRowFilter.Distinct, "DISTINCT ", "") & args() & ")"
      Case "ROUND" : Return "round(" & Expr(p(0)) & ", " & Expr(p(1)) & ")"
      Case "ABS", "UPPER", "LOWER", "LTRIM", "RTRIM", "REPLACE" : Return name.ToLowerInvariant() & "(" & args() & ")"
      ' Truncates toward zero, so FLOOR(-1.5) gives -1, where SQL Server gives -2.
      Case "FLOOR" : Return "CAST(" & Expr(p(0)) & " AS INTEGER)"
    End Select
    Throw New SqlEngine.SqlError(195, "'" & f.FunctionName.Value & "' is not a recognized built-in function name.")
  End Function
End Class
