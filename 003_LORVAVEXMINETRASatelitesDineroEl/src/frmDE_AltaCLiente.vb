' Registers a new electronic-money customer from a form. On load, the card field is capped at 16
' characters, and the KeyPress handler drops keys that are neither control nor numeric, so the
' card is typed as digits only. Saving checks, in order, that a card number is present, that name,
' RFC and email are non-blank, that the card exists unassigned in the pool, and that the email is
' not already registered. Only then does the business layer register the customer. Each failed
' check shows a message and keeps the form open, and success closes it.
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer

Public Class frmDE_AltaCLiente
    Private Sub frmDE_AltaCLiente_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16

        Catch ex As Exception
            MessageBox.Show("frmPagosPolizasCxC_Load: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The wait cursor is set before the Try, but every exit path, including each Exit Sub, passes
    ''' through Finally, which restores the default cursor.
    ''' </summary>
    Private Sub btnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnGuardar.ItemClick
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim sNombreCliente As String = NombreClienteTextBox1.Text
        Dim sRFCcliente As String = RFCclienteTextBox2.Text
        Dim sEmailCliente As String = emailClienteTextBox3.Text

        Try
            Dim TarjetaDE_Ingresada As String = ""

            ' A missing card number is reported before the other fields are looked at, so blank
            ' name, RFC or email is only flagged once some card text is entered.
            If String.IsNullOrEmpty(TarjetaDEClienteTextEdit.Text) = False Then
                TarjetaDE_Ingresada = TarjetaDEClienteTextEdit.Text.Trim()

                If sNombreCliente.Trim() = "" Or sRFCcliente.Trim() = "" Or sEmailCliente.Trim() = "" Then
                    MessageBox.Show("Todos los campos deben estar llenos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                'VERIFICACIONES DE CLIENTE:
                '- Tarjeta del Cliente esté en el Pool de Tarjetas y en estatus "Stock" no Asignada:

                'Correo Spoofing (Válidar que el mismo mail no esté registrado con otro RFC)
                Dim ConsultaSaldoDE As New CLS_ConsultaSaldoDEbal

                ' The email lookup runs only when the card check passes, so a missing or already
                ' assigned card is reported even if the email is also taken.
                If ConsultaSaldoDE.TarjetaDE_ExisteSinAsignar(TarjetaDE_Ingresada) = False Then
                    MessageBox.Show("Tarjeta de Dinero Electrónico no existe en el Pool de Tarjetas o ya fué asignada.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    If ConsultaSaldoDE.UserEmail_ExisteRegistrado(sEmailCliente) = True Then
                        MessageBox.Show("Correo Electrónico del Cliente ya existe en la Base de Datos de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If
                End If

                'Si el resultado fué positivo de lo anterior, entonces se da de Alta el cliente:
                Dim AltaClienteDEbal As CLS_AltaClienteDEbal = New CLS_AltaClienteDEbal

                ' Only the card number was trimmed. Name, RFC and email go through as typed. A
                ' False result leaves the form open with its entries for another attempt.
                If AltaClienteDEbal.AltaClienteDE(TarjetaDE_Ingresada, sNombreCliente, sRFCcliente, sEmailCliente) = True Then
                    MessageBox.Show("Cliente dado de Alta correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    MessageBox.Show("El Cliente recibirá un eMail con sus datos de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                Else
                    MessageBox.Show("Error en la alta del cliente, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                MessageBox.Show("Favor de ingresar un número de Tarjeta de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub TarjetaDEClienteTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        ' Control characters such as Backspace still pass so the field stays editable. Any other
        ' non-numeric key is swallowed.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub
End Class
