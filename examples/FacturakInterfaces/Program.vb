' Example in the ERP's place for the Facturak library, which nothing in the program calls: it
' gives the interfaces their settings (App.config: the system connection and the input folder),
' creates the books and tables they use, brings sample files, and runs each call of the library,
' printing what each did.
Imports System.Configuration
Imports System.IO
Imports System.Text.RegularExpressions
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.GLOBAL

Public Module Program
  Public Function Main() As Integer
    ' Every later step, from PrepareSystem to the SqlHelper counts, uses
    ' CONFIG.SystemConnectionString, so it is set first.
    CONFIG.SystemConnectionString = ConfigurationManager.ConnectionStrings("SystemConnectionString").ConnectionString
    gUsuario.Login = "INTERFACES"
    ' CarpetaEntrada is taken relative to the program folder; if the setting is missing,
    ' Path.Combine throws on the null.
    Dim input = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("CarpetaEntrada"))
    PrepareSystem()
    CopySamples(input)
    ' Each interface reads its own subfolder of the input folder, filled by CopySamples. The count
    ' printed after each is the running total of the table, not the invoices of that interface.
    For Each name In {"Dicas", "Fenmeren", "Soldenia"}
      Import(name, Path.Combine(input, name))
      Console.WriteLine(name & ": facturas en FacturaEncabezado = " & SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM FacturaEncabezado", CONFIG.SystemConnectionString).ToString)
    Next
    Dim procedure As New CLS_InterfazStoreProcedureDAO()
    procedure.ImportDocuments()
    ' PrepareSystem recorded ImportaVentasInterfase in the InterfazStoreProcCfg book and created
    ' that procedure to insert one FacturaEncabezado row (total 50) each time it runs.
    Console.WriteLine("Procedimiento: documento de configuración " & procedure.GetDocumentId() & ", facturas = " & SqlHelper.ExecuteScalar("SELECT COUNT(*) FROM FacturaEncabezado", CONFIG.SystemConnectionString).ToString)
    ' The range from yesterday to tomorrow covers the sample CFDI that PrepareSystem dated today.
    For Each row As DataRow In New CLS_InterfazEvnerenDAO().GetComprobantesReceived(Today.AddDays(-1), Today.AddDays(1)).Rows
      Console.WriteLine("CFDI recibido: " & String.Join(" | ", row.ItemArray))
    Next
    Dim mappings As New CLS_FieldsImport_BAL()
    mappings.ImportarCSV()
    For Each mapping In mappings.GetFieldsByProduct("Guardata")
      Console.WriteLine("Equivalencia " & mapping.BookOrigen & " -> " & mapping.BookDestino & ": " & String.Join(", ", mapping.Detalle.Select(Function(d) d.CampoOrigen & "=" & d.CampoDestino)))
    Next
    Dim log As New CLS_BitacoraInterfaseAlphaDAL()
    Dim id = log.Insert(New CLS_BitacoraInterfaseAlphaInfo With {.FechaDeEvento = Now, .Origen = "Ejemplo", .Evento = "Prueba", .Descripcion = "Alta", .UsuarioEvento = "INTERFACES", .Message = "Evento de prueba"})
    Dim entry = log.GetEntityObjects(id)
    entry.Descripcion = "Modificado"
    log.Update(entry)
    ' The parts are evaluated left to right: the changed description is read, then the entry is
    ' deleted, then it is read again, where Nothing prints ninguno.
    Console.WriteLine("Bitácora " & id & ": " & log.GetEntityObjects(id).Descripcion & "; borrado " & log.Delete(id) & ", queda " & If(log.GetEntityObjects(id) Is Nothing, "ninguno", "uno"))
    Return 0
  End Function

  ''' <summary>Creates what the interfaces read and write: the interface tables, their books and sample rows of the ERP.</summary>
  Public Sub PrepareSystem()
    Dim script = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Interfaces.sql"))
    ' GO is a batch separator of SQL tools, not T-SQL, so the script is cut at lines holding only
    ' GO (matched case-sensitively), and blank pieces are skipped.
    For Each batch In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline).Where(Function(b) b.Trim() <> "")
      SqlHelper.ExecuteNonQuery(batch, CONFIG.SystemConnectionString)
    Next
    Dim books As New CLS_Book
    books.CreateBook(New CLS_FieldsImport_BAL().GetBookStructure("Facturak"))
    CreateBook("BitacoraInterfaseAlpha", "FechaDeEvento:FECHA", "Origen", "Evento", "Descripcion", "UsuarioEvento", "Message")
    CreateBook("InterfazStoreProcCfg", "StoreProcedure")
    CreateBook("eFact_OperType", "CFDType:NUMERO")
    CreateBook("eSupplier", "RFC", "ClaveProveedor")
    CreateBook("eFact_ReceivedCFD", "InvoiceDate:FECHA", "FolioSeries", "FolioNumber", "Total:NUMERO", "Moneda", "TasaIVA:NUMERO", "IVA:NUMERO", "UUID", "NoDeOrden",
               "EmisorRFC", "EmisorName", "OperationType:NUMERO")
    ' The IF NOT EXISTS guards let the program run again on the same database. Series A points at
    ' the id of the eFact_ReceivedCFD book made just above.
    SqlHelper.ExecuteNonQuery("IF NOT EXISTS (SELECT * FROM FacturaSerie WHERE Serie = 'A') INSERT INTO FacturaSerie (Serie, BookId) VALUES ('A', " & books.GetId("eFact_ReceivedCFD") & ")", CONFIG.SystemConnectionString)
    ' CREATE PROCEDURE must start its own batch, so it runs inside EXEC, where the quotes of the
    ' inner string are doubled.
    SqlHelper.ExecuteNonQuery("IF NOT EXISTS (SELECT * FROM sysobjects WHERE name = 'ImportaVentasInterfase') EXEC('CREATE PROCEDURE ImportaVentasInterfase AS BEGIN " &
                              "INSERT INTO FacturaEncabezado (TipoDocumento, Serie, NoFacturaFolio, Fecha, TotalFactura) VALUES (''FA'', ''SP'', ''1'', GETDATE(), 50) END')", CONFIG.SystemConnectionString)
    ' Sample rows are added only while InterfazStoreProcCfg has no document yet, so a second run
    ' does not duplicate them.
    If books.GetLastAssignedDocumentNumber("InterfazStoreProcCfg") = 0 Then
      Functions.InsertinBook("InterfazStoreProcCfg", New List(Of CLS_FieldValues) From {New CLS_FieldValues("StoreProcedure", "ImportaVentasInterfase")})
      Functions.InsertinBook("eFact_OperType", New List(Of CLS_FieldValues) From {New CLS_FieldValues("CFDType", 2, ModEnums.FieldType.type_numeric)})
      Functions.InsertinBook("eSupplier", New List(Of CLS_FieldValues) From {New CLS_FieldValues("RFC", "PRO840101AAA"), New CLS_FieldValues("ClaveProveedor", "P001")})
      ' The sample figures agree: IVA 160 at 16% comes from a base of 1000, and 1000 + 160 gives
      ' the Total of 1160.
      Functions.InsertinBook("eFact_ReceivedCFD", New List(Of CLS_FieldValues) From {New CLS_FieldValues("InvoiceDate", Today, ModEnums.FieldType.Date),
        New CLS_FieldValues("FolioSeries", "F"), New CLS_FieldValues("FolioNumber", "501"), New CLS_FieldValues("Total", 1160, ModEnums.FieldType.type_numeric),
        New CLS_FieldValues("Moneda", "MXN"), New CLS_FieldValues("TasaIVA", 16, ModEnums.FieldType.type_numeric), New CLS_FieldValues("IVA", 160, ModEnums.FieldType.type_numeric),
        New CLS_FieldValues("UUID", "6F1B2C3D-0000-4000-8000-000000000501"), New CLS_FieldValues("NoDeOrden", "OC-7"), New CLS_FieldValues("EmisorRFC", "PRO840101AAA"),
        New CLS_FieldValues("EmisorName", "Proveedora del Norte"), New CLS_FieldValues("OperationType", 1, ModEnums.FieldType.type_numeric)})
    End If
  End Sub

  ''' <summary>A book of text fields ("Name") or typed ones ("Name:NUMERO"), as the ERP's book designer would create it.</summary>
  Private Sub CreateBook(name As String, ParamArray fields As String())
    ' Each field spec is split at the colon: "Total:NUMERO" gives field Total of type NUMERO, and
    ' "Origen" gives type TEXTO. Every field has length 255, and each book belongs to Facturak
    ' with folios starting at 1.
    Dim template As New CLS_Template With {.Description = name}
    For Each f In fields
      Dim parts = f.Split(":"c)
      template.Fields.Add(New CLS_Template_Fields With {.FieldName = parts(0), .Description = parts(0), .FieldType = If(parts.Length > 1, parts(1), "TEXTO"), .Length = 255})
    Next
    Call New CLS_Book().CreateBook(New CLS_BookStructure("Facturak", New CLS_BookInfo With {.Name = name, .Description = name, .ActualFolio = 1, .InitialFolio = 1}, name, template))
  End Sub

  ''' <summary>Copies the sample files it brings into the input folder (the imports move them away).</summary>
  Public Sub CopySamples(input As String)
    For Each sample In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Entrada"), "*", SearchOption.AllDirectories)
      ' The sample's path below Entrada is kept: base\Entrada\Dicas\a.txt is copied to
      ' input\Dicas\a.txt, replacing a file left by a previous run.
      Dim target = Path.Combine(input, sample.Substring(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Entrada").Length + 1))
      Directory.CreateDirectory(Path.GetDirectoryName(target))
      File.Copy(sample, target, True)
    Next
  End Sub

  ''' <summary>Runs the import of one interface on its input folder.</summary>
  Public Sub Import(interfase As String, folder As String)
    ' The DAOs take their folder from the global gSystemConfig, so it is replaced before each
    ' import. Any other setting of it is left at its default, and an unknown name imports nothing.
    gSystemConfig = New CLS_SystemConfigInfo With {.InputDirectory = folder}
    Select Case interfase
      Case "Dicas" : Call New CLS_FilesAgenciasDicasDAO().ImportDocuments()
      Case "Fenmeren" : Call New CLS_InterfaseFenmerenDAO(CONFIG.SystemConnectionString).ImportDocuments()
      Case "Soldenia" : Call New CLS_SoldeniaInterfaseSalesDAO().ImportDocuments()
    End Select
  End Sub
End Module
