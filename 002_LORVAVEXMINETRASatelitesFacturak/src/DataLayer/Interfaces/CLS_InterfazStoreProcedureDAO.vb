' Runs an import implemented as a stored procedure whose name is kept in a configuration book.
' ImportDocuments finds the book's table through CLS_MAESTRA and takes the StoreProcedure column
' from the first row with num_doc above zero. It runs that procedure on this DAO's connection and
' reports start, end or failure through SetNewMensaje. GetDocumentId returns the num_doc of such a
' row from the same book, or 0 when there is none.
Namespace DataLayer.Interfaces
Public Class CLS_InterfazStoreProcedureDAO
    Inherits CLS_GenericSQLInterfaseDAO

    ''' <summary>
    ''' The book name passed to GetHeaderTableName to find the physical configuration table that
    ''' both methods use.
    ''' </summary>
    Public Const BookName As String = "InterfazStoreProcCfg"
#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal SQLConnString As String)
        MyBase.New(SQLConnString)
    End Sub
#End Region

#Region "Method"
    ''' <summary>
    ''' Does nothing when gSystemConfig is Nothing. A missing configuration table or row throws, but
    ''' a failure while running the procedure is only reported as a message and is not rethrown.
    ''' </summary>
    Public Sub ImportDocuments()
        Try
            If gSystemConfig IsNot Nothing Then
                Dim mCmdText As String
                Dim eBOOK As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = PROCNASA.GLOBAL.CONFIG.SystemConnectionString}
                ' The book lookup and the configuration query use the system connection string,
                ' while the procedure runs on this DAO's ConnectionString, so the two may point at
                ' different databases.
                Dim tableName As String = eBOOK.GetHeaderTableName(BookName)
                If Not String.IsNullOrEmpty(tableName) Then
                    Dim sqlcmdText As String = String.Format("select top 1 * from {0} where num_doc > 0;", tableName)
                    Dim mdbRows As DataTable = PROCNASA.DataAccess.SqlHelper.ExecuteDatatable(sqlcmdText, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                    If mdbRows IsNot Nothing AndAlso mdbRows.Rows.Count > 0 Then
                        Try
                            ' The procedure name is the trimmed StoreProcedure value. Because
                            ' CommandType is StoredProcedure, this text is treated as a procedure
                            ' name, not as a SQL statement.
                            mCmdText = mdbRows.Rows(0)("StoreProcedure").ToString.Trim()
                            SetNewMensaje("Realizando Importacion (" & Now.ToShortTimeString & ")...")
                            Using mConn As New SqlClient.SqlConnection(ConnectionString)
                                Using mCmd As SqlClient.SqlCommand = New SqlClient.SqlCommand(mCmdText, mConn)
                                    mConn.Open()
                                    mCmd.CommandType = CommandType.StoredProcedure
                                    ' The timeout is 360 seconds, six times the SqlCommand default
                                    ' of 30.
                                    mCmd.CommandTimeout = 360
                                    mCmd.ExecuteNonQuery()
                                    mConn.Close()
                                End Using
                            End Using
                            SetNewMensaje("Finalizando Importacion (" & Now.ToShortTimeString & ")...")
                        Catch ex As Exception
                            SetNewMensaje("Problema de Importacion: " & ex.Message)
                        End Try
                    Else
                        Throw New Exception("No existe registro de Configuración Interfase DradaLin.")
                    End If
                Else
                    Throw New Exception("No fue posible encontrar la tabla de Configuración Interfase DradaLin.")
                End If
            End If
        Catch ex As Exception
            ' Configuration errors are rethrown as a plain Exception with a prefixed message.
            Dim message As String = String.Format("CLS_InterfazDradaLinDAO.ImportDocuments: {0}", ex.Message)
            Throw New Exception(message)
        End Try
    End Sub

    ''' <summary>
    ''' The SQL returns the first num_doc above zero when one exists and 0 otherwise, so the caller
    ''' never receives a null scalar. The table name is looked up on ConnectionString, but the query
    ''' runs on the system connection string. The Object result is converted to Integer on return.
    ''' </summary>
    Public Function GetDocumentId() As Integer
        Try
            Dim eBOOK As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
            Dim HeadersTableName As String = eBOOK.GetHeaderTableName(BookName)
            If Not String.IsNullOrEmpty(HeadersTableName) Then
                Dim mSql As New System.Text.StringBuilder
                mSql.AppendLine(String.Format("if exists(select top 1 num_doc from {0} where num_Doc > 0)", HeadersTableName))
                mSql.AppendLine(String.Format("select top 1 num_doc from {0} where num_Doc > 0;", HeadersTableName))
                mSql.AppendLine("else")
                mSql.AppendLine("select 0;")
                Return PROCNASA.DataAccess.SqlHelper.ExecuteScalar(mSql.ToString, PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            Else
                Throw New Exception(String.Format("No pude encontrar la tabla de encabezado del book {0}", BookName))
            End If
        Catch ex As Exception
            Dim message As String = String.Format("CLS_InterfazDradaLinDAO.GetDocumentId: {0}", ex.Message)
            Console.WriteLine(message)
            Throw New Exception(message)
        End Try
    End Function
#End Region

End Class
End Namespace
