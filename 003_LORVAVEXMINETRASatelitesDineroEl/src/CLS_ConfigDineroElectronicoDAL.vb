Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.CORE
Imports LORVAVEX.PROCNASA.DataAccess

''' <summary>
''' Reads and writes the electronic-money settings as a single record, folio 1, of the
''' "DineroElectronicoConfig" book. The read in All_Fields and the write in Update must keep
''' using the same book name and folio.
''' </summary>
Public Class CLS_ConfigDineroElectronicoDAL
    Private Shared className As String = "CLS_DineroElectronicoDAL."

    ''' <summary>
    ''' Returns Nothing when the book holds no record yet. Save relies on that to choose between
    ''' Insert and Update.
    ''' </summary>
    Public Shared Function GetEntityObject() As CLS_ConfigDineroElectronicoInfo
        Dim DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo = Nothing
        Try
            All_Fields(DineroElectronicoInfo)
        Catch ex As Exception
            ' The rethrown exception carries only the class and method name in front of the
            ' original message.
            Dim msg As String = String.Format("{0}GetEntityObject.{1}", className, ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return DineroElectronicoInfo
    End Function

    ''' <summary>
    ''' ByRef lets the new object reach the caller. When the book is empty, the argument stays
    ''' as passed, Nothing from GetEntityObject.
    ''' </summary>
    Private Shared Sub All_Fields(ByRef DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo)
        Dim minetra As New CLS_Book()
        Dim BookArray As ArrayList = minetra.GetBookFields("DineroElectronicoConfig", 1)
        Dim pValues As Hashtable
        If BookArray.Count > 0 Then
            ' Only the first record returned is used.
            pValues = BookArray(0)
            DineroElectronicoInfo = New CLS_ConfigDineroElectronicoInfo()

            With DineroElectronicoInfo
                ' These keys must match the FieldName values in the template and the keys
                ' written by GetHashtable, including case, such as "serverName".
                .serverName = pValues.Item("serverName")
                .BddName = pValues.Item("BddName")
                .UserName = pValues.Item("UserName")
                .Password = pValues.Item("Password")
                ._tipoMovimiento = pValues.Item("TipoMovimiento")
                ._bancoCajaDeposito = pValues.Item("BancoCajaDeposito")
            End With
        End If

    End Sub

    Public Shared Function Insert(ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Integer
        Dim book As New CLS_Book()

        Return book.AddBook(GetHashtable(DineroElectronicoInfo))

    End Function
    Public Shared Function Update(ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As Integer

        Dim book As New CORE.CLS_Book()
        Return book.UpdateBook("DineroElectronicoConfig", 1, GetHashtable(DineroElectronicoInfo))

    End Function
    ''' <summary>
    ''' A Nothing argument fails inside the With block and is rethrown with the class prefix.
    ''' </summary>
    Public Shared Function GetHashtable(ByVal infoA As CLS_ConfigDineroElectronicoInfo) As Hashtable
        Dim hash As New Hashtable()
        Try
            With infoA
                hash.Add("serverName", .serverName)
                hash.Add("BddName", .BddName)
                hash.Add("UserName", .UserName)
                hash.Add("Password", .Password)
                hash.Add("TipoMovimiento", ._tipoMovimiento)
                hash.Add("BancoCajaDeposito", ._bancoCajaDeposito)
            End With
        Catch ex As Exception
            Dim msg As String = String.Format("{0}.GetHashTable.{1}", className, ex.Message)
            Throw New Exception(msg)
        End Try
        Return hash
    End Function

    Public Shared Function dtBancoDeposito(ByVal DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo) As DataTable
        ' The ID and NOMBRE aliases give this list the same column names as dtTipoDeMoviento.
        Return SqlHelper.GetDatatableQuery("MINETRA", $"SELECT Caja as ID,DESCRIPCION AS NOMBRE FROM CG_Cajas", DineroElectronicoInfo.UserName, DineroElectronicoInfo.Password, DineroElectronicoInfo.serverName)
    End Function

    Public Shared Function dtTipoDeMoviento()
        Dim dataTable As DataTable = New DataTable
        dataTable.Columns.Add("ID", GetType(String))
        dataTable.Columns.Add("NOMBRE", GetType(String))

        ' ID and NOMBRE hold the same text, so the stored value is the text shown.
        dataTable.Rows.Add(New String() {Tipo_Movimiento.CARGO, Tipo_Movimiento.CARGO})
        dataTable.Rows.Add(New String() {Tipo_Movimiento.NOTA_CREDITO, Tipo_Movimiento.NOTA_CREDITO})

        Return dataTable
    End Function

End Class
