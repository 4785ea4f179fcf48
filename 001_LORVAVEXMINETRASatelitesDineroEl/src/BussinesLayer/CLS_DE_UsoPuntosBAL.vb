Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BussinesLayer
    Public Class CLS_DE_UsoPuntosBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Shares PuntosFields with DE_Ventas, so both books get the same sixteen fields.
            ' Editing that array changes both templates.
            Return CLS_DEBooks.BookStructure(AssemblyName, "DE_UsoPuntos", "Uso de puntos", CLS_DEBooks.PuntosFields)
        End Function
    End Class
End Namespace
