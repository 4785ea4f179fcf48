Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    Public Class CLS_TarjetasDineroElectrBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' ClientId is kept as text. The balance queries join it to eClient.num_doc and treat
            ' '-1' as a free card, and AltaClienteDE writes the new client's id into it as a
            ' string.
            Return CLS_DEBooks.BookStructure(AssemblyName, "TarjetasDineroElectr", "Pool de tarjetas", {CLS_TarjetasDineroElectrInfo.FieldNames.TarjetaDineroEl & ":TEXTO", CLS_TarjetasDineroElectrInfo.FieldNames.ClientId & ":TEXTO"})
        End Function
    End Class
End Namespace
