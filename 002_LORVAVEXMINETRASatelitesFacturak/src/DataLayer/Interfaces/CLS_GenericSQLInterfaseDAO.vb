Imports System.Data.SqlClient
Imports System.Globalization
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Base of the file interfaces: reads the fields of a pipe record and stores each invoice
    ''' operation with its lines in the interface tables FacturaEncabezado and FacturaDetalle.
    ''' </summary>
    Public Class CLS_GenericSQLInterfaseDAO
        Public Property ConnectionString As String

        Public Sub New()
            ' Defaults to the system connection string.
            Me.New(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            ConnectionString = SQLConnString
        End Sub

        ''' <summary>The field at Index, trimmed.</summary>
        Public Function GetStringValue(ByVal Values() As String, ByVal Index As Integer) As String
            ' A Nothing field becomes ""; an Index outside the array throws.
            Return If(Values(Index), "").Trim()
        End Function

        ''' <summary>The field at Index as a number (invariant culture); 0 when blank or not a number.</summary>
        Public Function GetDecimalValue(ByVal Values() As String, ByVal Index As Integer) As Decimal
            Dim Value As Decimal
            ' The TryParse result is ignored, so on failure Value stays 0. With
            ' NumberStyles.Number, "1,234.50" parses to 1234.50, while "1.234,50" fails and gives
            ' 0.
            Decimal.TryParse(GetStringValue(Values, Index), NumberStyles.Number, CultureInfo.InvariantCulture, Value)
            Return Value
        End Function

        ''' <summary>Stores the operation and its lines in one transaction; returns the header's id.</summary>
        Public Function Insert(ByVal Operacion As CLS_InterfaseGenericOperationInfo) As Integer
            ' The header and all its lines go in one batch, wrapped in BEGIN/COMMIT TRAN, and sent
            ' in a single round trip.
            Dim Sql As New System.Text.StringBuilder("BEGIN TRAN; ")
            Dim Values As New List(Of Object)
            ' Numbers each value from the current Values.Count onward and appends the values, so
            ' names never collide. The 61 header values take @p0 to @p60, and the first line's 16
            ' take @p61 to @p76.
            Dim Parameters = Function(row() As Object) As String
                                 Dim Names = row.Select(Function(v, i) "@p" & (Values.Count + i)).ToList()
                                 Values.AddRange(row)
                                 Return String.Join(", ", Names)
                             End Function
            With Operacion
                ' The columns are matched by position to the values below, so a new column needs
                ' its value at the same position.
                Sql.Append("INSERT INTO FacturaEncabezado (TipoDocumento, NoFacturaFolio, Serie, ClaveSucursal, Fecha, FormaDePago, CondicionesDePago, MetodoDePago, " &
                    "MotivoDeDescuento, Moneda, TipoDeCambio, NoDeControl, NoDeOrden, NoDeRemision, ReceptorClave, ReceptorRFC, ReceptorNombreComercial, ReceptorRazonSocial, " &
                    "ReceptorCalle, ReceptorNoExterior, ReceptorNoInterior, ReceptorReferencia, ReceptorColonia, ReceptorLocalidad, ReceptorMunicipio, ReceptorEstado, ReceptorPais, " &
                    "ReceptorCodigoPostal, ReceptorEmail, ReceptorEntregarANombre, ReceptorEntregarARazonSocial, ReceptorEntregarADireccion, ReceptorEntregarAEstado, SubTotal, " &
                    "DescuentoPorcentaje, DescuentoImporte, IvaRetenido, IsrRetenido, IvaPorcentaje, IvaImporte, IshPorcentaje, IshImporte, TotalFactura, Estatus, Observaciones1, " &
                    "Observaciones2, Observaciones3, Observaciones4, Observaciones5, ExtraNumerico1, ExtraNumerico2, ExtraNumerico3, ExtraNumerico4, ExtraNumerico5, FacturakProcesado, " &
                    "ERPProcesado, esEditable, NumCtaPago, SerieFolioFiscalOriginal, FolioFiscalOriginal, MontoFolioFiscalOriginal) VALUES (")
                ' Fecha receives Now, the moment of insert, and FacturakProcesado and ERPProcesado
                ' both start as False.
                Sql.Append(Parameters({ .TipoComprobante.Descripcion, .FolioNumber.ToString(CultureInfo.InvariantCulture), .FolioSerie, .Sucursal.Id.ToString(), Now, .FormaPago,
                    .CondicionesPago, .MetodoPago, .MotivoDescuento, .Moneda, .Paridad.ToString(CultureInfo.InvariantCulture), .NumeroControl, .NumeroOrden, .NumeroRemision,
                    .Receptor.ClaveCliente, .Receptor.Rfc, .Receptor.NombreComercial, .Receptor.RazonSocial, .Receptor.DomicilioFical.Calle, .Receptor.DomicilioFical.noExterior,
                    .Receptor.DomicilioFical.noInterior, .Receptor.DomicilioFical.Referencia, .Receptor.DomicilioFical.Colonia, .Receptor.DomicilioFical.Localidad,
                    .Receptor.DomicilioFical.Municipio, .Receptor.DomicilioFical.Estado, .Receptor.DomicilioFical.Pais, .Receptor.DomicilioFical.CodigoPostal, .Receptor.Email,
                    .EntregarA.NombreComercial, .EntregarA.RazonSocial, .EntregarA.DomicilioFical.Calle, .EntregarA.DomicilioFical.Estado, .Subtotal, .DescuentoPorciento,
                    .DescuentoImporte, .IvaRetenido, .IsrRetenido, .TasaIva, .TotalIva, .ISHPorciento, .ISHImporte, .TotalImporte, .Estatus, .Observaciones1, .Observaciones2,
                    .Observaciones3, .Observaciones4, .Observaciones5, .ExtraNumerico1, .ExtraNumerico2, .ExtraNumerico3, .ExtraNumerico4, .ExtraNumerico5, False, False,
                    .esEditable, .NumCtaPago, .SerieFolioFiscalOriginal, .FolioFiscalOriginal, .MontoFolioFiscalOriginal}))
                ' Stores the header's identity in @Id. Every detail INSERT uses it as
                ' IdEncabezado, and the final SELECT returns it.
                Sql.Append("); DECLARE @Id int; SET @Id = @@IDENTITY; ")
            End With
            Dim Partida As Integer = 0
            For Each Linea In Operacion.Detalle
                ' NoPartida counts from 1 in the order of Operacion.Detalle.
                Partida += 1
                Sql.Append("INSERT INTO FacturaDetalle (IdEncabezado, NoPartida, Cantidad, Unidad, NoIdentificacion, Codigo, Descripcion, ValorUnitario, DescuentoPorcentaje, " &
                    "DescuentoImporte, IvaPorcentaje, IvaImporte, Importe, Observacion, Pedimento, FhaPedimento, Aduana) VALUES (@Id, ")
                ' These 16 values follow the 16 columns after IdEncabezado.
                Sql.Append(Parameters({Partida, Linea.Cantidad, Linea.Unidades, Linea.Identificacion, Linea.Codigo, Linea.Descripcion, Linea.ValorUnitario, Linea.DescuentoPorciento,
                    Linea.DescuentoImporte, Linea.IvaPorciento, Linea.IvaImporte, Linea.Importe, Linea.Observaciones, Linea.Pedimento, Linea.FhaPedimento, Linea.AduanaPedimento}))
                Sql.Append("); ")
            Next
            ' SELECT @Id comes after the COMMIT, so ExecuteScalar returns the header's id.
            Sql.Append("COMMIT TRAN; SELECT @Id")
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql.ToString(), cn)
                ' SQL Server allows at most 2100 parameters per command. With 61 header values and
                ' 16 per line, an operation fits at most 127 lines.
                For i = 0 To Values.Count - 1
                    ' Any value that is Nothing is sent as an empty string.
                    cmd.Parameters.AddWithValue("@p" & i, If(Values(i), ""))
                Next
                cn.Open()
                Return CInt(cmd.ExecuteScalar())
            End Using
        End Function
    End Class
End Namespace
