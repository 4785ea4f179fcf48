Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace BussinesLayer
    Public Class CLS_DE_UsoCFDIBAL
        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            ' Same Clave/Descripcion layout as the tax-regime book, so FillCatalog can seed it the
            ' same way.
            Return CLS_DEBooks.BookStructure(AssemblyName, "DE_UsoCFDI", "Uso CFDI", {"Clave:CLAVE", "Descripcion:TEXTO"})
        End Function

        ''' <summary>Seeds the SAT catalog of CFDI uses (c_UsoCFDI).</summary>
        Public Sub FillDataBase()
            ' Codes are alphanumeric (G01, CP01), and the duplicate check compares them as exact
            ' strings. Running this again leaves existing codes untouched and does not update a
            ' changed description. Only a new code added here reaches the book, inserted through
            ' InsertinBook with the module's system connection string.
            CLS_DEBooks.FillCatalog("DE_UsoCFDI", {
                "G01|Adquisición de mercancías", "G02|Devoluciones, descuentos o bonificaciones", "G03|Gastos en general",
                "I01|Construcciones", "I02|Mobiliario y equipo de oficina por inversiones", "I03|Equipo de transporte",
                "I04|Equipo de computo y accesorios", "I05|Dados, troqueles, moldes, matrices y herramental",
                "I06|Comunicaciones telefónicas", "I07|Comunicaciones satelitales", "I08|Otra maquinaria y equipo",
                "D01|Honorarios médicos, dentales y gastos hospitalarios", "D02|Gastos médicos por incapacidad o discapacidad",
                "D03|Gastos funerales", "D04|Donativos", "D05|Intereses reales efectivamente pagados por créditos hipotecarios (casa habitación)",
                "D06|Aportaciones voluntarias al SAR", "D07|Primas por seguros de gastos médicos",
                "D08|Gastos de transportación escolar obligatoria", "D09|Depósitos en cuentas para el ahorro, primas que tengan como base planes de pensiones",
                "D10|Pagos por servicios educativos (colegiaturas)", "S01|Sin efectos fiscales", "CP01|Pagos", "CN01|Nómina"})
        End Sub
    End Class
End Namespace
