Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BussinesLayer
    ''' <summary>
    ''' Builds the structure of one of the module's books: its register entry and a template with
    ''' one field per "FieldName:TYPE" (TEXTO, CLAVE, NUMERO, FECHA, SINO), laid out one under
    ''' the other.
    ''' </summary>
    Friend Module CLS_DEBooks
        ''' <summary>
        ''' The fields of a points document (books DE_Ventas and DE_UsoPuntos): the invoice read
        ''' from the point of sale's XML, whether its points were applied, and how many.
        ''' </summary>
        Public ReadOnly PuntosFields() As String = {"PuntoVenta:TEXTO", "FhaEmision:FECHA", "NumHabt:TEXTO", "NombreHuesp:TEXTO", "FhaEntrada:FECHA",
            "FhaSalida:FECHA", "NumReferencia:NUMERO", "TarjetaDE:TEXTO", "totSinImpuestos:NUMERO", "totDescuento:NUMERO", "propina:NUMERO",
            "IVA:NUMERO", "ISH:NUMERO", "totImporte:NUMERO", "Procesado:SINO", "DE_TotPuntos:NUMERO"}

        Public Function BookStructure(ByVal AssemblyName As String, ByVal BookName As String, ByVal Description As String, ByVal Fields() As String) As CLS_BookStructure
            Dim TheBook As New CLS_BookInfo With {.Name = BookName, .Description = Description, .ActualFolio = 1, .InitialFolio = 1,
                .LastUser = LORVAVEX.PROCNASA.[GLOBAL].gUsuario.Login, .Status = CLS_BookInfo.eStatus.Open, .IsForModule = True, .ModuleName = AssemblyName}
            Dim TheTemplate As New CLS_Template(BookName) With {.Description = Description, .Version = "1.0.0.1", .Fields = New CLS_Template_Field_Collection}
            For i = 0 To Fields.Length - 1
                Dim Parts() As String = Fields(i).Split(":"c)
                TheTemplate.Fields.Add(New CLS_Template_Fields With {.FieldName = Parts(0), .Description = Parts(0), .FieldType = Parts(1),
                    .Coord_X = 5, .Coord_Y = 5 + 21 * i, .TabIndex = i, .Width = 200, .Length = 255, .SectionType = "E"c, .ActualizaChecka = True})
            Next
            Return New CLS_BookStructure(AssemblyName, TheBook, String.Format("Book para el registro de {0}", Description), TheTemplate)
        End Function

        ''' <summary>
        ''' Adds to a Clave/Descripcion catalog book each "Clave|Descripcion" row whose Clave it
        ''' does not hold yet, so running it again adds nothing twice.
        ''' </summary>
        Public Sub FillCatalog(ByVal BookName As String, ByVal Rows() As String)
            Dim HeaderTable As String = CoreFoundation.eBook.DataLayer.Functions.GetHeaderTableName(BookName)
            For Each Row As String In Rows
                Dim Parts() As String = Row.Split("|"c)
                Using cn As New SqlConnection(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString), cmd As New SqlCommand(String.Format("SELECT COUNT(*) FROM {0} WHERE Clave = @Clave AND num_doc > 0", HeaderTable), cn)
                    cmd.Parameters.AddWithValue("@Clave", Parts(0))
                    cn.Open()
                    If CInt(cmd.ExecuteScalar()) > 0 Then Continue For
                End Using
                CoreFoundation.eBook.DataLayer.Functions.InsertinBook(BookName, New List(Of CLS_FieldValues) From {New CLS_FieldValues("Clave", Parts(0)), New CLS_FieldValues("Descripcion", Parts(1))})
            Next
        End Sub
    End Module
End Namespace
