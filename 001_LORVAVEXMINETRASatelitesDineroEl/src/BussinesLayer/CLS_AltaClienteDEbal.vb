Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.EntityLayer

Namespace BussinesLayer
    ''' <summary>
    ''' Registers a card holder: an eClient whose account is the card number, and the pool card
    ''' assigned to it.
    ''' </summary>
    Public Class CLS_AltaClienteDEbal
        ''' <summary>
        ''' Returns False when saving the client yields no positive id. Otherwise it returns True
        ''' only if at least one live pool row (num_doc &gt; 0) for that card took the new id.
        ''' </summary>
        Public Function AltaClienteDE(ByVal Tarjeta As String, ByVal Nombre As String, ByVal RFC As String, ByVal Email As String) As Boolean
            Dim ClientBAL As New CLS_eClientBAL
            ' The card number also serves as the client's account (CveCtaContable), which is how
            ' the balance queries join ePoliza movements to the card. The email doubles as the
            ' holder's user.
            Dim Id As Integer = ClientBAL.Save(New CLS_eClientInfo With {.Tarjeta = Tarjeta, .NombreComercial = Nombre, .RazonSocial = Nombre, .RFC = RFC,
                .Email = Email, .CveCtaContable = Tarjeta, .Estatus = True, .UsrSocio = Email, .MensajeAlta = "Alta de tarjeta " & Tarjeta})
            If Id <= 0 Then Return False
            Dim HeaderTable As String = CoreFoundation.eBook.DataLayer.Functions.GetHeaderTableName("TarjetasDineroElectr")
            Using cn As New SqlConnection(ClientBAL.ConnectionString), cmd As New SqlCommand(String.Format("UPDATE {0} SET ClientId = @ClientId, actualizado = 1 WHERE TarjetaDineroEl = @Tarjeta AND num_doc > 0", HeaderTable), cn)
                ' ClientId is a text field of the pool book, so the id is sent as a string: 42
                ' becomes "42".
                cmd.Parameters.AddWithValue("@ClientId", Id.ToString)
                cmd.Parameters.AddWithValue("@Tarjeta", Tarjeta)
                cn.Open()
                Return cmd.ExecuteNonQuery() > 0
            End Using
        End Function
    End Class
End Namespace
