Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    Public Class CLS_PuntosDeVentaBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return CLS_DEBooks.BookStructure(AssemblyName, "PuntosDeVenta", "Puntos de venta", {CLS_PuntosDeVentaInfo.FieldNames.DescripcionPOS & ":TEXTO",
                CLS_PuntosDeVentaInfo.FieldNames.ClavePOS & ":CLAVE", CLS_PuntosDeVentaInfo.FieldNames.CveCtaContable & ":CLAVE", CLS_PuntosDeVentaInfo.FieldNames.IdPropiedad & ":TEXTO"})
        End Function

        ''' <summary>
        ''' Returns the id of the lookup that lists the hotels (points of sale) for a procedure
        ''' parameter: the read-only subset HELP_HOTELES over the book PuntosDeVenta, created the
        ''' first time.
        ''' </summary>
        Public Shared Function GetOrCreateHelpHoteles() As Integer
            Dim SubSetBAL As New CLS_SubSet
            Dim Help As CLS_SubsetInfo = SubSetBAL.GetSubSetConfiguration("HELP_HOTELES")
            If Help IsNot Nothing AndAlso Help.Id > 0 Then Return Help.Id
            Help = New CLS_SubsetInfo With {.Code = "HELP_HOTELES", .Title = "HOTELES", .SourceType = 1, .SourceId = New CLS_Book().GetId("PuntosDeVenta"),
                .ReadOnly = True, .AllowEdit = False, .AllowNew = False, .AllowDelete = False}
            Return SubSetBAL.Save(Help)
        End Function
    End Class
End Namespace
