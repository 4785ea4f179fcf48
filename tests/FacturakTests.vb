Imports System.IO
Imports FacturakInterfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces
Imports Xunit

''' <summary>The Facturak library's calls, as the example in the ERP's place makes them.</summary>
<Collection("Sql")>
Public Class FacturakTests
    ''' <summary>
    ''' The folder name ends in a new GUID, so each test instance gets its own copy of the sample
    ''' files and no test sees files another test moved or wrote.
    ''' </summary>
    Private ReadOnly Input As String = Path.Combine(Path.GetTempPath(), "de-interfases-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' NewSystem runs first because it points CONFIG at a new database, and PrepareSystem then
    ''' works on that database. installed:=False skips the CHK structure and the sample-data script.
    ''' CopySamples fills Input only after the system is ready.
    ''' </summary>
    Public Sub New(sql As SqlServerFixture)
        NewSystem(sql, installed:=False)
        Program.PrepareSystem()
        Program.CopySamples(Input)
    End Sub

    ''' <summary>
    ''' The condition is pasted into the SQL text as given. For example, Count("Serie = 'A'") counts
    ''' the FacturaEncabezado rows whose series is A.
    ''' </summary>
    Private Shared Function Count(where As String) As Integer
        Return CInt(Scalar("SELECT COUNT(*) FROM FacturaEncabezado WHERE " & where))
    End Function

    <Fact>
    Public Sub DicasImportsTheInvoiceWithItsLinesAndUsedVehicleOnce()
        Program.Import("Dicas", Path.Combine(Input, "Dicas"))
        Assert.Equal(1, Count("Serie = 'A' AND NoDeControl = 'CTRL001' AND TotalFactura = 116"))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM FacturaDetalle WHERE Descripcion = 'Filtro de aceite'")))
        Assert.Equal("VW", Scalar("SELECT Marca FROM FacturaVehiculoUsado"))
        ' Once imported, the file is moved under a folder named by an underscore plus the current
        ' four-digit year and two-digit month, then into a subfolder for its series.
        Assert.True(File.Exists(Path.Combine(Input, "Dicas", Format(Now, "_yyyyMM"), "A", "FACTURA123.dig")))
        ' The samples are copied back and imported a second time. The assertion below expects
        ' still one series A header, so the same invoice is not imported twice.
        Program.CopySamples(Input)
        Program.Import("Dicas", Path.Combine(Input, "Dicas"))
        Assert.Equal(1, Count("Serie = 'A'"))
    End Sub

    <Fact>
    Public Sub DicasReportsAUsedVehicleItCannotRead()
        ' This overwrites the sample's used-vehicle file with a line the import cannot read. The
        ' test then expects no vehicle row, a logged import error, and the file left where it was
        ' rather than moved.
        File.WriteAllText(Path.Combine(Input, "Dicas", "FACTURA123.USD"), "|3VW1K1AJ5EM000001|VW|Sedan|ABC123|1234567|2014|3456-7890123|sin fecha|240|150000|120000|130000")
        Program.Import("Dicas", Path.Combine(Input, "Dicas"))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM FacturaVehiculoUsado")))
        Assert.True(CInt(Scalar("SELECT COUNT(*) FROM " & CLS_MAESTRA_Header("BitacoraInterfaseAlpha") & " WHERE Message LIKE 'Error en importación:%'")) > 0)
        Assert.True(File.Exists(Path.Combine(Input, "Dicas", "FACTURA123.USD")))
    End Sub

    <Fact>
    Public Sub FenmerenReportsAMalformedFileAndImportsTheNext()
        ' The Fenmeren samples include A_MALO.dig. The test expects it moved into an ERROR
        ' subfolder and logged, while the well-formed invoice is still imported.
        Program.Import("Fenmeren", Path.Combine(Input, "Fenmeren"))
        Assert.Equal(1, Count("Serie = 'FAB' AND NoFacturaFolio = '124'"))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM FacturaDetalle WHERE Descripcion = 'Hospedaje'")))
        Assert.True(File.Exists(Path.Combine(Input, "Fenmeren", "ERROR", "A_MALO.dig")))
        ' The log table's name is not fixed. It is looked up from the book name through
        ' CLS_MAESTRA, as the helper below does.
        Dim log = CLS_MAESTRA_Header("BitacoraInterfaseAlpha")
        Assert.True(CInt(Scalar("SELECT COUNT(*) FROM " & log & " WHERE Message LIKE 'ErrorImportacion:A_MALO.dig%'")) > 0)
    End Sub

    Private Shared Function CLS_MAESTRA_Header(book As String) As String
        Return New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_MAESTRA().GetHeaderTableName(book)
    End Function

    <Fact>
    Public Sub SoldeniaImportsTheSale()
        ' A second sale whose last line is not the amount.
        Dim sale = File.ReadAllText(Path.Combine(Input, "Soldenia", "VENTA1.txt"))
        ' This builds a second sale from the first. It changes the total to 58.00 and the code to
        ' P2, and moves cvta after importe so the amount is no longer the last line. P2 must still
        ' be read with Importe 50.
        File.WriteAllText(Path.Combine(Input, "Soldenia", "VENTA2.txt"), sale.Replace("total;116.00", "total;58.00").Replace("codigo;P1", "codigo;P2").Replace("cvta;X" & vbLf & "importe;100.00", "importe;50.00" & vbLf & "cvta;Y"))
        Program.Import("Soldenia", Path.Combine(Input, "Soldenia"))
        ' Only the first sale has total 116 with IVA 16, so this finds exactly its header.
        Assert.Equal(1, Count("ReceptorRazonSocial = 'PUBLICO EN GENERAL' AND TotalFactura = 116 AND IvaImporte = 16"))
        Assert.Equal(100D, CDec(Scalar("SELECT Importe FROM FacturaDetalle WHERE Codigo = 'P1'")))
        Assert.Equal(50D, CDec(Scalar("SELECT Importe FROM FacturaDetalle WHERE Codigo = 'P2'")))
    End Sub

    <Fact>
    Public Sub StoredProcedureInterfaceRunsTheConfiguredProcedure()
        ' The procedure interface reads its folder from gSystemConfig, so the global is replaced
        ' before the DAO is created.
        gSystemConfig = New CLS_SystemConfigInfo With {.InputDirectory = Input}
        Dim procedure As New CLS_InterfazStoreProcedureDAO()
        procedure.ImportDocuments()
        Assert.Equal(1, Count("Serie = 'SP'"))
        ' After the single import, GetDocumentId is expected to return 1.
        Assert.Equal(1, procedure.GetDocumentId())
    End Sub

    <Fact>
    Public Sub ReceivedCfdiOfTheDatesAreListedWithTheirSupplier()
        ' The window runs from yesterday to tomorrow, so it includes anything dated today. The
        ' window eight to nine days back below must return no rows.
        Dim rows = New CLS_InterfazEvnerenDAO().GetComprobantesReceived(Today.AddDays(-1), Today.AddDays(1))
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal("F501", rows.Rows(0)("Referencia"))
        Assert.Equal("P001", rows.Rows(0)("ClaveProveedor"))
        Assert.Equal(2, CInt(rows.Rows(0)("Tipo")))
        Assert.Equal(0, New CLS_InterfazEvnerenDAO().GetComprobantesReceived(Today.AddDays(-9), Today.AddDays(-8)).Rows.Count)
    End Sub

    <Fact>
    Public Sub MappingsLoadFromTheCsvAndReplaceThemselves()
        Dim mappings As New CLS_FieldsImport_BAL()
        ' Loading twice must still leave two mappings for Guardata, because each load replaces
        ' what the last one stored.
        mappings.ImportarCSV()
        mappings.ImportarCSV()
        Dim loaded = mappings.GetFieldsByProduct("Guardata")
        Assert.Equal(2, loaded.Count)
        Dim detail = loaded.Single(Function(m) m.BookOrigen = "VentasDet")
        Assert.Equal({"CODIGO", "CANT", "PRECIO"}, detail.Detalle.Select(Function(d) d.CampoOrigen))
        ' Reading the mapping back by ID keeps the same order of detail fields, so PRECIO is still
        ' last.
        Assert.Equal("PRECIO", mappings.GetEntityObject(detail.ID).Detalle.Last().CampoOrigen)

        ' The same source book under another product, in a text without a final line feed.
        Dim import = GetType(CLS_FieldsImport_BAL).GetMethod("ImportarCSVsABookDeEquivalencias", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The private method is invoked through reflection with a CSV that has no final line feed.
        ' Afterwards Guardata's VentasDet holds only CODIGO, and the same book under Otro holds
        ' only SKU.
        import.Invoke(mappings, {"Producto,BookOrigen,BookDestino,CampoOrigen,CampoDestino,TipoCampo,Parametro" & vbLf &
                                 "Guardata,VentasDet,eFact_Invoice,CODIGO,Codigo,TEXTO," & vbLf & "Otro,VentasDet,eFact_Invoice,SKU,Codigo,TEXTO,"})
        Assert.Equal({"CODIGO"}, mappings.GetFieldsByProduct("Guardata").Single().Detalle.Select(Function(d) d.CampoOrigen))
        Assert.Equal({"SKU"}, mappings.GetFieldsByProduct("Otro").Single().Detalle.Select(Function(d) d.CampoOrigen))
    End Sub

    <Fact>
    Public Sub LogEntriesAreInsertedReadUpdatedAndDeleted()
        Dim log As New CLS_BitacoraInterfaseAlphaDAL()
        ' Insert returns the new row's ID, which the read, update and delete below use.
        Dim id = log.Insert(New CLS_BitacoraInterfaseAlphaInfo With {.FechaDeEvento = Now, .Origen = "Prueba", .Evento = "Alta", .Descripcion = "uno", .UsuarioEvento = "PRUEBAS", .Message = "mensaje"})
        Dim entry = log.GetEntityObjects(id)
        Assert.Equal("mensaje", entry.Message)
        entry.Descripcion = "dos"
        log.Update(entry)
        Assert.Equal("dos", log.GetEntityObjects(id).Descripcion)
        ' Delete returns the count of rows removed, here 1. Reading the ID afterwards gives
        ' Nothing.
        Assert.Equal(1, log.Delete(id))
        Assert.Null(log.GetEntityObjects(id))
    End Sub
End Class
