Namespace EntityObjects
    ''' <summary>An invoice operation as the interface files bring it: header, receiver, lines and complements.</summary>
    Public Class CLS_InterfaseGenericOperationInfo
        ''' <summary>
        ''' Every reference-type member starts with a value: the nested info objects are created
        ''' with the instance, strings start as "" and the lists start empty, so a reader can use
        ''' TipoComprobante.Descripcion, Receptor.Rfc or Detalle.Count on a fresh object without a
        ''' null check.
        ''' </summary>
        Public Property TipoComprobante As New CLS_TipoComprobanteInfo
        ''' <summary>
        ''' FolioNumber and the other Decimal members start at 0, so an amount or number the
        ''' interface file never filled reads as 0, not as missing.
        ''' </summary>
        Public Property FolioNumber As Decimal
        Public Property FolioSerie As String = ""
        Public Property Sucursal As New CLS_SucursalInfo
        Public Property FormaPago As String = ""
        Public Property CondicionesPago As String = ""
        Public Property MetodoPago As String = ""
        Public Property MotivoDescuento As String = ""
        Public Property Moneda As String = ""
        Public Property Paridad As Decimal
        Public Property NumeroControl As String = ""
        Public Property NumeroOrden As String = ""
        Public Property NumeroRemision As String = ""
        ''' <summary>
        ''' Receptor and EntregarA are two distinct CLS_ReceptorInfo instances, each with its own
        ''' DomicilioFical; changing one leaves the other as it was.
        ''' </summary>
        Public Property Receptor As New CLS_ReceptorInfo
        Public Property EntregarA As New CLS_ReceptorInfo
        ''' <summary>
        ''' No member of this class computes a total: Subtotal, the discount, tax and retention
        ''' amounts and TotalImporte are held as given, so keeping them consistent with each other
        ''' and with Detalle is up to whoever fills the object.
        ''' </summary>
        Public Property Subtotal As Decimal
        Public Property DescuentoPorciento As Decimal
        Public Property DescuentoImporte As Decimal
        Public Property IvaRetenido As Decimal
        Public Property IsrRetenido As Decimal
        Public Property TasaIva As Decimal
        Public Property TotalIva As Decimal
        Public Property ISHPorciento As Decimal
        Public Property ISHImporte As Decimal
        Public Property TotalImporte As Decimal
        Public Property Estatus As String = ""
        ''' <summary>
        ''' The header's free notes run from Observaciones1 to Observaciones10, while a line's start
        ''' at Observaciones and go on from Observaciones2, so code copying between the two has to
        ''' map them by hand.
        ''' </summary>
        Public Property Observaciones1 As String = ""
        Public Property Observaciones2 As String = ""
        Public Property Observaciones3 As String = ""
        Public Property Observaciones4 As String = ""
        Public Property Observaciones5 As String = ""
        Public Property Observaciones6 As String = ""
        Public Property Observaciones7 As String = ""
        Public Property Observaciones8 As String = ""
        Public Property Observaciones9 As String = ""
        Public Property Observaciones10 As String = ""
        Public Property ExtraNumerico1 As Decimal
        Public Property ExtraNumerico2 As Decimal
        Public Property ExtraNumerico3 As Decimal
        Public Property ExtraNumerico4 As Decimal
        Public Property ExtraNumerico5 As Decimal
        Public Property ExtraNumerico6 As Decimal
        Public Property ExtraNumerico7 As Decimal
        Public Property ExtraNumerico8 As Decimal
        Public Property ExtraNumerico9 As Decimal
        Public Property ExtraNumerico10 As Decimal
        Public Property esEditable As Boolean
        Public Property IepsPorciento As Decimal
        Public Property IepsImporte As Decimal
        Public Property FacturakFileNameTXT As String = ""
        Public Property NumCtaPago As String = ""
        Public Property SerieFolioFiscalOriginal As String = ""
        Public Property FolioFiscalOriginal As String = ""
        Public Property MontoFolioFiscalOriginal As Decimal
        ''' <summary>
        ''' A Date cannot be Nothing, so when no original folio date is set this reads as
        ''' Date.MinValue (1 January 0001).
        ''' </summary>
        Public Property FechaFolioFiscalOriginal As Date
        Public Property PDFFile As String = ""
        ''' <summary>
        ''' Detalle holds one CLS_OperacionDetalleInfo per line and CCE the foreign-trade
        ''' complements; both are empty lists until filled.
        ''' </summary>
        Public Property Detalle As New List(Of CLS_OperacionDetalleInfo)
        Public Property CCE As New List(Of Complementos.CLS_ComercioExteriorInfo)
    End Class

    Public Class CLS_TipoComprobanteInfo
        Public Property Descripcion As String = ""
    End Class

    Public Class CLS_SucursalInfo
        ''' <summary>
        ''' Id is an Integer and reads 0 when no branch was set.
        ''' </summary>
        Public Property Id As Integer
    End Class

    ''' <summary>The receiver of an invoice, or whom it is delivered to.</summary>
    Public Class CLS_ReceptorInfo
        Public Property ClaveCliente As String = ""
        Public Property Rfc As String = ""
        Public Property NombreComercial As String = ""
        Public Property RazonSocial As String = ""
        Public Property Email As String = ""
        ''' <summary>
        ''' The member keeps the name DomicilioFical as it stands; it is created with the receptor,
        ''' so its address strings are "" rather than Nothing.
        ''' </summary>
        Public Property DomicilioFical As New CLS_DomicilioFiscalInfo
    End Class

    Public Class CLS_DomicilioFiscalInfo
        Public Property Calle As String = ""
        Public Property noExterior As String = ""
        Public Property noInterior As String = ""
        Public Property Referencia As String = ""
        Public Property Colonia As String = ""
        Public Property Localidad As String = ""
        Public Property Municipio As String = ""
        Public Property Estado As String = ""
        Public Property Pais As String = ""
        Public Property CodigoPostal As String = ""
    End Class

    ''' <summary>A line of an invoice operation.</summary>
    Public Class CLS_OperacionDetalleInfo
        ''' <summary>
        ''' Cantidad, ValorUnitario, the discount, IVA and IEPS members and Importe are all stored
        ''' as given; nothing here derives Importe from quantity and unit value.
        ''' </summary>
        Public Property Cantidad As Decimal
        Public Property Unidades As String = ""
        Public Property Identificacion As String = ""
        Public Property Codigo As String = ""
        Public Property Descripcion As String = ""
        Public Property ValorUnitario As Decimal
        Public Property DescuentoPorciento As Decimal
        Public Property DescuentoImporte As Decimal
        Public Property IvaPorciento As Decimal
        Public Property IvaImporte As Decimal
        Public Property Importe As Decimal
        Public Property Observaciones As String = ""
        Public Property Pedimento As String = ""
        ''' <summary>
        ''' FhaPedimento is a String, not a Date, so whatever text the file brought is kept without
        ''' being parsed.
        ''' </summary>
        Public Property FhaPedimento As String = ""
        Public Property AduanaPedimento As String = ""
        ''' <summary>
        ''' The line's IEPS rate member is named IepsPorcentaje, while the header's is
        ''' IepsPorciento; mapping code must use each name as it stands.
        ''' </summary>
        Public Property IepsPorcentaje As Decimal
        Public Property IepsImporte As Decimal
        Public Property Observaciones2 As String = ""
        Public Property Observaciones3 As String = ""
        Public Property Observaciones4 As String = ""
        Public Property Observaciones5 As String = ""
        Public Property Observaciones6 As String = ""
        Public Property Observaciones7 As String = ""
        Public Property Observaciones8 As String = ""
        Public Property Observaciones9 As String = ""
        Public Property Observaciones10 As String = ""
        Public Property ExtraNumerico1 As Decimal
        Public Property ExtraNumerico2 As Decimal
        Public Property ExtraNumerico3 As Decimal
        Public Property ExtraNumerico4 As Decimal
        Public Property ExtraNumerico5 As Decimal
        Public Property ExtraNumerico6 As Decimal
        Public Property ExtraNumerico7 As Decimal
        Public Property ExtraNumerico8 As Decimal
        Public Property ExtraNumerico9 As Decimal
        Public Property ExtraNumerico10 As Decimal
        ''' <summary>
        ''' Both flags start as False when nothing sets them.
        ''' </summary>
        Public Property ExcluirDelCFD As Boolean
        Public Property ExcluirDeImpresion As Boolean
    End Class

    ''' <summary>A mapping of the book gFieldsImport: a source book's fields to a destination book.</summary>
    Public Class CLS_FieldsImport_Info
        Public Property ID As Integer
        Public Property Producto As String = ""
        Public Property BookOrigen As String = ""
        Public Property BookDestino As String = ""
        Public Property BookDestinoInterno As String = ""
        ''' <summary>
        ''' Detalle holds the field pairs of the mapping, one CLS_FieldsImportDetail_Info each, and
        ''' starts as an empty list.
        ''' </summary>
        Public Property Detalle As New List(Of CLS_FieldsImportDetail_Info)
    End Class

    Public Class CLS_FieldsImportDetail_Info
        ''' <summary>
        ''' All four members are strings starting as "", so a pair read without a TipoCampo or
        ''' Parametro has empty text there, not Nothing.
        ''' </summary>
        Public Property CampoOrigen As String = ""
        Public Property CampoDestino As String = ""
        Public Property TipoCampo As String = ""
        Public Property Parametro As String = ""
    End Class
End Namespace
