Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    Public Class CLS_ProspectosBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Five text fields named by CLS_ProspectosInfo.FieldNames, stacked in this order. The
            ' first one (CorreoElectroni) sits at the top with tab index 0.
            Return CLS_DEBooks.BookStructure(AssemblyName, "PROSPECTOS", "Prospectos", {CLS_ProspectosInfo.FieldNames.CorreoElectroni & ":TEXTO", CLS_ProspectosInfo.FieldNames.Empresa & ":TEXTO", CLS_ProspectosInfo.FieldNames.NombreyApellido & ":TEXTO", CLS_ProspectosInfo.FieldNames.Puesto & ":TEXTO", CLS_ProspectosInfo.FieldNames.Telefono & ":TEXTO"})
        End Function
    End Class
End Namespace
