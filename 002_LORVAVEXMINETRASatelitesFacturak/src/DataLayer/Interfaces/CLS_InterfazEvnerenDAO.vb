' Queries received CFD documents registered within a date range. GetComprobantesReceived resolves
' three physical table names through CLS_MAESTRA and reads the company record for the Sociedad
' column. It then builds a single SELECT that joins received documents to operation types and
' suppliers, and runs it through ExecuteDatatable.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Namespace DataLayer.Interfaces
Public Class CLS_InterfazEvnerenDAO
    Inherits CLS_BaseDataObject

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns one row per received document with num_doc &gt; 0 whose FHA_ALTA lies between the
    ''' two dates inclusive, with the dates sent as yyyy-MM-dd literals. A document with no matching
    ''' operation type gets Tipo 1, and one with no supplier matching its RFC gets an empty
    ''' ClaveProveedor.
    ''' </summary>
    Public Function GetComprobantesReceived(FechaInicial As Date, FechaFinal As Date) As DataTable
        Dim mHeaderName As String
        Dim mJoinName As String
        Dim mSupplierName As String
        Dim mSQL As New System.Text.StringBuilder
        Dim sqlString As String
        Dim results As New DataTable
        Try
            Dim maestras As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = Me.ConnectionString}
            mHeaderName = maestras.GetHeaderTableName("eFact_ReceivedCFD")
            mJoinName = maestras.GetHeaderTableName("eFact_OperType")
            mSupplierName = maestras.GetHeaderTableName("eSupplier")

            Dim daoCompania As New CLS_CompaniaBAL
            Dim Compania As CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo = daoCompania.GetCompaniaInfo()
            mSQL.Append("select  isnull(f.CFDType,1) as Tipo")
            mSQL.AppendLine(",a.[FHA_ALTA]")
            mSQL.AppendLine(",a.[USUARIO]")
            ' The company reference is embedded as a SQL literal, so single quotes are doubled:
            ' A'B becomes A''B.
            mSQL.AppendFormat(",'{0}' as Sociedad", Replace(Compania.DomicilioFical.Referencia, "'", "''"))
            mSQL.AppendLine(",a.InvoiceDate as FechaDocumento")
            mSQL.AppendLine(",'' as FechaContabilizacion")
            ' Referencia joins series and number, so series A with number 15 gives A15.
            mSQL.AppendLine(",isnull(a.FolioSeries,'') + convert(nvarchar(50),isnull(a.FolioNumber,'')) as Referencia")
            mSQL.AppendLine(",a.Total")
            mSQL.AppendLine(",a.Moneda")
            mSQL.AppendLine(",a.TasaIVA as ImpuestoTasa")
            mSQL.AppendLine(",a.IVA as ImpuestoImporte")
            mSQL.AppendLine(",a.UUID")
            mSQL.AppendLine(",a.NoDeOrden ")
            mSQL.AppendLine(",a.EmisorRFC ")
            mSQL.AppendLine(",a.EmisorName ")
            mSQL.AppendLine(",ISNULL(s.ClaveProveedor,'') as ClaveProveedor ")
            ' The FROM and JOIN fragments are appended without line breaks, so each ends in a
            ' space to keep the SQL tokens apart.
            mSQL.AppendFormat("from {0} a ", mHeaderName)
            mSQL.AppendFormat("left join {0} f on a.OperationType = f.NUM_DOC ", mJoinName)
            mSQL.AppendFormat("left join {0} s on a.EmisorRFC = s.RFC ", mSupplierName)
            mSQL.AppendFormat("where (a.num_doc>0) and (a.[FHA_ALTA] between '{0}' and '{1}')", FechaInicial.ToString("yyyy-MM-dd"), FechaFinal.ToString("yyyy-MM-dd"))
            sqlString = mSQL.ToString
            results = Me.ExecuteDatatable(sqlString, Nothing, Nothing)
        Catch ex As Exception
            Throw ex
        End Try
        Return results
    End Function

End Class
End Namespace
