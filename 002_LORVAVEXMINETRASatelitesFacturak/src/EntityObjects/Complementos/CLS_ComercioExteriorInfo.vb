Namespace EntityObjects.Complementos
    ''' <summary>The SAT foreign-trade complement (Comercio Exterior 1.0) of an invoice.</summary>
    Public Class CLS_ComercioExteriorInfo
        ''' <summary>
        ''' Strings start as "", the Integer and Decimal members at 0, and Emisor, Receptor and
        ''' Destinatario are created with the complement, so each can be filled field by field
        ''' without creating it first.
        ''' </summary>
        Public Property Version As String = ""
        Public Property TipoOperacion As String = ""
        Public Property ClaveDePedimento As String = ""
        Public Property CertificadoOrigen As Integer
        Public Property NumCertificadoOrigen As String = ""
        Public Property NumeroExportadorConfiable As String = ""
        Public Property Incoterm As String = ""
        Public Property Subdivision As Integer
        Public Property Observaciones As String = ""
        ''' <summary>
        ''' TipoCambioUSD and TotalUSD are separate stored values; the class does not compute
        ''' TotalUSD from the goods' ValorDolares.
        ''' </summary>
        Public Property TipoCambioUSD As Decimal
        Public Property TotalUSD As Decimal
        Public Property Emisor As New CLS_Emisor
        Public Property Receptor As New CLS_Receptor
        Public Property Destinatario As New CLS_Destinatario
        ''' <summary>
        ''' Mercancias starts as an empty list; each CLS_Mercancia in turn starts with its own empty
        ''' DescripcionesEspecificas list.
        ''' </summary>
        Public Property Mercancias As New List(Of CLS_Mercancia)
    End Class

    Public Class CLS_Emisor
        Public Property Curp As String = ""
    End Class

    Public Class CLS_Receptor
        Public Property Curp As String = ""
        Public Property NumRegIdTrib As String = ""
    End Class

    Public Class CLS_Destinatario
        Public Property NumRegIdTrib As String = ""
        Public Property Rfc As String = ""
        Public Property Curp As String = ""
        Public Property Nombre As String = ""
        Public Property Domicilio As New CLS_Domicilio
    End Class

    ''' <summary>
    ''' This address names its numbers NumeroExterior and NumeroInterior, while
    ''' CLS_DomicilioFiscalInfo uses noExterior and noInterior, so copying a receiver's fiscal
    ''' address into a destinatario's needs a field-by-field mapping.
    ''' </summary>
    Public Class CLS_Domicilio
        Public Property Calle As String = ""
        Public Property NumeroExterior As String = ""
        Public Property NumeroInterior As String = ""
        Public Property Colonia As String = ""
        Public Property Localidad As String = ""
        Public Property Referencia As String = ""
        Public Property Municipio As String = ""
        Public Property Estado As String = ""
        Public Property Pais As String = ""
        Public Property CodigoPostal As String = ""
    End Class

    Public Class CLS_Mercancia
        Public Property NoIdentificacion As String = ""
        Public Property FraccionArancelaria As String = ""
        ''' <summary>
        ''' CantidadAduana, ValorUnitarioAduana and ValorDolares are stored independently; nothing
        ''' here multiplies quantity by unit value.
        ''' </summary>
        Public Property CantidadAduana As Decimal
        Public Property UnidadAduana As String = ""
        Public Property ValorUnitarioAduana As Decimal
        Public Property ValorDolares As Decimal
        Public Property DescripcionesEspecificas As New List(Of CLS_DescripcionEspecifica)
    End Class

    Public Class CLS_DescripcionEspecifica
        Public Property SubModelo As String = ""
        Public Property NumeroSerie As String = ""
    End Class

    ''' <summary>The SAT used-vehicle complement of an invoice.</summary>
    Public Class CLS_VehiculoUsadoInfo
        Public Property NumeroSerie As String = ""
        Public Property Marca As String = ""
        Public Property Tipo As String = ""
        Public Property NumeroMotor As String = ""
        Public Property ClaveVehicular As String = ""
        Public Property Modelo As String = ""
        Public Property NIV As String = ""
        Public Property AduanaNumero As String = ""
        Public Property Aduana As String = ""
        ''' <summary>
        ''' AduanaFecha is a Date and reads as Date.MinValue when never set.
        ''' </summary>
        Public Property AduanaFecha As Date
        Public Property MontoAdquisicion As Decimal
        Public Property Valor As Decimal
        Public Property MontoEnajenacion As Decimal
        ''' <summary>
        ''' The three operation ids are Integers that start at 0, which is what a complement not yet
        ''' tied to an operation carries.
        ''' </summary>
        Public Property OperacionGenericId As Integer
        Public Property OperacionId As Integer
        Public Property OperacionBookId As Integer
    End Class

    ''' <summary>An invoice series and the book of its invoices.</summary>
    Public Class CLS_SerieInfo
        Public Property Serie As String = ""
        ''' <summary>
        ''' BookId starts at 0 when no book was set.
        ''' </summary>
        Public Property BookId As Integer
    End Class
End Namespace
