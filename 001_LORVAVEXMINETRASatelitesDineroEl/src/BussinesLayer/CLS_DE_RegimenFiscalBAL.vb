Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BussinesLayer
    Public Class CLS_DE_RegimenFiscalBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Clave and Descripcion are the two columns FillCatalog relies on: it looks up
            ' existing rows by Clave and inserts both fields.
            Return CLS_DEBooks.BookStructure(AssemblyName, "DE_RegimenFiscal", "Régimen fiscal", {"Clave:CLAVE", "Descripcion:TEXTO"})
        End Function

        ''' <summary>Seeds the SAT catalog of tax regimes (c_RegimenFiscal).</summary>
        Public Sub FillDataBase()
            ' Each entry is split on '|' into Clave and Descripcion. FillCatalog skips any Clave
            ' already live in the book, so repeated calls insert nothing twice and only codes
            ' appended to this list are added. A description that itself holds a '|' would keep
            ' only the text before it, and an entry with no '|' has no Parts(1) to read.
            CLS_DEBooks.FillCatalog("DE_RegimenFiscal", {
                "601|General de Ley Personas Morales", "603|Personas Morales con Fines no Lucrativos",
                "605|Sueldos y Salarios e Ingresos Asimilados a Salarios", "606|Arrendamiento",
                "607|Régimen de Enajenación o Adquisición de Bienes", "608|Demás ingresos",
                "610|Residentes en el Extranjero sin Establecimiento Permanente en México", "611|Ingresos por Dividendos (socios y accionistas)",
                "612|Personas Físicas con Actividades Empresariales y Profesionales", "614|Ingresos por intereses",
                "615|Régimen de los ingresos por obtención de premios", "616|Sin obligaciones fiscales",
                "620|Sociedades Cooperativas de Producción que optan por diferir sus ingresos", "621|Incorporación Fiscal",
                "622|Actividades Agrícolas, Ganaderas, Silvícolas y Pesqueras", "623|Opcional para Grupos de Sociedades",
                "624|Coordinados", "625|Régimen de las Actividades Empresariales con ingresos a través de Plataformas Tecnológicas",
                "626|Régimen Simplificado de Confianza"})
        End Sub
    End Class
End Namespace
