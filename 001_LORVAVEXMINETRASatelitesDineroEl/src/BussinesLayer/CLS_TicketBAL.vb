Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    Public Class CLS_TicketBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Seven fields from CLS_TicketInfo.FieldNames, stacked in this order. Hotel,
            ' Referencia, FolioPoliza, NoTarjeta and UsuarioCargo are text, and Cargo and Credito
            ' are numbers.
            Return CLS_DEBooks.BookStructure(AssemblyName, "Ticket", "Tickets", {CLS_TicketInfo.FieldNames.Hotel & ":TEXTO", CLS_TicketInfo.FieldNames.Referencia & ":TEXTO", CLS_TicketInfo.FieldNames.FolioPoliza & ":TEXTO", CLS_TicketInfo.FieldNames.NoTarjeta & ":TEXTO", CLS_TicketInfo.FieldNames.UsuarioCargo & ":TEXTO", CLS_TicketInfo.FieldNames.Cargo & ":NUMERO", CLS_TicketInfo.FieldNames.Credito & ":NUMERO"})
        End Function
    End Class
End Namespace
