' Looks up a card and records a deposit in the external database named by a
' CLS_ConfigDineroElectronicoInfo. CLS_DineroElectronicoBAL forwards each call unchanged to
' CLS_DineroElectronicoDAL, which builds a fresh connection string from the info object's server,
' database, user and password on every call. Errors are shown in a message box instead of being
' thrown.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Public Class CLS_DineroElectronicoBAL
    Public Shared Function ObtenerDatosDeTarjeta(ByVal numTarjeta As String, ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As DataTable
        Return CLS_DineroElectronicoDAL.ObtenerDatosDeTarjeta(numTarjeta, DineroElectronicoInfo)
    End Function

    Public Shared Function SaveDeposito(ByVal idCuenta As Integer, ByVal cantidad As Double, ByVal idDepositoBanco As Integer, ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Integer
        Return CLS_DineroElectronicoDAL.SaveDeposito(idCuenta, cantidad, idDepositoBanco, DineroElectronicoInfo)
    End Function
End Class

Public Class CLS_DineroElectronicoDAL
    ''' <summary>
    ''' Returns the eTarjeta rows matching the card number with positive num_doc; on error it shows
    ''' a message box and returns Nothing if the connection could not be created, or the empty table
    ''' if Fill failed.
    ''' </summary>
    Public Shared Function ObtenerDatosDeTarjeta(ByVal numTarjeta As String, ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As DataTable
        Dim dtDatos As DataTable = Nothing
        Try
            Using cn As New SqlConnection(SqlHelper.BuildSQLConnectionString(DineroElectronicoInfo.serverName, DineroElectronicoInfo.UserName, DineroElectronicoInfo.Password, DineroElectronicoInfo.BddName))
                Using cmd As New SqlCommand("SELECT * FROM eTarjeta WHERE NoTarjeta = @NoTarjeta AND num_doc > 0", cn)
                    ' A Nothing card number is sent as an empty string.
                    cmd.Parameters.AddWithValue("@NoTarjeta", If(numTarjeta, ""))
                    dtDatos = New DataTable
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dtDatos)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            MessageBox.Show("CLS_DineroElectronicoDAL: ObtenerDatosDeTarjeta: " & ex.Message)
        End Try

        Return dtDatos
    End Function

    ''' <summary>
    ''' Records a deposit of cantidad for account idCuenta, linked to bank deposit idDepositoBanco,
    ''' and returns ExecuteNonQuery's result, or 0 after a message box if anything fails.
    ''' </summary>
    Public Shared Function SaveDeposito(ByVal idCuenta As Integer, ByVal cantidad As Double, ByVal idDepositoBanco As Integer, ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Integer
        Try
            ' The insert, the num_doc update and the folio increment are sent as one batch
            ' between BEGIN TRAN and COMMIT TRAN; with XACT_ABORT an error in any of them rolls
            ' back all three. The amount is written with a decimal point whatever the culture.
            Dim SQLString As String = "SET XACT_ABORT ON;BEGIN TRAN;"
            ' idCuenta is embedded as a quoted literal, e.g. '17'; cve_bloq 33, user INTERFASE and
            ' referencia SALDO are fixed values.
            SQLString += "INSERT INTO eMovimiento (cve_bloq, fha_alta, usuario, actualizado, numdocpadre, blqpadre, cont_enc, referencia, idCuenta, Deposito, IdBancoDeposito) VALUES ('33', getdate(), 'INTERFASE', 0, 0, 0, 1,'SALDO','" & idCuenta & "'," & cantidad.ToString(Globalization.CultureInfo.InvariantCulture) & "," & idDepositoBanco & ");"
            ' Sets num_doc from cve_enc on every row whose num_doc is positive or NULL, not only
            ' the row just inserted; rows with num_doc 0 or below are left unchanged.
            SQLString += "UPDATE eMovimiento SET num_doc = cve_enc WHERE (num_doc > 0 or num_doc is null);"
            ' Advances the current folio of the eMovimiento block by one for each saved deposit.
            SQLString += "UPDATE dbCONF_BLOQ SET FOL_ACT = (FOL_ACT + 1) WHERE des_bloq = 'eMovimiento';"
            SQLString += "COMMIT TRAN;"
            Return SqlHelper.ExecuteNonQuery(SQLString, SqlHelper.BuildSQLConnectionString(DineroElectronicoInfo.serverName, DineroElectronicoInfo.UserName, DineroElectronicoInfo.Password, DineroElectronicoInfo.BddName))
        Catch ex As Exception
            MessageBox.Show("CLS_DineroElectronicoDAL: SaveDeposito: " & ex.Message)
        End Try
        Return 0
    End Function
End Class
