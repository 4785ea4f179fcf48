Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BussinesLayer
    Public Class CLS_DE_CarYCredBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Five fields, stacked in order: Tarjeta, PVenta and Referencia as text, then Cargo
            ' and Credito as numbers.
            Return CLS_DEBooks.BookStructure(AssemblyName, "DE_CarYCred", "Cargos y créditos", {"Tarjeta:TEXTO", "PVenta:TEXTO", "Referencia:TEXTO", "Cargo:NUMERO", "Credito:NUMERO"})
        End Function
    End Class
End Namespace
