' Stand-in for the maker's framework catalogs (reports, attachments, procedures, parameters,
' project variables, subsets, buttons, filters, menus, ribbon, policy capture, accounting), which
' cannot be had. Each keeps its rows in a table of the system database, named as its class and
' created when missing, in its plainest form. Only the members the project calls.
Imports System.Data.SqlClient
Imports System.Reflection
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.CoreFoundation
  ''' <summary>Keeps objects of simple properties in a table named as their class; the key is Id (or FilterId).</summary>
  Friend Module Store
    Private ReadOnly Ready As New HashSet(Of String)

    Private Function Columns(type As Type) As List(Of PropertyInfo)
      Return type.GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).
        Where(Function(p) p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso SqlType(p.PropertyType) IsNot Nothing).ToList()
    End Function

    Private Function SqlType(type As Type) As String
      Select Case True
        Case type Is GetType(Integer), type.IsEnum : Return "int"
        Case type Is GetType(Long) : Return "bigint"
        Case type Is GetType(Double), type Is GetType(Decimal) : Return "decimal(18,4)"
        Case type Is GetType(Boolean) : Return "bit"
        Case type Is GetType(Date) : Return "datetime"
        Case type Is GetType(String), type Is GetType(Char) : Return "nvarchar(max)"
        Case type Is GetType(Byte()) : Return "varbinary(max)"
        Case Else : Return Nothing
      End Select
    End Function

    Private Function Key(type As Type) As String
      Return If(Columns(type).Any(Function(p) p.Name = "Id"), "Id", "FilterId")
    End Function

    Private Function Table(type As Type) As String
      Dim cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
      SyncLock Ready
        If Ready.Contains(cs & "|" & type.Name) Then Return type.Name
      End SyncLock
      Dim cols = Columns(type).Where(Function(p) p.Name <> Key(type)).Select(Function(p) ", [" & p.Name & "] " & SqlType(p.PropertyType))
      Db.Execute(cs, "IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = @p0) CREATE TABLE [" & type.Name & "] ([" & Key(type) & "] int IDENTITY(1,1) PRIMARY KEY" & String.Concat(cols) & ")", type.Name)
      SyncLock Ready
        Ready.Add(cs & "|" & type.Name)
      End SyncLock
      Return type.Name
    End Function

    Public Function FindAll(Of T As New)(where As String, ParamArray args As Object()) As List(Of T)
      Dim dt = Db.Table(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, "SELECT * FROM [" & Table(GetType(T)) & "] WHERE " & where, args)
      Dim result As New List(Of T)
      For Each row As DataRow In dt.Rows
        Dim item As New T
        For Each p In Columns(GetType(T))
          If Not dt.Columns.Contains(p.Name) OrElse IsDBNull(row(p.Name)) Then Continue For
          Dim value = row(p.Name)
          p.SetValue(item, If(p.PropertyType.IsEnum, [Enum].ToObject(p.PropertyType, CInt(value)),
                              If(p.PropertyType Is GetType(Char), CStr(value)(0), Convert.ChangeType(value, p.PropertyType))))
        Next
        result.Add(item)
      Next
      Return result
    End Function

    ''' <summary>Inserts an object whose key is 0 (setting its key) or updates it; returns the key.</summary>
    Public Function Save(item As Object, Optional asType As Type = Nothing) As Integer
      Dim type = If(asType, item.GetType())
      Dim name = Table(type)
      Dim keyProperty = Columns(type).First(Function(p) p.Name = Key(type))
      Dim cols = Columns(type).Where(Function(p) p.Name <> keyProperty.Name).ToList()
      Dim args = cols.Select(Function(p) ToColumn(p.GetValue(item))).ToList()
      Dim id = CInt(keyProperty.GetValue(item))
      Dim cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
      If id > 0 Then
        args.Add(id)
        Db.Execute(cs, "UPDATE [" & name & "] SET " & String.Join(", ", cols.Select(Function(p, i) "[" & p.Name & "] = @p" & i)) &
                   " WHERE [" & keyProperty.Name & "] = @p" & cols.Count, args.ToArray())
      Else
        id = CInt(Db.Scalar(cs, "INSERT INTO [" & name & "] (" & String.Join(", ", cols.Select(Function(p) "[" & p.Name & "]")) & ") VALUES (" &
                            String.Join(", ", cols.Select(Function(p, i) "@p" & i)) & "); SELECT @@IDENTITY", args.ToArray()))
        keyProperty.SetValue(item, id)
      End If
      Return id
    End Function

    Public Sub Delete(Of T)(where As String, ParamArray args As Object())
      Db.Execute(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, "DELETE FROM [" & Table(GetType(T)) & "] WHERE " & where, args)
    End Sub

    Private Function ToColumn(value As Object) As Object
      If value Is Nothing Then Return DBNull.Value
      If TypeOf value Is [Enum] Then Return CInt(value)
      If TypeOf value Is Char Then Return value.ToString()
      Return value
    End Function
  End Module
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
  Public Class CLS_ReportInfo
    Public Enum eReportType
      SQL = 1
    End Enum

    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property ReportType As eReportType = eReportType.SQL
    Public Property SQLStatement As String = ""
    ''' <summary>Whether the module's check may (re)write this report.</summary>
    Public Property ActualizarPorChk As Boolean = True
  End Class

  Public Class CLS_ReportQuestionInfo
    Friend Property Id As Integer
    Friend Property ReportId As Integer
    Public Property FilterName As String = ""
    Public Property FilterPrompt As String = ""
    Public Property FieldType As String = ""
    Public Property CompareOperator As String = ""
    Public Property Obligatorio As Boolean
  End Class

  Public Class CLS_FileAttachInfo
    Public Property Id As Integer
    Public Property ProgramSec As String = ""
    Public Property IdSec As Integer
    Public Property AttachDate As Date
    Public Property FileName As String = ""
    Public Property FileData As Byte()
  End Class

  Public Class CLS_TemplateFilters_Detail
    Friend Property Id As Integer
    Friend Property FilterId As Integer
    Public Property VariableName As String = ""
    Public Property Concatena As String = ""
    Public Property FieldName As String = ""
    Public Property FieldDescription As String = ""
    Public Property FieldBookType As String = ""
    Public Property SectionType As String = ""
    Public Property [Operator] As String = ""
    Public Property DefValue As String = ""
    Public Property Ask As Boolean
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
  Public Class CLS_ReportBAL
    Public Function GetReport(name As String) As CLS_ReportInfo
      Return Store.FindAll(Of CLS_ReportInfo)("Name = @p0", name).FirstOrDefault()
    End Function

    Public Function GetId(name As String) As Integer
      Dim report = GetReport(name)
      Return If(report Is Nothing, 0, report.Id)
    End Function

    ''' <summary>Writes the report and replaces its prompts; returns its Id.</summary>
    Public Function Save(report As CLS_ReportInfo, filters As List(Of CLS_ReportQuestionInfo)) As Integer
      Dim id = Store.Save(report)
      Store.Delete(Of CLS_ReportQuestionInfo)("ReportId = @p0", id)
      For Each f In filters
        f.Id = 0
        f.ReportId = id
        Store.Save(f)
      Next
      Return id
    End Function
  End Class

  ''' <summary>Files attached to a record of another catalog, keyed by (ProgramSec, IdSec).</summary>
  Public Class CLS_FileAttach
    ''' <summary>Nothing when none is attached; withoutData leaves FileData out.</summary>
    Public Function GetFileAttach(programSec As String, idSec As Integer, withoutData As Boolean) As CLS_FileAttachInfo
      Dim found = Store.FindAll(Of CLS_FileAttachInfo)("ProgramSec = @p0 AND IdSec = @p1", programSec, idSec).FirstOrDefault()
      If found IsNot Nothing AndAlso withoutData Then found.FileData = Nothing
      Return found
    End Function

    Public Function Save(info As CLS_FileAttachInfo) As Integer
      Return Store.Save(info)
    End Function
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
  Public Class CLS_ProceduresDbInfo
    Public Property Id As Integer
    Public Property Code As String = ""
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property StoredProcedure As String = ""
    Public Property InteractiveMode As Boolean
    Public Property ConfirmationMenssage As String = ""
  End Class

  Public Class CLS_ProgramParametersInfo
    Public Property Id As Integer
    Public Property ProcedureId As Integer
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property Comparator As String = ""
    Public Property Type As String = ""
    Public Property FieldType As String = ""
    Public Property IdHelp As Integer
    ''' <summary>1 when the value comes from the session (the user) instead of a prompt.</summary>
    Public Property EnvironmentVariable As Integer
  End Class

  Public Class CLS_ProjectVariableInfo
    Public Property Id As Integer
    Public Property Program As String = ""
    Public Property Section As String = ""
    Public Property Name As String = ""
    Public Property NumeroValue As Double
  End Class

  Public Class CLS_SubsetInfo
    Public Property Id As Integer
    Public Property Code As String = ""
    Public Property Title As String = ""
    ''' <summary>1 = book, 2 = template, 3 = report.</summary>
    Public Property SourceType As Integer
    Public Property SourceId As Integer
    Public Property FilterId As Integer
    Public Property AllowEdit As Boolean
    Public Property AllowNew As Boolean
    Public Property AllowDelete As Boolean = True
    Public Property [ReadOnly] As Boolean
    Public Property DisplayEmailButton As Boolean
    Public Property DisplayExcelButton As Boolean
    Public Property DisplayPreviewButton As Boolean
    Public Property MultiSelect As Boolean
  End Class

  Public Class CLS_ButtonInfo
    Public Enum eType
      Minetra = 1
    End Enum

    Public Property Id As Integer
    Public Property ProgramName As String = ""
    Public Property ProgramSectionName As String = ""
    Public Property IdConfiguracion As Integer
    Public Property Prompt As String = ""
    Public Property Code As String = ""
    Public Property ProcessType As eType
    Public Property MinetraOptionType As Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement
    Public Property OptionTypeId As Integer
    Public Property MinetraParameters As String = ""
    Public Property Enabled As Boolean
    Public Property UpdateAfterExecution As Boolean
  End Class

  ''' <summary>The accounting capture configuration (a document of the book dbConf_Capturas).</summary>
  Public Class CLS_PolicyConfigInfo
    Public Property Id As Integer
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
  Public Class CLS_ProceduresDbBAL
    Public Function GetEntityObjects(code As String) As CLS_ProceduresDbInfo
      Return Store.FindAll(Of CLS_ProceduresDbInfo)("Code = @p0", code).FirstOrDefault()
    End Function

    Public Function GetEntityObjects(id As Integer) As CLS_ProceduresDbInfo
      Return Store.FindAll(Of CLS_ProceduresDbInfo)("Id = @p0", id).FirstOrDefault()
    End Function

    Public Function Save(info As CLS_ProceduresDbInfo) As Integer
      Return Store.Save(info)
    End Function

    ''' <summary>(Re)creates the database procedure named as the entry's Code, which runs its statement with its parameters.</summary>
    Public Sub UpdateBaseStoredProcedure(info As CLS_ProceduresDbInfo)
      Dim cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
      Dim parameters = Store.FindAll(Of CLS_ProgramParametersInfo)("ProcedureId = @p0 ORDER BY Id", info.Id)
      Dim declarations = parameters.Select(Function(p) p.Name & If(p.FieldType = "NUMERO", " decimal(18,4)", " nvarchar(255)"))
      SqlHelper.ExecuteNonQuery("IF EXISTS (SELECT * FROM sysobjects WHERE name = '" & PROCNASA.sqlEscape(info.Code) & "') DROP PROCEDURE [" & info.Code & "]", cs)
      SqlHelper.ExecuteNonQuery("CREATE PROCEDURE [" & info.Code & "] " & String.Join(", ", declarations) & " AS BEGIN " & info.StoredProcedure & " END", cs)
    End Sub
  End Class

  Public Class CLS_ProgramParametersBAL
    Public Function GetEntityObjects(name As String, procedureId As Integer) As CLS_ProgramParametersInfo
      Return Store.FindAll(Of CLS_ProgramParametersInfo)("Name = @p0 AND ProcedureId = @p1", name, procedureId).FirstOrDefault()
    End Function

    Public Function Save(info As CLS_ProgramParametersInfo) As Integer
      Return Store.Save(info)
    End Function
  End Class

  Public Class CLS_ProjectVariableBAL
    Public Property ConnectionString As String

    ''' <summary>Nothing when the variable is not defined.</summary>
    Public Function GetProjectVariable(program As String, section As String, name As String) As CLS_ProjectVariableInfo
      Return Store.FindAll(Of CLS_ProjectVariableInfo)("Program = @p0 AND Section = @p1 AND Name = @p2", program, section, name).FirstOrDefault()
    End Function
  End Class

  Public Class CLS_SubSet
    Public Function GetSubSetConfiguration(code As String) As CLS_SubsetInfo
      Return Store.FindAll(Of CLS_SubsetInfo)("Code = @p0", code).FirstOrDefault()
    End Function

    Public Function Save(info As CLS_SubsetInfo) As Integer
      Return Store.Save(info)
    End Function
  End Class

  Public Class CLS_Button
    ''' <summary>The button of the same program, section, configuration and prompt, or Nothing.</summary>
    Public Function FindBy(info As CLS_ButtonInfo) As CLS_ButtonInfo
      Return Store.FindAll(Of CLS_ButtonInfo)("ProgramName = @p0 AND ProgramSectionName = @p1 AND IdConfiguracion = @p2 AND Prompt = @p3",
                                              info.ProgramName, info.ProgramSectionName, info.IdConfiguracion, info.Prompt).FirstOrDefault()
    End Function

    Public Function Save(info As CLS_ButtonInfo) As Integer
      Return Store.Save(info)
    End Function
  End Class

  ''' <summary>A stored filter of a template, with its detail lines.</summary>
  Public Class CLS_TemplateFilters
    Public Property FilterId As Integer
    Public Property FilterDescription As String = ""
    Public Property TemplateId As Integer
    Public Property FilterSelection As String = ""
    Public Property FilterCollection As New List(Of CLS_TemplateFilters_Detail)

    Public Shared Function FindBy(filter As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
      Dim found = Store.FindAll(Of CLS_TemplateFilters)("FilterDescription = @p0 ORDER BY FilterId", filter.FilterDescription)
      For Each f In found
        f.FilterCollection.AddRange(Store.FindAll(Of CLS_TemplateFilters_Detail)("FilterId = @p0 ORDER BY Id", f.FilterId))
      Next
      Return found
    End Function

    Public Function Save() As Integer
      Dim id = Store.Save(Me)
      Store.Delete(Of CLS_TemplateFilters_Detail)("FilterId = @p0", id)
      For Each d In FilterCollection
        d.Id = 0
        d.FilterId = id
        Store.Save(d)
      Next
      Return id
    End Function
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
  ''' <summary>The policies book (accounting entries) and the capture configurations.</summary>
  Public Class CLS_PolizaBAL
    Private ReadOnly m_BookName As String = "ePoliza"

    Public Sub New()
    End Sub

    Public Sub New(bookName As String)
      m_BookName = bookName
    End Sub

    Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
      Dim template As New CLS_Template With {.Description = m_BookName, .Version = "1.0.0.0"}
      For Each f In {"CveBusqueda1:TEXTO", "CveBusqueda2:TEXTO", "Estatus:TEXTO", "CveCtaContable:TEXTO", "CveDepartamento:TEXTO", "EstatusDet:NUMERO",
                     "ReferenciaMovto:TEXTO", "FechaPoliza:FECHA", "FechaMovto:FECHA", "FolioPoliza:NUMERO", "NumPoliza:NUMERO", "IdCapturaContable:NUMERO",
                     "NumMovimiento:NUMERO", "Cargo:NUMERO", "Credito:NUMERO", "NumReferencia:NUMERO", "ReferPoliza:TEXTO", "MesProceso:NUMERO", "AnioProceso:NUMERO"}
        Dim parts = f.Split(":"c)
        template.Fields.Add(New CLS_Template_Fields With {.FieldName = parts(0), .Description = parts(0), .FieldType = parts(1), .Length = 255})
      Next
      Dim book As New CLS_BookInfo With {.Name = m_BookName, .Description = "Pólizas", .HeaderTableName = m_BookName, .ActualFolio = 1, .InitialFolio = 1}
      Return New CLS_BookStructure(assemblyName, book, "Pólizas contables", template)
    End Function

    ''' <summary>The capture configuration of that name in the book dbConf_Capturas, or Nothing.</summary>
    Public Function GetCapturaPolizaCxC_CxP(name As String) As CLS_PolicyConfigInfo
      Dim cs = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString
      Dim table = New eBook.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName("dbConf_Capturas")
      Dim id = Db.Scalar(cs, "SELECT TOP 1 num_doc FROM [" & table & "] WHERE Nombre = @p0 AND num_doc > 0", name)
      If id Is Nothing OrElse IsDBNull(id) Then Return Nothing
      Return New CLS_PolicyConfigInfo With {.Id = CInt(id)}
    End Function
  End Class

  ''' <summary>The chart of accounts book.</summary>
  Public Class CLS_CuentaContableBAL
    Public Function GetBookStructure(assemblyName As String) As CLS_BookStructure
      Dim template As New CLS_Template With {.Description = "eCuentaContable", .Version = "1.0.0.0"}
      template.Fields.Add(New CLS_Template_Fields With {.FieldName = "CveCtaContable", .Description = "Cuenta", .Length = 50})
      template.Fields.Add(New CLS_Template_Fields With {.FieldName = "Descripcion", .Description = "Descripción", .Length = 255})
      Dim book As New CLS_BookInfo With {.Name = "eCuentaContable", .Description = "Catálogo de cuentas", .HeaderTableName = "eCuentaContable", .ActualFolio = 1, .InitialFolio = 1}
      Return New CLS_BookStructure(assemblyName, book, "Catálogo de cuentas contables", template)
    End Function
  End Class

  Public Class CLS_CompaniaBAL
    ''' <summary>The company of this system; an empty one when none is registered.</summary>
    Public Function GetCompaniaInfo() As EntityObjects.DefaultBooks.CLS_CompaniaInfo
      Return New EntityObjects.DefaultBooks.CLS_CompaniaInfo With {
        .DomicilioFical = If(Store.FindAll(Of EntityObjects.DefaultBooks.CLS_DomicilioInfo)("1 = 1 ORDER BY Id").FirstOrDefault(), New EntityObjects.DefaultBooks.CLS_DomicilioInfo)}
    End Function
  End Class

  ''' <summary>Base of the data classes: runs SQL on its connection.</summary>
  Public Class CLS_BaseDataObject
    Public Property ConnectionString As String = PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

    Public Function ExecuteDatatable(sql As String, Optional parameters As List(Of SqlParameter) = Nothing, Optional transaction As SqlTransaction = Nothing) As DataTable
      Using cn As New SqlConnection(ConnectionString)
        cn.Open()
        Using cmd As New SqlCommand(sql, cn), da As New SqlDataAdapter(cmd)
          If parameters IsNot Nothing Then cmd.Parameters.AddRange(parameters.ToArray())
          Dim dt As New DataTable
          da.Fill(dt)
          Return dt
        End Using
      End Using
    End Function
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
  Public Class CLS_DomicilioInfo
    Public Property Id As Integer
    ''' <summary>The company's code (sociedad).</summary>
    Public Property Referencia As String = ""
  End Class

  Public Class CLS_CompaniaInfo
    Public Property DomicilioFical As New CLS_DomicilioInfo
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
  Public Class CLS_OptionTypeInfo
    Public Enum eMinetraElement
      [OPTION] = 1
      SUBSET = 2
      MINETRAFORM = 3
    End Enum
  End Class

  ''' <summary>A menu item (a group of options) of a program.</summary>
  Public Class CLS_MenuInfo
    Public Property Id As Integer
    Public Property ParentId As Integer
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property ProgramCode As String = ""
  End Class

  ''' <summary>An option of a menu item: a report, subset or view to open.</summary>
  Friend Class CLS_MenuOptionInfo
    Public Property Id As Integer
    Public Property MenuItemId As Integer
    Public Property Opcion As String = ""
    Public Property Descripcion As String = ""
    Public Property OptionType As String = ""
    Public Property TargetId As Integer
    Public Property Parameters As String = ""
    Public Property ProgramCode As String = ""
    Public Property Clave As String = ""
  End Class

  Public Class CLS_RibbonConfigurationInfo
    Public Property Id As Integer
    Public Property Descripcion As String = ""
    Public Property ParentId As Integer
    Public Property Order As Integer
    ''' <summary>0 = root, 1 = section, 2 = shortcut.</summary>
    Public Property ItemType As Integer
    Public Property ProgramCode As String = ""
    Public Property MenuOptionId As Integer
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
  Public Class CLS_MENU
    ''' <summary>The menu items of the same program under the same parent.</summary>
    Public Function FindBy(info As EntityObjects.CLS_MenuInfo) As List(Of EntityObjects.CLS_MenuInfo)
      Return Store.FindAll(Of EntityObjects.CLS_MenuInfo)("ProgramCode = @p0 AND ParentId = @p1", info.ProgramCode, info.ParentId)
    End Function

    Public Function CreateMenuItem(parentId As Integer, name As String, description As String, programCode As String) As Integer
      Return Store.Save(New EntityObjects.CLS_MenuInfo With {.ParentId = parentId, .Name = name, .Description = description, .ProgramCode = programCode})
    End Function

    Public Function CreateMenuOption(menuItemId As Integer, caption As String, description As String, optionType As String, targetId As Integer,
                                     image As Object, parameters As String, programCode As String, key As String) As Integer
      Return Store.Save(New EntityObjects.CLS_MenuOptionInfo With {.MenuItemId = menuItemId, .Opcion = caption, .Descripcion = If(String.IsNullOrEmpty(description), caption, description),
                        .OptionType = optionType, .TargetId = targetId, .Parameters = parameters, .ProgramCode = programCode, .Clave = key})
    End Function
  End Class

  Public Class CLS_RibbonConfiguration
    ''' <summary>The ribbon nodes: Id, Description, ParentId, ItemType, ProgramCode, MenuOptionId.</summary>
    Public Function GetSimpleTable() As DataTable
      Store.FindAll(Of EntityObjects.CLS_RibbonConfigurationInfo)("1 = 0")
      Return Db.Table(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString,
                      "SELECT Id, Descripcion AS Description, ParentId, ItemType, ProgramCode, MenuOptionId FROM CLS_RibbonConfigurationInfo")
    End Function

    ''' <summary>The menu options: Id, Descripcion, Opcion (the caption).</summary>
    Public Function GetOptionMenu() As DataTable
      Store.FindAll(Of EntityObjects.CLS_MenuOptionInfo)("1 = 0")
      Return Db.Table(PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, "SELECT Id, Descripcion, Opcion, ProgramCode FROM CLS_MenuOptionInfo ORDER BY Id")
    End Function

    Public Function InsertParent(info As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
      Return Store.Save(info)
    End Function

    Public Function InsertChild(info As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
      Return Store.Save(info)
    End Function
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.SinfCore.BusinessLayer
  Public Class CLS_ConfigGralInfo
    Public Property Id As Integer
  End Class

  ''' <summary>The accounting module's general configuration.</summary>
  Public Class CLS_ConfigGralBAL
    Public Property ConnectionString As String

    Public Function GetEntityObject() As CLS_ConfigGralInfo
      Return CoreFoundation.Store.FindAll(Of CLS_ConfigGralInfo)("1 = 1 ORDER BY Id").FirstOrDefault()
    End Function
  End Class

  Public Class CLS_ImportaPolizaBAL
    Public Property ConnectionString As String

    ''' <summary>The next policy folio of the period: one more than the highest in ePoliza.</summary>
    Public Function obtenSiguienteFolioPoliza(anio As Integer, mes As Integer, tipoPoliza As Integer) As Integer
      Dim cs = If(String.IsNullOrEmpty(ConnectionString), PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, ConnectionString)
      Dim table = New CoreFoundation.eBook.DataLayer.CLS_MAESTRA With {.ConnectionString = cs}.GetHeaderTableName("ePoliza")
      Return CInt(Db.Scalar(cs, "SELECT ISNULL(MAX(FolioPoliza), 0) + 1 FROM [" & table & "] WHERE AnioProceso = @p0 AND MesProceso = @p1 AND num_doc > 0", anio, mes))
    End Function
  End Class
End Namespace
