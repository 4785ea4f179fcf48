Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BussinesLayer
    Public Class CLS_DE_GiroBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' A plain Clave/Descripcion catalog. Nothing in this class seeds it, unlike the tax
            ' catalogs.
            Return CLS_DEBooks.BookStructure(AssemblyName, "DE_Giro", "Giros", {"Clave:CLAVE", "Descripcion:TEXTO"})
        End Function
    End Class
End Namespace
