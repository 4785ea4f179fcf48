Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    Public Class CLS_DE_ConfigBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' The field names come from CLS_DE_ConfigInfo.FieldNames, so renaming them there
            ' renames these template fields. The provider id is numeric and the other two fields
            ' are text.
            Return CLS_DEBooks.BookStructure(AssemblyName, "ConfiguracionDE", "Proveedor de tarjetas", {CLS_DE_ConfigInfo.FieldNames.IdProveedorTarjet & ":NUMERO", CLS_DE_ConfigInfo.FieldNames.UrlBIO & ":TEXTO", CLS_DE_ConfigInfo.FieldNames.ClientKeyBio & ":TEXTO"})
        End Function
    End Class
End Namespace
