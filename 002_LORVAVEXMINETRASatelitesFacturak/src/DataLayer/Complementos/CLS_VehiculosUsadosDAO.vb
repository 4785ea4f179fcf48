Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Namespace DataLayer.Complementos
    ''' <summary>The used-vehicle complements of the imported invoices (table FacturaVehiculoUsado).</summary>
    Public Class CLS_VehiculosUsadosDAO
        ''' <summary>
        ''' Returns the rows affected by the single INSERT, which is 1 when it succeeds.
        ''' </summary>
        Public Function Insert(ByVal Info As CLS_VehiculoUsadoInfo) As Integer
            Using cn As New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString),
                  cmd As New SqlCommand("INSERT INTO FacturaVehiculoUsado (OperacionGenericId, OperacionId, OperacionBookId, NumeroSerie, Marca, Tipo, NumeroMotor, ClaveVehicular, " &
                                        "Modelo, NIV, AduanaNumero, Aduana, AduanaFecha, MontoAdquisicion, Valor, MontoEnajenacion) VALUES (@OperacionGenericId, @OperacionId, " &
                                        "@OperacionBookId, @NumeroSerie, @Marca, @Tipo, @NumeroMotor, @ClaveVehicular, @Modelo, @NIV, @AduanaNumero, @Aduana, @AduanaFecha, " &
                                        "@MontoAdquisicion, @Valor, @MontoEnajenacion)", cn)
                With Info
                    ' Maps each parameter name to its property. Parameters bind by name, so the
                    ' entry order does not have to follow the column list.
                    For Each Value In New Dictionary(Of String, Object) From {{"OperacionGenericId", .OperacionGenericId}, {"OperacionId", .OperacionId}, {"OperacionBookId", .OperacionBookId},
                        {"NumeroSerie", .NumeroSerie}, {"Marca", .Marca}, {"Tipo", .Tipo}, {"NumeroMotor", .NumeroMotor}, {"ClaveVehicular", .ClaveVehicular}, {"Modelo", .Modelo},
                        {"NIV", If(.NIV, "")}, {"AduanaNumero", .AduanaNumero}, {"Aduana", .Aduana}, {"AduanaFecha", .AduanaFecha}, {"MontoAdquisicion", .MontoAdquisicion},
                        {"Valor", .Valor}, {"MontoEnajenacion", .MontoEnajenacion}}
                        ' Any value that is Nothing is sent as an empty string, so no parameter
                        ' goes as DBNull from this method.
                        cmd.Parameters.AddWithValue("@" & Value.Key, If(Value.Value, ""))
                    Next
                End With
                cn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class

    ''' <summary>The invoice series (table FacturaSerie).</summary>
    Public Class CLS_SerieDAO
        ''' <summary>The series of that code, or Nothing.</summary>
        Public Function GetSerieBySerie(ByVal Serie As String) As CLS_SerieInfo
            ' With TOP 1 and no ORDER BY, the server picks which row comes back when two rows
            ' share a Serie.
            Using cn As New SqlConnection(LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString),
                  cmd As New SqlCommand("SELECT TOP 1 Serie, BookId FROM FacturaSerie WHERE Serie = @Serie", cn)
                cmd.Parameters.AddWithValue("@Serie", Serie)
                cn.Open()
                Using reader = cmd.ExecuteReader()
                    ' No matching row yields Nothing.
                    If Not reader.Read() Then Return Nothing
                    ' GetString and GetInt32 need non-null string and int columns. A NULL Serie or
                    ' BookId throws here.
                    Return New CLS_SerieInfo With {.Serie = reader.GetString(0), .BookId = reader.GetInt32(1)}
                End Using
            End Using
        End Function
    End Class
End Namespace
