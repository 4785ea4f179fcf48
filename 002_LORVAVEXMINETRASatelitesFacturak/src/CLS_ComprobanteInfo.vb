''' <summary>
''' An invoice as the point of sale and the concentrator exchange it, serialized as XML (see
''' MOD_Funciones.SerializeConprobante): the sale, its stay, its card and its totals.
''' </summary>
Public Class CLS_ComprobanteInfo
    Public Property PuntoVenta As String = ""
    Public Property NumReferencia As Long
    Public Property FhaEmision As Date
    Public Property NumHabt As String = ""
    Public Property NombreHuesp As String = ""
    Public Property FhaEntrada As Date
    Public Property FhaSalida As Date
    Public Property TarjetaDE As String = ""
    Public Property totSinImpuestos As Decimal
    Public Property totDescuento As Decimal
    Public Property propina As Decimal
    Public Property IVA As Decimal
    Public Property ISH As Decimal
    Public Property totImporte As Decimal
End Class
