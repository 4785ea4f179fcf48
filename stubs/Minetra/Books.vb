' Stand-in for the maker's eBook framework (LORVAVEX.MINETRA.CoreFoundation.eBook), which cannot be
' had. A book is a registered document type: a row of dbCONF_BLOQ (des_bloq = name, FOL_ACT = last
' folio, tabla_enc/tabla_det = its tables, id_template) and a header table with the standard
' columns (cve_enc, cve_bloq, num_doc, fha_alta, usuario, actualizado, numdocpadre, blqpadre,
' cont_enc) plus its template's fields. num_doc is the folio of a live document and its negative
' once deleted. Only the members the project calls.
Imports System.Data.SqlClient
Imports System.Drawing
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
  Public Class CLS_BookInfo
    Public Enum eStatus
      Closed = 0
      Open = 1
    End Enum

    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property HeaderTableName As String = ""
    Public Property DetailTableName As String = ""
    Public Property TemplateId As Integer
    Public Property ActualFolio As Integer
    Public Property InitialFolio As Integer
    Public Property LastUser As String = ""
    Public Property Status As eStatus = eStatus.Open
    Public Property IsForModule As Boolean
    Public Property ModuleName As String = ""
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
  ''' <summary>A field and its value for InsertinBook and UpdateinBook.</summary>
  Public Class CLS_FieldValues
    Public Property FieldName As String
    Public Property Value As Object
    Public Property FieldType As eBook.DataLayer.ModEnums.FieldType

    Public Sub New(fieldName As String, value As Object, Optional fieldType As eBook.DataLayer.ModEnums.FieldType = eBook.DataLayer.ModEnums.FieldType.type_nvarchar)
      Me.FieldName = fieldName
      Me.Value = value
      Me.FieldType = fieldType
    End Sub

    ''' <summary>The value as the column of its type takes it; an empty number or date is NULL.</summary>
    Friend Function ParameterValue() As Object
      If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return DBNull.Value
      Select Case FieldType
        Case eBook.DataLayer.ModEnums.FieldType.type_numeric, eBook.DataLayer.ModEnums.FieldType.Integer_Number
          Return If(IsNumeric(Value), CDec(Value), DBNull.Value)
        Case eBook.DataLayer.ModEnums.FieldType.type_bit
          If TypeOf Value Is String Then Return CStr(Value).Trim() = "1" OrElse CStr(Value).Trim().Equals("true", StringComparison.OrdinalIgnoreCase)
          Return CBool(Value)
        Case eBook.DataLayer.ModEnums.FieldType.Date
          Return If(IsDate(Value), CDate(Value), DBNull.Value)
        Case Else
          Return Value.ToString()
      End Select
    End Function
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
  Public Module ModEnums
    Public Enum FieldType
      type_varchar
      type_nvarchar
      type_numeric
      type_bit
      Integer_Number
      [Date]
      [Char]
    End Enum
  End Module

  ''' <summary>The book catalogue: book name to its tables.</summary>
  Public Class CLS_MAESTRA
    Public Property ConnectionString As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

    Public Function GetHeaderTableName(bookName As String) As String
      Return BookStore.TableName(ConnectionString, bookName, "tabla_enc")
    End Function

    Public Function GetDetailTableName(bookName As String) As String
      Return BookStore.TableName(ConnectionString, bookName, "tabla_det")
    End Function
  End Class

  Public Module Functions
    Public Function GetHeaderTableName(bookName As String) As String
      Return New CLS_MAESTRA().GetHeaderTableName(bookName)
    End Function

    ''' <summary>Adds a document to the book with the next folio and returns that num_doc.</summary>
    Public Function InsertinBook(bookName As String, values As List(Of CLS_FieldValues), Optional detailValues As Object = Nothing, Optional connectionString As String = Nothing) As Integer
      Dim cs = If(connectionString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
      Dim book = New CLS_Book(cs).GetBook(bookName)
      If book Is Nothing Then Throw New Exception("No existe el book " & bookName)
      Dim fields = values.Where(Function(v) Not v.FieldName.Equals("num_doc", StringComparison.OrdinalIgnoreCase)).ToList()
      Dim row = BookStore.StandardValues(cs, book)
      For Each f In fields
        row(f.FieldName) = f.ParameterValue()
      Next
      BookStore.Insert(cs, book.HeaderTableName, row)
      Return CInt(row("num_doc"))
    End Function

    ''' <summary>Writes the values into the live document num_doc = id; returns the rows changed.</summary>
    Public Function UpdateinBook(bookName As String, values As List(Of CLS_FieldValues), Optional detailValues As Object = Nothing, Optional id As Integer = 0, Optional connectionString As String = Nothing) As Integer
      Dim cs = If(connectionString, PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
      Dim book = New CLS_Book(cs).GetBook(bookName)
      If book Is Nothing Then Throw New Exception("No existe el book " & bookName)
      Dim fields = values.Where(Function(v) Not v.FieldName.Equals("num_doc", StringComparison.OrdinalIgnoreCase)).ToList()
      Dim sets = fields.Select(Function(f, i) "[" & f.FieldName & "] = @p" & (i + 1))
      Dim args = New Object() {id}.Concat(fields.Select(Function(f) f.ParameterValue())).ToArray()
      Return Db.Execute(cs, "UPDATE [" & book.HeaderTableName & "] SET " & String.Join(", ", sets) & ", actualizado = 1 WHERE num_doc = @p0 AND num_doc > 0", args)
    End Function
  End Module
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
  Public Class CLS_Template_Fields
    Friend Property Id As Integer
    Friend Property TemplateId As Integer
    Public Property FieldName As String = ""
    Public Property Description As String = ""
    Public Property FieldType As String = "TEXTO"
    Public Property Letter As String = ""
    Public Property Coord_X As Integer
    Public Property Coord_Y As Integer
    Public Property TabIndex As Integer
    Public Property Width As Integer
    Public Property Length As Integer
    Public Property BaseField As Integer
    Public Property isMandatory As Boolean
    Public Property isKeyField As Boolean
    Public Property BindingField As String = ""
    Public Property Hide As Boolean
    Public Property MultiLine As Boolean
    Public Property Read_Only As Boolean
    Public Property IsEmail As Boolean
    Public Property ActualizaChecka As Boolean
    Public Property DefaultValue As String = ""
    Public Property SectionType As Char = "E"c
    Public Property Documentation As String = ""

    ''' <summary>The SQL Server type of the field's column.</summary>
    Friend Function SqlType() As String
      Select Case FieldType.ToUpperInvariant()
        Case "NUMERO" : Return "decimal(18,4)"
        Case "FECHA" : Return "datetime"
        Case "SINO" : Return "bit"
        Case "CLAVE" : Return "nvarchar(50)"
        Case "ARCHIVO" : Return "nvarchar(500)"
        Case Else : Return "nvarchar(" & If(Length > 0 AndAlso Length <= 4000, Length, 255) & ")"
      End Select
    End Function
  End Class

  Public Class CLS_Template_Field_Collection
    Inherits List(Of CLS_Template_Fields)
  End Class

  ''' <summary>A book's template (or a view over it): named by its Description.</summary>
  Public Class CLS_Template
    Public Property Id As Integer
    Public Property Description As String = ""
    Public Property Version As String = ""
    Public Property BookId As Integer
    Public Property ParentTemplate As Integer
    Public Property Fields As New CLS_Template_Field_Collection

    Public Sub New()
    End Sub

    Public Sub New(name As String)
      Description = name
      Load(Store.FindAll(Of CLS_Template)("Description = @p0", name).FirstOrDefault())
    End Sub

    Public Sub New(templateId As Integer)
      Load(Store.FindAll(Of CLS_Template)("Id = @p0", templateId).FirstOrDefault())
    End Sub

    Private Sub Load(stored As CLS_Template)
      If stored Is Nothing Then Return
      Id = stored.Id : Description = stored.Description : Version = stored.Version : BookId = stored.BookId : ParentTemplate = stored.ParentTemplate
      Fields.AddRange(Store.FindAll(Of CLS_Template_Fields)("TemplateId = @p0 ORDER BY Id", Id))
    End Sub

    ''' <summary>Writes the template and replaces its fields; returns its Id.</summary>
    Friend Function SaveTemplate() As Integer
      Id = Store.Save(Me, GetType(CLS_Template))
      Store.Delete(Of CLS_Template_Fields)("TemplateId = @p0", Id)
      For Each f In Fields
        f.Id = 0
        f.TemplateId = Id
        Store.Save(f)
      Next
      Return Id
    End Function
  End Class

  ''' <summary>A layout of a book's fields, kept as a template whose ParentTemplate is the book's.</summary>
  Public Class CLS_View
    Inherits CLS_Template

    Public Function Save() As Integer
      Return SaveTemplate()
    End Function
  End Class

  Public Class CLS_BookStructure
    Public ReadOnly Property AssemblyName As String
    Public ReadOnly Property BookInfo As CLS_BookInfo
    Public ReadOnly Property Description As String
    Public ReadOnly Property Template As CLS_Template

    Public Sub New(assemblyName As String, bookInfo As CLS_BookInfo, description As String, template As CLS_Template)
      Me.AssemblyName = assemblyName
      Me.BookInfo = bookInfo
      Me.Description = description
      Me.Template = template
    End Sub
  End Class

  Public Class CLS_Book
    Private ReadOnly m_ConnectionString As String

    Public Sub New()
      Me.New(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
    End Sub

    Friend Sub New(connectionString As String)
      m_ConnectionString = connectionString
    End Sub

    Public Function ChkifBookExists(bookName As String) As Boolean
      Return GetId(bookName) > 0
    End Function

    Public Function GetId(bookName As String) As Integer
      Dim book = GetBook(bookName)
      Return If(book Is Nothing, 0, book.Id)
    End Function

    Public Function GetBook(bookName As String) As CLS_BookInfo
      Return BookStore.Find(m_ConnectionString, "des_bloq = @p0", bookName)
    End Function

    Public Function GetBook(bookId As Integer) As CLS_BookInfo
      Return BookStore.Find(m_ConnectionString, "cve_bloq = @p0", bookId)
    End Function

    Public Function GetLastAssignedDocumentNumber(bookName As String) As Integer
      Dim book = GetBook(bookName)
      Return If(book Is Nothing, 0, book.ActualFolio)
    End Function

    ''' <summary>Registers the book and creates its tables; for a book that exists, adds the fields it lacks.</summary>
    Public Function CreateBook(bookStructure As CLS_BookStructure) As Integer
      Dim info = bookStructure.BookInfo
      Dim template = bookStructure.Template
      Dim existing = GetBook(info.Name)
      If existing IsNot Nothing Then
        Dim present = Db.Table(m_ConnectionString, "SELECT TOP 0 * FROM [" & existing.HeaderTableName & "]").Columns
        For Each f In template.Fields.Where(Function(x) x.SectionType <> "D"c AndAlso Not present.Contains(x.FieldName))
          Db.Execute(m_ConnectionString, "ALTER TABLE [" & existing.HeaderTableName & "] ADD [" & f.FieldName & "] " & f.SqlType())
        Next
        Dim stored As New CLS_Template(existing.TemplateId)
        For Each f In template.Fields.Where(Function(x) Not stored.Fields.Any(Function(s) s.FieldName.Equals(x.FieldName, StringComparison.OrdinalIgnoreCase)))
          stored.Fields.Add(f)
        Next
        stored.SaveTemplate()
        Return existing.Id
      End If

      If String.IsNullOrEmpty(template.Description) Then template.Description = info.Name
      Dim id = CInt(Db.Scalar(m_ConnectionString, "INSERT INTO dbCONF_BLOQ (des_bloq, descripcion, FOL_ACT, FOL_INI, usuario, estatus, es_modulo, modulo, fha_alta) " &
                              "VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, GETDATE()); SELECT @@IDENTITY",
                              info.Name, If(info.Description, ""), Math.Max(0, info.ActualFolio - 1), info.InitialFolio, If(info.LastUser, ""), CInt(info.Status),
                              info.IsForModule, If(String.IsNullOrEmpty(info.ModuleName), bookStructure.AssemblyName, info.ModuleName)))
      Dim header = If(String.IsNullOrEmpty(info.HeaderTableName), "dbenc" & id, info.HeaderTableName)
      Dim detail = "dbdet" & id
      template.BookId = id
      Dim templateId = template.SaveTemplate()
      Db.Execute(m_ConnectionString, "UPDATE dbCONF_BLOQ SET tabla_enc = @p0, tabla_det = @p1, id_template = @p2 WHERE cve_bloq = @p3", header, detail, templateId, id)

      Dim headerFields = template.Fields.Where(Function(f) f.SectionType <> "D"c).Select(Function(f) ", [" & f.FieldName & "] " & f.SqlType())
      Db.Execute(m_ConnectionString, "CREATE TABLE [" & header & "] (cve_enc int IDENTITY(1,1) PRIMARY KEY, cve_bloq int, num_doc int, fha_alta datetime, " &
                 "usuario nvarchar(50), actualizado bit, numdocpadre int, blqpadre int, cont_enc int" & String.Concat(headerFields) & ")")
      Dim detailFields = template.Fields.Where(Function(f) f.SectionType = "D"c).Select(Function(f) ", [" & f.FieldName & "] " & f.SqlType())
      If detailFields.Any() Then
        Db.Execute(m_ConnectionString, "CREATE TABLE [" & detail & "] (cve_det int IDENTITY(1,1) PRIMARY KEY, cve_enc int, num_doc int" & String.Concat(detailFields) & ")")
      End If
      Return id
    End Function
  End Class

  ''' <summary>One document of a book: SetNumDocto loads it into dtEnc; Save writes new and changed rows.</summary>
  Public Class CLS_Book_Document
    Private ReadOnly m_Book As CLS_BookInfo
    Private ReadOnly m_ConnectionString As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
    Public Property dtEnc As DataTable

    Public Sub New(book As CLS_BookInfo)
      m_Book = book
      dtEnc = Db.Table(m_ConnectionString, "SELECT TOP 0 * FROM [" & book.HeaderTableName & "]")
    End Sub

    Public Sub SetNumDocto(numDoc As Integer)
      dtEnc = Db.Table(m_ConnectionString, "SELECT * FROM [" & m_Book.HeaderTableName & "] WHERE num_doc = @p0", numDoc)
    End Sub

    Public Function Save() As Integer
      Return BookStore.SaveRows(m_ConnectionString, m_Book, dtEnc)
    End Function
  End Class

  ''' <summary>The header rows of a book that match a filter; Update writes the rows added or changed.</summary>
  Public Class CLS_BookDataset
    Private ReadOnly m_Book As CLS_BookInfo
    Private ReadOnly m_ConnectionString As String
    Public ReadOnly Property HeaderTable As DataTable

    Public Sub New(bookName As String, filter As String, detailFilter As String, connectionString As String)
      Me.New(bookName, filter, connectionString)
    End Sub

    Public Sub New(bookName As String, filter As String, connectionString As String)
      m_ConnectionString = connectionString
      m_Book = New CLS_Book(connectionString).GetBook(bookName)
      If m_Book Is Nothing Then Throw New Exception("No existe el book " & bookName)
      HeaderTable = Db.Table(connectionString, "SELECT * FROM [" & m_Book.HeaderTableName & "] WHERE " & If(String.IsNullOrEmpty(filter), "1 = 1", filter))
    End Sub

    Public Function Update() As Integer
      Return BookStore.SaveRows(m_ConnectionString, m_Book, HeaderTable)
    End Function
  End Class

  ''' <summary>Names of the framework's own books and templates.</summary>
  Public Class CLS_MetaModel
    Public Class dbTable
      Public Const Utilidades As String = "Utilidades"
      Public Const gConfig As String = "gConfig"
    End Class
  End Class

  ''' <summary>A module's installer: creates its books, reporting progress in ProgressTable and ProgressPercent.</summary>
  Public MustInherit Class CLS_AssemblyStructure
    Public Event ProgressPercent(porcentaje As Integer)
    Public ReadOnly Property ProgressTable As New DataTable("Progress")

    Protected Sub New()
      ProgressTable.Columns.Add("Book", GetType(String))
      ProgressTable.Columns.Add("Estado", GetType(String))
    End Sub

    Public Overridable Function ExecuteAssemblyBookStructure() As Integer
      Dim books = GetDefaultBookStruct()
      Dim bal As New CLS_Book
      For i = 0 To books.Count - 1
        Dim row = ProgressTable.Rows.Add(books(i).BookInfo.Name, "Verificando")
        bal.CreateBook(books(i))
        row("Estado") = "Listo"
        RaiseEvent ProgressPercent((i + 1) * 100 \ books.Count)
      Next
      Return books.Count
    End Function

    Public MustOverride Function GetAssemblyDescription() As String
    Public MustOverride Function GetAssemblyName() As String
    Public MustOverride Function GetDefaultBookStruct() As List(Of CLS_BookStructure)
    Public MustOverride Function GetAssemblyIcon() As Image
    Public MustOverride Function GetAssemblyUrl() As String
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation
  ''' <summary>The book register and the documents' rows.</summary>
  Friend Module BookStore
    Private ReadOnly Ready As New HashSet(Of String)

    ''' <summary>Creates the register and the framework's base books in a new system database.</summary>
    Friend Sub EnsureRegister(cs As String)
      SyncLock Ready
        If Ready.Contains(cs) Then Return
        Ready.Add(cs)
      End SyncLock
      Dim created = CInt(Db.Scalar(cs, "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'dbCONF_BLOQ') BEGIN " &
        "CREATE TABLE dbCONF_BLOQ (cve_bloq int IDENTITY(1,1) PRIMARY KEY, des_bloq nvarchar(100), descripcion nvarchar(255), FOL_ACT int, FOL_INI int, " &
        "tabla_enc nvarchar(100), tabla_det nvarchar(100), id_template int, usuario nvarchar(50), estatus int, es_modulo bit, modulo nvarchar(100), fha_alta datetime); " &
        "SELECT 1 END ELSE SELECT 0"))
      If created = 1 Then
        Dim bal As New CLS_Book(cs)
        For Each base In {New With {.Name = "Utilidades", .Fields = {"Descripcion"}}, New With {.Name = "dbConf_Capturas", .Fields = {"Nombre", "Descripcion"}},
                          New With {.Name = "iMatriculaConfig", .Fields = {"Matricula", "Descripcion"}}}
          Dim template As New CLS_Template With {.Description = base.Name}
          template.Fields.AddRange(base.Fields.Select(Function(f) New CLS_Template_Fields With {.FieldName = f, .Description = f, .Length = 100}))
          bal.CreateBook(New CLS_BookStructure("Minetra", New CLS_BookInfo With {.Name = base.Name, .Description = base.Name, .ActualFolio = 1, .InitialFolio = 1}, base.Name, template))
        Next
      End If
    End Sub

    Friend Function Find(cs As String, where As String, key As Object) As CLS_BookInfo
      EnsureRegister(cs)
      Dim dt = Db.Table(cs, "SELECT * FROM dbCONF_BLOQ WHERE " & where, key)
      If dt.Rows.Count = 0 Then Return Nothing
      Dim r = dt.Rows(0)
      Return New CLS_BookInfo With {.Id = CInt(r("cve_bloq")), .Name = r("des_bloq").ToString(), .Description = r("descripcion").ToString(),
        .HeaderTableName = r("tabla_enc").ToString(), .DetailTableName = r("tabla_det").ToString(), .TemplateId = If(IsDBNull(r("id_template")), 0, CInt(r("id_template"))),
        .ActualFolio = If(IsDBNull(r("FOL_ACT")), 0, CInt(r("FOL_ACT"))), .InitialFolio = If(IsDBNull(r("FOL_INI")), 0, CInt(r("FOL_INI"))),
        .LastUser = r("usuario").ToString(), .Status = CType(If(IsDBNull(r("estatus")), 1, CInt(r("estatus"))), CLS_BookInfo.eStatus),
        .IsForModule = Not IsDBNull(r("es_modulo")) AndAlso CBool(r("es_modulo")), .ModuleName = r("modulo").ToString()}
    End Function

    Friend Function TableName(cs As String, bookName As String, column As String) As String
      Dim book = Find(cs, "des_bloq = @p0", bookName)
      If book Is Nothing Then Return ""
      Return If(column = "tabla_enc", book.HeaderTableName, book.DetailTableName)
    End Function

    ''' <summary>Takes the next folio of the book and fills the standard columns of a new document.</summary>
    Friend Function StandardValues(cs As String, book As CLS_BookInfo) As Dictionary(Of String, Object)
      Dim folio = CInt(Db.Scalar(cs, "UPDATE dbCONF_BLOQ SET FOL_ACT = ISNULL(FOL_ACT, 0) + 1 WHERE cve_bloq = @p0; SELECT FOL_ACT FROM dbCONF_BLOQ WHERE cve_bloq = @p0", book.Id))
      Return New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
        {"cve_bloq", book.Id}, {"num_doc", folio}, {"fha_alta", Now}, {"usuario", PROCNASA.[GLOBAL].gUsuario.Login},
        {"actualizado", False}, {"numdocpadre", 0}, {"blqpadre", 0}, {"cont_enc", 1}}
    End Function

    Friend Sub Insert(cs As String, table As String, values As Dictionary(Of String, Object))
      Dim names = values.Keys.ToList()
      Db.Execute(cs, "INSERT INTO [" & table & "] (" & String.Join(", ", names.Select(Function(n) "[" & n & "]")) & ") VALUES (" &
                 String.Join(", ", names.Select(Function(n, i) "@p" & i)) & ")", names.Select(Function(n) values(n)).ToArray())
    End Sub

    ''' <summary>Inserts the added rows as new documents and updates the changed ones; returns the rows written.</summary>
    Friend Function SaveRows(cs As String, book As CLS_BookInfo, table As DataTable) As Integer
      Dim written = 0
      For Each row As DataRow In table.Rows
        Dim fields = table.Columns.Cast(Of DataColumn)().Where(Function(c) Not c.ColumnName.Equals("cve_enc", StringComparison.OrdinalIgnoreCase)).ToList()
        If row.RowState = DataRowState.Added Then
          Dim values = StandardValues(cs, book)
          For Each c In fields.Where(Function(x) Not values.ContainsKey(x.ColumnName) AndAlso Not IsDBNull(row(x)))
            values(c.ColumnName) = row(c)
          Next
          Insert(cs, book.HeaderTableName, values)
          row("num_doc") = values("num_doc")
          written += 1
        ElseIf row.RowState = DataRowState.Modified Then
          Dim sets = fields.Select(Function(c, i) "[" & c.ColumnName & "] = @p" & (i + 1))
          Dim args = New Object() {row("cve_enc")}.Concat(fields.Select(Function(c) row(c))).ToArray()
          written += Db.Execute(cs, "UPDATE [" & book.HeaderTableName & "] SET " & String.Join(", ", sets) & " WHERE cve_enc = @p0", args)
        End If
      Next
      table.AcceptChanges()
      Return written
    End Function
  End Module
End Namespace
