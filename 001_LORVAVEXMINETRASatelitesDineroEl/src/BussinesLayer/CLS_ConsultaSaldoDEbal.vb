Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace BussinesLayer
    ''' <summary>
    ''' Reads the cards, their holders, the points of sale and the balances from the books. A
    ''' card's holder is the eClient of its pool row (TarjetasDineroElectr.ClientId; -1 while the
    ''' card is free), and its balance is the credits less the charges of the holder's account in
    ''' ePoliza, as the report API_GetSaldo computes it.
    ''' </summary>
    Public Class CLS_ConsultaSaldoDEbal
        Public Property ConnectionString As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

        Private Function Header(ByVal BookName As String) As String
            Return New CLS_MAESTRA With {.ConnectionString = ConnectionString}.GetHeaderTableName(BookName)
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

        ''' <summary>The account of the card's holder; throws when the card has none.</summary>
        Public Function GetCveCtaContableCliente(ByVal CveTarjetaDE As String) As String
            Dim dt = Query(String.Format("SELECT TOP 1 E.CveCtaContable FROM {0} T INNER JOIN {1} E ON E.num_doc = T.ClientId WHERE T.TarjetaDineroEl = @p0 AND T.num_doc > 0 AND E.num_doc > 0",
                                         Header("TarjetasDineroElectr"), Header("eClient")), CveTarjetaDE)
            If dt.Rows.Count = 0 OrElse String.IsNullOrEmpty(dt.Rows(0)(0).ToString) Then Throw New Exception(String.Format("La tarjeta {0} no tiene cliente asignado.", CveTarjetaDE))
            Return dt.Rows(0)(0).ToString
        End Function

        ''' <summary>The income account of the point of sale; throws when it is not in the catalog.</summary>
        Public Function GetCveCtaContablePropiedad(ByVal ClavePOS As String) As String
            Dim dt = Query(String.Format("SELECT TOP 1 CveCtaContable FROM {0} WHERE ClavePOS = @p0 AND num_doc > 0", Header("PuntosDeVenta")), ClavePOS)
            If dt.Rows.Count = 0 OrElse String.IsNullOrEmpty(dt.Rows(0)(0).ToString) Then Throw New Exception(String.Format("El punto de venta {0} no existe.", ClavePOS))
            Return dt.Rows(0)(0).ToString
        End Function

        Public Function catalogoPropiedadesPOS() As DataTable
            Return Query(String.Format("SELECT ClavePOS, DescripcionPOS FROM {0} WHERE num_doc > 0 ORDER BY DescripcionPOS", Header("PuntosDeVenta")))
        End Function

        ''' <summary>The card's balance; 0 for a card without holder.</summary>
        Public Function ConsultaSaldo(ByVal CveTarjetaDE As String) As Double
            Dim dt = Query(String.Format("SELECT ISNULL(SUM(P.Credito), 0) - ISNULL(SUM(P.Cargo), 0) FROM {0} T INNER JOIN {1} E ON E.num_doc = T.ClientId " &
                                         "INNER JOIN {2} P ON P.CveCtaContable = E.CveCtaContable WHERE T.TarjetaDineroEl = @p0 AND T.num_doc > 0 AND E.num_doc > 0 AND P.num_doc > 0",
                                         Header("TarjetasDineroElectr"), Header("eClient"), Header("ePoliza")), CveTarjetaDE)
            Return If(dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)), 0, CDbl(dt.Rows(0)(0)))
        End Function

        ''' <summary>Whether the card is in the pool and still free (ClientId -1).</summary>
        Public Function TarjetaDE_ExisteSinAsignar(ByVal CveTarjetaDE As String) As Boolean
            Return Query(String.Format("SELECT num_doc FROM {0} WHERE TarjetaDineroEl = @p0 AND ClientId = '-1' AND num_doc > 0", Header("TarjetasDineroElectr")), CveTarjetaDE).Rows.Count > 0
        End Function

        Public Function UserEmail_ExisteRegistrado(ByVal Email As String) As Boolean
            Return Query(String.Format("SELECT num_doc FROM {0} WHERE Email = @p0 AND num_doc > 0", Header("eClient")), Email).Rows.Count > 0
        End Function

        ''' <summary>The name of the card's holder, or Nothing when the card has none.</summary>
        Public Function NombreClienteTarjeta(ByVal CveTarjetaDE As String) As String
            Dim dt = Query(String.Format("SELECT TOP 1 E.NombreComercial FROM {0} T INNER JOIN {1} E ON E.num_doc = T.ClientId WHERE T.TarjetaDineroEl = @p0 AND T.num_doc > 0 AND E.num_doc > 0",
                                         Header("TarjetasDineroElectr"), Header("eClient")), CveTarjetaDE)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0).ToString)
        End Function

        ''' <summary>
        ''' The movements of the card's account in date order, each with the balance before and
        ''' after it (as the report Movimientos lists them).
        ''' </summary>
        Public Function MovimientosTarjeta(ByVal CveTarjetaDE As String) As DataTable
            Dim dt = Query(String.Format("SELECT num_doc AS Id, FechaMovto, ReferenciaMovto, Cargo, Credito, FolioPoliza FROM {0} WHERE CveCtaContable = @p0 AND num_doc > 0 ORDER BY FechaMovto, num_doc",
                                         Header("ePoliza")), GetCveCtaContableCliente(CveTarjetaDE))
            dt.Columns.Add("SaldoInicial", GetType(Double)).SetOrdinal(3)
            dt.Columns.Add("SaldoFinal", GetType(Double)).SetOrdinal(6)
            Dim Saldo As Double = 0
            For Each Row As DataRow In dt.Rows
                Row("SaldoInicial") = Saldo
                Saldo = Math.Round(Saldo + CDbl(If(IsDBNull(Row("Credito")), 0, Row("Credito"))) - CDbl(If(IsDBNull(Row("Cargo")), 0, Row("Cargo"))), 2)
                Row("SaldoFinal") = Saldo
            Next
            Return dt
        End Function

        ''' <summary>Every assigned card with its holder and balance (as the report API_TarjetasDineroElectronico).</summary>
        Public Function TarjetasAsignadas() As DataTable
            Return Query(String.Format("SELECT T.TarjetaDineroEl, E.NombreComercial, E.CveCtaContable, ROUND((SELECT ISNULL(SUM(P.Credito), 0) - ISNULL(SUM(P.Cargo), 0) FROM {2} P " &
                                       "WHERE P.CveCtaContable = E.CveCtaContable AND P.num_doc > 0), 2) AS Saldo FROM {0} T INNER JOIN {1} E ON E.num_doc = T.ClientId " &
                                       "WHERE T.num_doc > 0 AND E.num_doc > 0 ORDER BY T.TarjetaDineroEl", Header("TarjetasDineroElectr"), Header("eClient"), Header("ePoliza")))
        End Function
    End Class
End Namespace
