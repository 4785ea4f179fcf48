' Stand-in for Microsoft SQL Server: runs the T-SQL of one connection on its SQLite database file.
' Each batch is parsed with ScriptDom and run statement by statement; SqlTranslator turns queries
' and expressions into SQLite. Procedures, functions, triggers and views are kept by name in
' sysobjects; EXEC runs a stored procedure's body with its parameters.
Imports System.Globalization
Imports System.IO
Imports Microsoft.SqlServer.TransactSql.ScriptDom
Imports Mono.Data.Sqlite

Public Class SqlEngine
  Implements IDisposable

  Public Enum ColumnType
    NVarChar
    Int
    BigInt
    Float
    [Decimal]
    Bit
    DateTime
    Binary
  End Enum

  Public Class Column
    Public Name As String
    Public Type As ColumnType
    Public Scale As Integer
  End Class

  ''' <summary>A result set, a row count, or an error.</summary>
  Public Class Outcome
    Public Columns As List(Of Column)
    Public Rows As New List(Of Object())
    Public RowCount As Long
    Public ErrorNumber As Integer
    Public ErrorMessage As String
  End Class

  Friend Class SqlError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
      MyBase.New(message)
      Me.Number = number
    End Sub
  End Class

  Private Class ReturnSignal
    Inherits Exception
    Public Value As Object
  End Class

  ''' <summary>The variables of a batch or a procedure call, with their declared types.</summary>
  Friend Class Scope
    Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
  End Class

  Private ReadOnly m_Connection As SqliteConnection
  Private m_TranCount As Integer
  Private m_Identity As Object = DBNull.Value
  Private m_RowCount As Long
  Private m_Depth As Integer

  Shared Sub New()
    SqliteFunction.RegisterFunction(GetType(TsqlAdd))
  End Sub

  Public Sub New(databaseFile As String)
    m_Connection = New SqliteConnection("Data Source=" & databaseFile & ";Version=3;")
    m_Connection.Open()
    Run("PRAGMA busy_timeout=30000")
    Run("PRAGMA journal_mode=WAL")
    Run("CREATE TABLE IF NOT EXISTS sysobjects (id INTEGER PRIMARY KEY AUTOINCREMENT, name TEXT COLLATE NOCASE, xtype TEXT, type TEXT, definition TEXT, crdate TEXT)")
  End Sub

  Private Sub Run(sql As String)
    Using cmd As New SqliteCommand(sql, m_Connection)
      cmd.ExecuteNonQuery()
    End Using
  End Sub

  Public Sub Dispose() Implements IDisposable.Dispose
    m_Connection.Dispose()
  End Sub

  ' ---- Entry points ------------------------------------------------------------------------

  Public Function ExecuteBatch(sql As String, parameters As Dictionary(Of String, Object)) As List(Of Outcome)
    Dim results As New List(Of Outcome)
    Dim scope As New Scope
    If parameters IsNot Nothing Then
      For Each p In parameters
        scope.Values(p.Key) = p.Value
      Next
    End If
    Try
      RunScript(Parse(sql), sql, scope, results)
    Catch ex As ReturnSignal
    Catch ex As Exception
      results.Add(Failure(ex))
    End Try
    Return results
  End Function

  Public Function ExecuteProcedure(name As String, parameters As Dictionary(Of String, Object)) As List(Of Outcome)
    Dim results As New List(Of Outcome)
    Try
      CallProcedure(name, parameters.Select(Function(p) New KeyValuePair(Of String, Object)(p.Key, p.Value)).ToList(), results)
    Catch ex As Exception
      results.Add(Failure(ex))
    End Try
    Return results
  End Function

  Private Function Failure(ex As Exception) As Outcome
    If m_TranCount > 0 Then
      Try
        Run("ROLLBACK")
      Catch
      End Try
      m_TranCount = 0
    End If
    Dim number = 50000
    Dim message = ex.Message
    If TypeOf ex Is SqlError Then
      number = CType(ex, SqlError).Number
    ElseIf message.Contains("no such table:") Then
      number = 208
      message = "Invalid object name '" & message.Substring(message.IndexOf("no such table:") + 14).Trim() & "'."
    ElseIf message.Contains("UNIQUE constraint failed") Then
      number = 2627
    End If
    Return New Outcome With {.ErrorNumber = number, .ErrorMessage = message}
  End Function

  Private Shared Function Parse(sql As String) As TSqlScript
    Dim parser As New TSql160Parser(True)
    Dim errors As IList(Of ParseError) = Nothing
    Dim fragment = parser.Parse(New StringReader(sql), errors)
    If errors.Count > 0 Then Throw New SqlError(102, "Incorrect syntax: " & errors(0).Message & " (line " & errors(0).Line & ")")
    Return CType(fragment, TSqlScript)
  End Function

  Private Sub RunScript(script As TSqlScript, sql As String, scope As Scope, results As List(Of Outcome))
    For Each batch In script.Batches
      For Each statement In batch.Statements
        Execute(statement, sql, scope, results)
      Next
    Next
  End Sub

  ' ---- Statements --------------------------------------------------------------------------

  Private Sub Execute(statement As TSqlStatement, sql As String, scope As Scope, results As List(Of Outcome))
    Select Case True
      Case TypeOf statement Is SelectStatement : DoSelect(CType(statement, SelectStatement), scope, results)
      Case TypeOf statement Is InsertStatement, TypeOf statement Is UpdateStatement, TypeOf statement Is DeleteStatement
        Dim tx As New SqlTranslator
        Dim text = tx.Statement(statement)
        Dim count = NonQuery(text, tx, scope)
        ' The identity is set from last_insert_rowid even for a table without an identity column,
        ' where SQL Server sets @@IDENTITY to NULL.
        If TypeOf statement Is InsertStatement AndAlso count > 0 Then m_Identity = Scalar("SELECT last_insert_rowid()", New SqlTranslator, scope)
        m_RowCount = count
        results.Add(New Outcome With {.RowCount = count})
      Case TypeOf statement Is DeclareVariableStatement
        For Each d In CType(statement, DeclareVariableStatement).Declarations
          Dim type = SqlTranslator.TypeName(d.DataType)
          scope.Types(d.VariableName.Value) = type
          scope.Values(d.VariableName.Value) = If(d.Value Is Nothing, DBNull.Value, Coerce(Evaluate(d.Value, scope), type))
        Next
      Case TypeOf statement Is SetVariableStatement
        Dim s = CType(statement, SetVariableStatement)
        Dim value = Evaluate(s.Expression, scope)
        If s.AssignmentKind = AssignmentKind.AddEquals Then value = TsqlAdd.Add(Lookup(scope, s.Variable.Name), value)
        Assign(scope, s.Variable.Name, value)
      Case TypeOf statement Is IfStatement
        Dim s = CType(statement, IfStatement)
        If Test(s.Predicate, scope) Then
          Execute(s.ThenStatement, sql, scope, results)
        ElseIf s.ElseStatement IsNot Nothing Then
          Execute(s.ElseStatement, sql, scope, results)
        End If
      Case TypeOf statement Is WhileStatement
        Dim s = CType(statement, WhileStatement)
        Dim guard = 0
        While Test(s.Predicate, scope)
          guard += 1
          ' SQL Server puts no limit on iterations; this stub fails after a million.
          If guard > 1000000 Then Throw New SqlError(50000, "WHILE loop did not end.")
          Execute(s.Statement, sql, scope, results)
        End While
      Case TypeOf statement Is BeginEndBlockStatement
        For Each inner In CType(statement, BeginEndBlockStatement).StatementList.Statements
          Execute(inner, sql, scope, results)
        Next
      Case TypeOf statement Is BeginTransactionStatement
        If m_TranCount = 0 Then Run("BEGIN")
        m_TranCount += 1
      Case TypeOf statement Is CommitTransactionStatement
        If m_TranCount = 0 Then Throw New SqlError(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        m_TranCount -= 1
        If m_TranCount = 0 Then Run("COMMIT")
      Case TypeOf statement Is RollbackTransactionStatement
        If m_TranCount = 0 Then Throw New SqlError(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        Run("ROLLBACK")
        m_TranCount = 0
      Case TypeOf statement Is CreateTableStatement
        Dim s = CType(statement, CreateTableStatement)
        Dim name = s.SchemaObjectName.BaseIdentifier.Value
        If ObjectExists(name) Then Throw New SqlError(2714, "There is already an object named '" & name & "' in the database.")
        Run(SqlTranslator.CreateTable(s))
        Run("INSERT INTO sysobjects (name, xtype, type, crdate) VALUES (" & SqlTranslator.Quote(name, "'"c) & ", 'U', 'U', datetime('now','localtime'))")
      Case TypeOf statement Is AlterTableAddTableElementStatement
        Dim s = CType(statement, AlterTableAddTableElementStatement)
        For Each c In s.Definition.ColumnDefinitions
          Run("ALTER TABLE " & SqlTranslator.Quote(s.SchemaObjectName.BaseIdentifier.Value) & " ADD COLUMN " & SqlTranslator.ColumnDefinition(c, False))
        Next
      Case TypeOf statement Is DropTableStatement
        For Each o In CType(statement, DropTableStatement).Objects
          ' IF EXISTS is always added, so dropping a missing table succeeds quietly, where SQL
          ' Server raises error 3701.
          Run("DROP TABLE IF EXISTS " & SqlTranslator.Quote(o.BaseIdentifier.Value))
          Run("DELETE FROM sysobjects WHERE name = " & SqlTranslator.Quote(o.BaseIdentifier.Value, "'"c))
        Next
      Case TypeOf statement Is TruncateTableStatement
        ' A plain DELETE, so an AUTOINCREMENT identity goes on from its last value, whereas
        ' TRUNCATE TABLE in SQL Server reseeds the identity.
        Run("DELETE FROM " & SqlTranslator.Quote(CType(statement, TruncateTableStatement).TableName.BaseIdentifier.Value))
      Case TypeOf statement Is ProcedureStatementBody, TypeOf statement Is FunctionStatementBody,
           TypeOf statement Is TriggerStatementBody, TypeOf statement Is ViewStatementBody
        StoreObject(statement, sql)
      Case TypeOf statement Is DropObjectsStatement
        ' Deletes the row whatever its type and stays silent when the name is absent, where SQL
        ' Server raises an error.
        For Each o In CType(statement, DropObjectsStatement).Objects
          Run("DELETE FROM sysobjects WHERE name = " & SqlTranslator.Quote(o.BaseIdentifier.Value, "'"c))
        Next
      Case TypeOf statement Is ExecuteStatement
        DoExecute(CType(statement, ExecuteStatement), scope, results)
      Case TypeOf statement Is ReturnStatement
        Dim s = CType(statement, ReturnStatement)
        Throw New ReturnSignal With {.Value = If(s.Expression Is Nothing, 0, Evaluate(s.Expression, scope))}
      ' PRINT messages and these SET and USE statements are accepted and dropped; SQL Server would
      ' send the message or apply the setting.
      Case TypeOf statement Is PrintStatement, TypeOf statement Is PredicateSetStatement, TypeOf statement Is SetOnOffStatement,
           TypeOf statement Is UseStatement, TypeOf statement Is SetTransactionIsolationLevelStatement
      Case Else
        Throw New SqlError(50000, "The SQL Server stand-in does not run " & statement.GetType().Name & ".")
    End Select
  End Sub

  Private Sub DoSelect(s As SelectStatement, scope As Scope, results As List(Of Outcome))
    Dim spec = TryCast(s.QueryExpression, QuerySpecification)
    Dim tx As New SqlTranslator
    If spec IsNot Nothing AndAlso spec.SelectElements.Count > 0 AndAlso TypeOf spec.SelectElements(0) Is SelectSetVariable Then
      Dim outcome = Query(tx.Query(spec), tx, scope)
      For Each row In outcome.Rows
        For i = 0 To spec.SelectElements.Count - 1
          Assign(scope, CType(spec.SelectElements(i), SelectSetVariable).Variable.Name, row(i))
        Next
      Next
      m_RowCount = outcome.Rows.Count
      results.Add(New Outcome With {.RowCount = outcome.Rows.Count})
      Return
    End If
    ' An INTO clause on the SELECT is not read, so SELECT ... INTO returns rows and creates no
    ' table.
    Dim result = Query(tx.Query(s.QueryExpression), tx, scope)
    m_RowCount = result.Rows.Count
    result.RowCount = result.Rows.Count
    results.Add(result)
  End Sub

  Private Sub DoExecute(s As ExecuteStatement, scope As Scope, results As List(Of Outcome))
    Dim entity = s.ExecuteSpecification.ExecutableEntity
    If TypeOf entity Is ExecutableStringList Then
      Dim text = String.Concat(CType(entity, ExecutableStringList).Strings.Select(Function(e) Convert.ToString(Evaluate(e, scope))))
      RunScript(Parse(text), text, New Scope, results)
      Return
    End If
    Dim procedure = CType(entity, ExecutableProcedureReference)
    Dim name = procedure.ProcedureReference.ProcedureReference.Name.BaseIdentifier.Value
    Dim arguments As New List(Of KeyValuePair(Of String, Object))
    For Each p In procedure.Parameters
      arguments.Add(New KeyValuePair(Of String, Object)(If(p.Variable Is Nothing, Nothing, p.Variable.Name), Evaluate(p.ParameterValue, scope)))
    Next
    Dim value = CallProcedure(name, arguments, results)
    If s.ExecuteSpecification.Variable IsNot Nothing Then Assign(scope, s.ExecuteSpecification.Variable.Name, value)
  End Sub

  Private Function CallProcedure(name As String, arguments As List(Of KeyValuePair(Of String, Object)), results As List(Of Outcome)) As Object
    Dim definition = Scalar("SELECT definition FROM sysobjects WHERE xtype = 'P' AND name = " & SqlTranslator.Quote(name, "'"c), New SqlTranslator, New Scope)
    If definition Is Nothing OrElse TypeOf definition Is DBNull Then Throw New SqlError(2812, "Could not find stored procedure '" & name & "'.")
    Dim text = CStr(definition)
    Dim body = CType(Parse(text).Batches(0).Statements(0), ProcedureStatementBody)
    Dim scope As New Scope
    ' An argument naming no declared parameter is ignored, and a parameter given neither value nor
    ' default is NULL, where SQL Server raises an error for each; OUTPUT parameters are never
    ' copied back to the caller.
    For i = 0 To body.Parameters.Count - 1
      Dim p = body.Parameters(i)
      Dim type = SqlTranslator.TypeName(p.DataType)
      scope.Types(p.VariableName.Value) = type
      Dim value As Object = If(p.Value Is Nothing, DBNull.Value, Evaluate(p.Value, New Scope))
      Dim named = arguments.FirstOrDefault(Function(a) String.Equals(a.Key, p.VariableName.Value, StringComparison.OrdinalIgnoreCase))
      If named.Key IsNot Nothing Then
        value = named.Value
      ElseIf i < arguments.Count AndAlso arguments(i).Key Is Nothing Then
        value = arguments(i).Value
      End If
      scope.Values(p.VariableName.Value) = Coerce(value, type)
    Next
    If m_Depth >= 32 Then Throw New SqlError(217, "Maximum stored procedure nesting level exceeded (limit 32).")
    m_Depth += 1
    Try
      For Each statement In body.StatementList.Statements
        Execute(statement, text, scope, results)
      Next
    Catch ex As ReturnSignal
      Return ex.Value
    Finally
      m_Depth -= 1
    End Try
    Return 0
  End Function

  Private Sub StoreObject(statement As TSqlStatement, sql As String)
    Dim name As SchemaObjectName, xtype As String
    Select Case True
      Case TypeOf statement Is ProcedureStatementBody
        name = CType(statement, ProcedureStatementBody).ProcedureReference.Name : xtype = "P"
      Case TypeOf statement Is FunctionStatementBody
        name = CType(statement, FunctionStatementBody).Name : xtype = "FN"
      Case TypeOf statement Is TriggerStatementBody
        name = CType(statement, TriggerStatementBody).Name : xtype = "TR"
      Case Else
        name = CType(statement, ViewStatementBody).SchemaObjectName : xtype = "V"
    End Select
    Dim isCreate = statement.GetType().Name.StartsWith("Create") AndAlso Not statement.GetType().Name.StartsWith("CreateOrAlter")
    Dim isAlter = statement.GetType().Name.StartsWith("Alter")
    Dim objectName = name.BaseIdentifier.Value
    If isCreate AndAlso ObjectExists(objectName) Then Throw New SqlError(2714, "There is already an object named '" & objectName & "' in the database.")
    If isAlter AndAlso Not ObjectExists(objectName) Then Throw New SqlError(208, "Invalid object name '" & objectName & "'.")
    Dim text = sql.Substring(statement.StartOffset, statement.FragmentLength)
    Dim tx As New SqlTranslator
    Dim scope As New Scope
    scope.Values("@__text") = text
    Run("DELETE FROM sysobjects WHERE name = " & SqlTranslator.Quote(objectName, "'"c))
    tx.Variables.Add("@__text")
    NonQuery("INSERT INTO sysobjects (name, xtype, type, definition, crdate) VALUES (" & SqlTranslator.Quote(objectName, "'"c) & ", '" & xtype & "', '" & xtype & "', @__text, datetime('now','localtime'))", tx, scope)
  End Sub

  Private Function ObjectExists(name As String) As Boolean
    Return Convert.ToInt64(Scalar("SELECT COUNT(*) FROM sysobjects WHERE name = " & SqlTranslator.Quote(name, "'"c), New SqlTranslator, New Scope)) > 0
  End Function

  ' ---- Expressions and variables -----------------------------------------------------------

  Private Function Evaluate(expression As ScalarExpression, scope As Scope) As Object
    Dim tx As New SqlTranslator
    Return Scalar("SELECT " & tx.Expr(expression), tx, scope)
  End Function

  Private Function Test(predicate As BooleanExpression, scope As Scope) As Boolean
    Dim tx As New SqlTranslator
    Return Convert.ToInt64(Scalar("SELECT CASE WHEN " & tx.Bool(predicate) & " THEN 1 ELSE 0 END", tx, scope)) = 1
  End Function

  Private Shared Function Lookup(scope As Scope, name As String) As Object
    Dim value As Object = Nothing
    If Not scope.Values.TryGetValue(name, value) Then Throw New SqlError(137, "Must declare the scalar variable """ & name & """.")
    Return value
  End Function

  Private Shared Sub Assign(scope As Scope, name As String, value As Object)
    Lookup(scope, name)
    Dim type As String = Nothing
    scope.Types.TryGetValue(name, type)
    scope.Values(name) = Coerce(value, type)
  End Sub

  ''' <summary>Converts a value to the storage form of a declared T-SQL type.</summary>
  Private Shared Function Coerce(value As Object, type As String) As Object
    If value Is Nothing OrElse TypeOf value Is DBNull OrElse type Is Nothing Then Return If(value, DBNull.Value)
    Select Case SqlTranslator.Kind(type)
      ' A value outside the int range stays a Long, where SQL Server raises an arithmetic overflow
      ' error.
      Case ColumnType.Int, ColumnType.BigInt
        Return Convert.ToInt64(Math.Truncate(Convert.ToDouble(value, CultureInfo.InvariantCulture)))
      Case ColumnType.Bit
        If TypeOf value Is String Then Return If(CStr(value).Equals("true", StringComparison.OrdinalIgnoreCase) OrElse CStr(value) = "1", 1L, 0L)
        Return If(Convert.ToDouble(value) <> 0, 1L, 0L)
      ' Decimal and money become Double, with no rounding to the declared scale.
      Case ColumnType.Float, ColumnType.Decimal
        Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
      ' The declared length is not applied, so an nvarchar(5) variable keeps a longer string
      ' whole, where SQL Server cuts it to five characters.
      Case ColumnType.NVarChar
        Return Convert.ToString(value, CultureInfo.InvariantCulture)
      Case Else
        Return value
    End Select
  End Function

  Private Function NewCommand(sql As String, tx As SqlTranslator, scope As Scope) As SqliteCommand
    Dim cmd As New SqliteCommand(sql, m_Connection)
    For Each name In tx.Variables
      Dim value As Object
      Select Case name.ToLowerInvariant()
        Case "@__identity" : value = m_Identity
        Case "@__rowcount" : value = m_RowCount
        Case "@__trancount" : value = m_TranCount
        Case Else : value = Lookup(scope, name)
      End Select
      cmd.Parameters.Add(New SqliteParameter(name, Storage(value)))
    Next
    Return cmd
  End Function

  ''' <summary>The form a .NET value takes in SQLite: numbers, text, bytes or null.</summary>
  Friend Shared Function Storage(value As Object) As Object
    Select Case True
      Case value Is Nothing : Return DBNull.Value
      Case TypeOf value Is Boolean : Return If(CBool(value), 1L, 0L)
      Case TypeOf value Is Decimal, TypeOf value Is Single : Return Convert.ToDouble(value)
      Case TypeOf value Is Integer, TypeOf value Is Short, TypeOf value Is Byte : Return Convert.ToInt64(value)
      Case TypeOf value Is DateTime : Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture)
      Case TypeOf value Is Guid : Return value.ToString()
      Case Else : Return value
    End Select
  End Function

  Private Function NonQuery(sql As String, tx As SqlTranslator, scope As Scope) As Integer
    Using cmd = NewCommand(sql, tx, scope)
      Return cmd.ExecuteNonQuery()
    End Using
  End Function

  Private Function Scalar(sql As String, tx As SqlTranslator, scope As Scope) As Object
    Using cmd = NewCommand(sql, tx, scope)
      Using reader = cmd.ExecuteReader()
        If Not reader.Read() Then Return DBNull.Value
        Return RawValue(reader, 0)
      End Using
    End Using
  End Function

  Private Shared Function RawValue(reader As SqliteDataReader, i As Integer) As Object
    If reader.IsDBNull(i) Then Return DBNull.Value
    Try
      Dim value = reader.GetValue(i)
      If TypeOf value Is Integer OrElse TypeOf value Is Short OrElse TypeOf value Is Byte Then Return Convert.ToInt64(value)
      Return value
    Catch ex As FormatException
      Return reader.GetString(i)
    End Try
  End Function

  ''' <summary>Runs a query and types its columns as SQL Server would send them.</summary>
  Private Function Query(sql As String, tx As SqlTranslator, scope As Scope) As Outcome
    Dim outcome As New Outcome With {.Columns = New List(Of Column)}
    Using cmd = NewCommand(sql, tx, scope)
      Using reader = cmd.ExecuteReader()
        Dim declared As New List(Of String)
        For i = 0 To reader.FieldCount - 1
          Dim name = reader.GetName(i)
          outcome.Columns.Add(New Column With {.Name = If(name.StartsWith("__expr"), "", name)})
          declared.Add(reader.GetDataTypeName(i))
        Next
        While reader.Read()
          Dim row(reader.FieldCount - 1) As Object
          For i = 0 To reader.FieldCount - 1
            row(i) = RawValue(reader, i)
          Next
          outcome.Rows.Add(row)
        End While
        For i = 0 To outcome.Columns.Count - 1
          TypeColumn(outcome, i, declared(i))
        Next
      End Using
    End Using
    Return outcome
  End Function

  ''' <summary>
  ''' Where SQLite reports no declared type, as for an expression, the type comes from the returned
  ''' values, so one expression can arrive as int in one result and as bigint, float or nvarchar in
  ''' another.
  ''' </summary>
  Private Shared Sub TypeColumn(outcome As Outcome, i As Integer, declared As String)
    Dim col = outcome.Columns(i)
    Dim values = outcome.Rows.Select(Function(r) r(i)).Where(Function(v) Not TypeOf v Is DBNull).ToList()
    If Not String.IsNullOrEmpty(declared) Then
      col.Type = SqlTranslator.Kind(declared)
      col.Scale = SqlTranslator.Scale(declared)
    ElseIf values.Count = 0 Then
      col.Type = ColumnType.NVarChar
    ElseIf values.All(Function(v) TypeOf v Is Long) Then
      col.Type = If(values.All(Function(v) CLng(v) >= Integer.MinValue AndAlso CLng(v) <= Integer.MaxValue), ColumnType.Int, ColumnType.BigInt)
    ElseIf values.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Double) Then
      col.Type = ColumnType.Float
    ElseIf values.All(Function(v) TypeOf v Is Byte()) Then
      col.Type = ColumnType.Binary
    Else
      col.Type = ColumnType.NVarChar
    End If
    ' A value that does not fit the declared type is sent as text, as it is stored.
    For Each row In outcome.Rows
      If TypeOf row(i) Is DBNull Then Continue For
      Dim converted = ToColumn(row(i), col.Type)
      If converted Is Nothing Then
        col.Type = ColumnType.NVarChar
        For Each r In outcome.Rows
          If Not TypeOf r(i) Is DBNull Then r(i) = Convert.ToString(r(i), CultureInfo.InvariantCulture)
        Next
        Exit For
      End If
      row(i) = converted
    Next
  End Sub

  Private Shared Function ToColumn(value As Object, type As ColumnType) As Object
    Try
      Select Case type
        Case ColumnType.Int
          Dim d = Convert.ToDouble(value, CultureInfo.InvariantCulture)
          If d < Integer.MinValue OrElse d > Integer.MaxValue Then Return Nothing
          Return CInt(Math.Truncate(d))
        Case ColumnType.BigInt : Return Convert.ToInt64(Math.Truncate(Convert.ToDouble(value, CultureInfo.InvariantCulture)))
        Case ColumnType.Float : Return Convert.ToDouble(value, CultureInfo.InvariantCulture)
        Case ColumnType.Decimal : Return Convert.ToDecimal(value, CultureInfo.InvariantCulture)
        Case ColumnType.Bit
          If TypeOf value Is String Then
            Dim s = CStr(value).Trim()
            If s.Equals("true", StringComparison.OrdinalIgnoreCase) Then Return True
            If s.Equals("false", StringComparison.OrdinalIgnoreCase) Then Return False
          End If
          Return Convert.ToDouble(value, CultureInfo.InvariantCulture) <> 0
        Case ColumnType.DateTime
          If TypeOf value Is DateTime Then Return value
          If Not TypeOf value Is String Then Return Nothing
          Dim d As DateTime
          If DateTime.TryParse(CStr(value), CultureInfo.InvariantCulture, DateTimeStyles.None, d) Then Return d
          Return Nothing
        Case ColumnType.Binary
          Return If(TypeOf value Is Byte(), value, Nothing)
        Case Else
          If TypeOf value Is Byte() Then Return Nothing
          Return Convert.ToString(value, CultureInfo.InvariantCulture)
      End Select
    Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
      Return Nothing
    End Try
  End Function
End Class

''' <summary>T-SQL "+": joins two strings, adds two numbers.</summary>
<SqliteFunction(Name:="tsql_add", Arguments:=2, FuncType:=FunctionType.Scalar)>
Public Class TsqlAdd
  Inherits SqliteFunction

  Public Overrides Function Invoke(args As Object()) As Object
    Return Add(args(0), args(1))
  End Function

  Public Shared Function Add(a As Object, b As Object) As Object
    If a Is Nothing OrElse b Is Nothing OrElse TypeOf a Is DBNull OrElse TypeOf b Is DBNull Then Return DBNull.Value
    If TypeOf a Is String AndAlso TypeOf b Is String Then Return CStr(a) & CStr(b)
    Dim x, y As Double
    If Not Double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, x) OrElse
       Not Double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, y) Then
      ' A datetime, stored as text, also fails here, where SQL Server adds days to it; and 1 +
      ' '1.5' gives 2.5 instead of SQL Server's conversion error.
      Throw New InvalidCastException("Conversion failed when converting the value '" & Convert.ToString(If(TypeOf a Is String, a, b)) & "' to a number.")
    End If
    If TypeOf a Is Long AndAlso TypeOf b Is Long Then Return CLng(a) + CLng(b)
    If (TypeOf a Is Long OrElse TypeOf a Is String) AndAlso (TypeOf b Is Long OrElse TypeOf b Is String) AndAlso x = Math.Truncate(x) AndAlso y = Math.Truncate(y) Then Return CLng(x + y)
    Return x + y
  End Function
End Class
