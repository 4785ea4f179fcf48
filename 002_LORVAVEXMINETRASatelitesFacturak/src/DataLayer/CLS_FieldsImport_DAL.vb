Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer
    ''' <summary>
    ''' The mappings of the book gFieldsImport: a header document (Producto, BookOrigen,
    ''' BookDestino, BookDestinoInterno) with its detail rows (CampoOrigen, CampoDestino,
    ''' TipoCampo, Parametro), linked by the header's num_doc.
    ''' </summary>
    Public Class CLS_FieldsImport_DAL
        ''' <summary>
        ''' The header and detail table names of this book are resolved on every call through a new
        ''' CLS_MAESTRA.
        ''' </summary>
        Private Const BookName As String = "gFieldsImport"
        Public Property ConnectionString As String

        Public Sub New(ByVal ConnectionString As String)
            ' Nothing or an empty string falls back to the system connection string, so
            ' New(Nothing) and New("") both target the main database.
            Me.ConnectionString = If(String.IsNullOrEmpty(ConnectionString), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString, ConnectionString)
        End Sub

        ''' <summary>
        ''' Carries this instance's connection string, so table names resolve against the same
        ''' database the queries run on.
        ''' </summary>
        Private Function Maestra() As CLS_MAESTRA
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}
        End Function

        Private Function Query(ByVal Sql As String, ByVal ParamArray Values() As Object) As DataTable
            Using cn As New SqlConnection(ConnectionString), cmd As New SqlCommand(Sql, cn), da As New SqlDataAdapter(cmd)
                For i = 0 To Values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Dim dt As New DataTable
                da.Fill(dt)
                Return dt
            End Using
        End Function

        ''' <summary>
        ''' Header fields only; detail rows are written by InsertDetail after the header has a
        ''' num_doc.
        ''' </summary>
        Private Function Fields(ByVal Info As CLS_FieldsImport_Info) As List(Of CLS_FieldValues)
            Return New List(Of CLS_FieldValues) From {New CLS_FieldValues("Producto", Info.Producto), New CLS_FieldValues("BookOrigen", Info.BookOrigen),
                New CLS_FieldValues("BookDestino", Info.BookDestino), New CLS_FieldValues("BookDestinoInterno", Info.BookDestinoInterno)}
        End Function

        ''' <summary>
        ''' Issues one INSERT per detail row, each on its own connection and outside any shared
        ''' transaction. Info.ID must already hold the header's num_doc. Nothing values are stored
        ''' as empty strings.
        ''' </summary>
        Private Sub InsertDetail(ByVal Info As CLS_FieldsImport_Info)
            For Each Detail In Info.Detalle
                Query(String.Format("INSERT INTO {0} (num_doc, CampoOrigen, CampoDestino, TipoCampo, Parametro) VALUES (@p0, @p1, @p2, @p3, @p4)", Maestra().GetDetailTableName(BookName)),
                      Info.ID, If(Detail.CampoOrigen, ""), If(Detail.CampoDestino, ""), If(Detail.TipoCampo, ""), If(Detail.Parametro, ""))
            Next
        End Sub

        ''' <summary>The mapping num_doc = Id with its detail, or Nothing.</summary>
        Public Function GetEntityObject(ByVal Id As Integer) As CLS_FieldsImport_Info
            ' Id 0, a negative Id, or a mapping whose num_doc was negated fails Load's num_doc > 0
            ' filter and returns Nothing.
            Return Load("num_doc = @p0", Id).FirstOrDefault()
        End Function

        Public Function GetFieldsByProduct(ByVal productName As String) As List(Of CLS_FieldsImport_Info)
            ' Returns every live mapping for the product in num_doc order, or an empty list when
            ' none match.
            Return Load("Producto = @p0", productName)
        End Function

        Private Function Load(ByVal Where As String, ByVal Value As Object) As List(Of CLS_FieldsImport_Info)
            Dim Result As New List(Of CLS_FieldsImport_Info)
            For Each Row As DataRow In Query(String.Format("SELECT * FROM {0} WHERE num_doc > 0 AND {1} ORDER BY num_doc", Maestra().GetHeaderTableName(BookName), Where), Value).Rows
                Dim Info As New CLS_FieldsImport_Info With {.ID = CInt(Row("num_doc")), .Producto = Row("Producto").ToString, .BookOrigen = Row("BookOrigen").ToString,
                    .BookDestino = Row("BookDestino").ToString, .BookDestinoInterno = Row("BookDestinoInterno").ToString}
                ' The detail query has no num_doc > 0 filter. Info.ID is always positive here
                ' because the header query already required it.
                For Each Detail As DataRow In Query(String.Format("SELECT * FROM {0} WHERE num_doc = @p0 ORDER BY cve_det", Maestra().GetDetailTableName(BookName)), Info.ID).Rows
                    Info.Detalle.Add(New CLS_FieldsImportDetail_Info With {.CampoOrigen = Detail("CampoOrigen").ToString, .CampoDestino = Detail("CampoDestino").ToString,
                        .TipoCampo = Detail("TipoCampo").ToString, .Parametro = Detail("Parametro").ToString})
                Next
                Result.Add(Info)
            Next
            Return Result
        End Function

        ''' <summary>Adds the mapping and its detail; returns its num_doc.</summary>
        Public Function Insert(ByVal Info As CLS_FieldsImport_Info) As Integer
            ' InsertinBook's result, the new num_doc, is written back into Info before
            ' InsertDetail reads it.
            Info.ID = Functions.InsertinBook(BookName, Fields(Info), Nothing, ConnectionString)
            InsertDetail(Info)
            Return Info.ID
        End Function

        ''' <summary>Rewrites the mapping and replaces its detail; returns the rows changed.</summary>
        Public Function Update(ByVal Info As CLS_FieldsImport_Info) As Integer
            ' The detail is replaced wholesale: every row for the id is deleted, then Info.Detalle
            ' is reinserted. An empty Detalle leaves the mapping with no detail. The return value
            ' counts only what UpdateinBook reports.
            Dim Changed = Functions.UpdateinBook(BookName, Fields(Info), Nothing, Info.ID, ConnectionString)
            DeleteDetailTable(Info.ID)
            InsertDetail(Info)
            Return Changed
        End Function

        ''' <summary>Deletes the mapping (its num_doc is negated, as books delete).</summary>
        Public Function DeleteHeaderTable(ByVal Id As Integer) As Integer
            ' Negating num_doc hides the header from Load's filter, while its detail rows stay in
            ' place. A second call with the same Id matches nothing. Id is returned whether or not
            ' a row changed.
            Query(String.Format("UPDATE {0} SET num_doc = num_doc * -1 WHERE num_doc = @p0", Maestra().GetHeaderTableName(BookName)), Id)
            Return Id
        End Function

        Public Function DeleteDetailTable(ByVal Id As Integer) As Integer
            ' Removes the rows outright, unlike the header's negation. Id is returned regardless
            ' of how many rows went.
            Query(String.Format("DELETE FROM {0} WHERE num_doc = @p0", Maestra().GetDetailTableName(BookName)), Id)
            Return Id
        End Function
    End Class
End Namespace
