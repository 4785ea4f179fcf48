''' <summary>
''' A Windows form that credits an amount to an electronic-money card account. On load it checks
''' that the electronic-money configuration exists, loads it and tests its database connection. It
''' then fills the merchant and movement-type lists, locking them when the configuration fixes a
''' value. The save button looks up the card and asks the user to confirm the amount. It then
''' records a deposit through CLS_DineroElectronicoBAL, using the configuration loaded at startup.
''' The form-level DineroElectronicoInfo is the state both handlers share, so the load handler must
''' finish before any save.
''' </summary>
Public Class Frm_AbonarSaldo

    ''' <summary>
    ''' Starts empty and is replaced in the load handler by the stored configuration; the save
    ''' handler passes it to every data call.
    ''' </summary>
    Dim DineroElectronicoInfo As New CLS_ConfigDineroElectronicoInfo
    Private Sub Frm_AbonarSaldo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            Dim configDineroElectronico As New CLS_ConfigDineroElectronicoBAL

            ' Each failed check calls End, which terminates the whole application rather than just
            ' closing this form.
            If Not configDineroElectronico.ExistDineroElectronico Then
                MessageBox.Show("No se ha configurado Dinero Electrónico [Opción Utilerías en Ebook]", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If

            DineroElectronicoInfo = configDineroElectronico.LoadDineroElectronicoConfig()


            ' A missing configuration object and a failed connection test are reported with
            ' different messages, but both stop the program.
            If Not DineroElectronicoInfo Is Nothing Then
                If Not configDineroElectronico.ValidaConexionDineroElectronico(DineroElectronicoInfo) Then
                    MessageBox.Show("No se pudo conectar a la BDD Dinero Electrónico." + vbCrLf +
                                    "[Revisar Configuración de la conexión en el book DineroElectronicoConfig]", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End
                End If
            Else
                MessageBox.Show("Está vacía la Configuración Dinero Electrónico." + vbCrLf +
                                    "[Opción Utilerías en Ebook]", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End
            End If

            ' Both lists come from the business layer; the merchant list depends on the connection
            ' details in the loaded configuration.
            Dim BancoCajaDeposito As DataTable = configDineroElectronico.dtBancoDeposito(DineroElectronicoInfo)

            Dim TipoMovimiento As DataTable = configDineroElectronico.dtTipoDeMoviento()


            ComboBox_BancoDeposito.DataSource = BancoCajaDeposito
            ComboBox_BancoDeposito.DisplayMember = "Nombre"
            ComboBox_BancoDeposito.ValueMember = "num_doc"

            ComboBox_TipoMvto.DataSource = TipoMovimiento
            ComboBox_TipoMvto.DisplayMember = "DescripMovimiento"
            ComboBox_TipoMvto.ValueMember = "CveMovimiento"

            ' A blank TipoMovimiento leaves the movement list enabled for the user. "D" selects
            ' row 0, and any other value selects row 1. The row order returned by dtTipoDeMoviento
            ' therefore decides which type is shown.
            If DineroElectronicoInfo.TipoMovimiento.Trim <> "" Then
                If DineroElectronicoInfo.TipoMovimiento.Trim = "D" Then
                    ComboBox_TipoMvto.SelectedIndex = 0
                    ComboBox_TipoMvto.Enabled = False

                Else

                    ComboBox_TipoMvto.SelectedIndex = 1
                    ComboBox_TipoMvto.Enabled = False
                End If
            End If

            ' Zero or a negative value means no merchant is fixed, so the list stays enabled.
            If DineroElectronicoInfo.BancoCajaDeposito > 0 Then

                ' The stored BancoCajaDeposito is the num_doc of the merchant row.
                ComboBox_BancoDeposito.SelectedValue = DineroElectronicoInfo.BancoCajaDeposito
                ComboBox_BancoDeposito.Enabled = False
            End If


        Catch ex As Exception
            MessageBox.Show("Frm_AbonarSaldo_Load: " & ex.Message)
            End
        End Try
    End Sub

    Private Sub SaveSimpleButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSimpleButton.Click

        Try

            Dim CantidadADepositarRetirar As Double
            Dim BancoCajaDeposito As Long
            Dim CveMovimiento As String


            CantidadADepositarRetirar = CType(SpinEdit1.Value, Double)
            ' An empty selection converts to 0 for the merchant and Nothing for the movement key.
            ' Nothing never equals "D", so it falls to the deposits-only message.
            BancoCajaDeposito = CType(ComboBox_BancoDeposito.SelectedValue, Long)
            CveMovimiento = CType(ComboBox_TipoMvto.SelectedValue, String)

            ' Blocks zero and negative amounts, for example 0 or -50, before any database lookup
            ' is made.
            If CantidadADepositarRetirar <= 0 Then
                MessageBox.Show("La cantidad debe ser mayor a CERO." + vbCrLf +
                                "No se realizará ningún movimiento.", "", MessageBoxButtons.OK,
                                MessageBoxIcon.Information)

                Exit Sub
            End If

            ' The card number is trimmed before the lookup, and a Nothing or empty table is
            ' treated as an unknown card.
            Dim Info As DataTable = CLS_DineroElectronicoBAL.ObtenerDatosDeTarjeta(NumTarjetaTextEdit.Text.Trim, DineroElectronicoInfo)

            If Not Info Is Nothing AndAlso Info.Rows.Count > 0 Then
                If MessageBox.Show("Esta usted seguro de aplicar el movimiento" + vbCrLf +
                                "por la cantidad de : $ " + CantidadADepositarRetirar.ToString.Trim +
                                " pesos.", "",
                                MessageBoxButtons.OKCancel,
                                MessageBoxIcon.Question) = DialogResult.OK Then

                    If CveMovimiento = "D" Then
                        ' Only the first returned row's IdCuenta is used. Any transaction id of
                        ' zero or less skips both the success message and the reset.
                        Dim IdTransaccion As Integer = CLS_DineroElectronicoBAL.SaveDeposito(CLng(Info.Rows(0)("IdCuenta").ToString.Trim), _
                                                                                             CantidadADepositarRetirar, _
                                                                                             BancoCajaDeposito, DineroElectronicoInfo)
                        If IdTransaccion > 0 Then

                            MessageBox.Show("Movimiento aplicado con éxito.", "",
                                          MessageBoxButtons.OK, MessageBoxIcon.Information)

                            ' Resets the amount and returns focus to it so the next deposit can be
                            ' typed straight away.
                            SpinEdit1.Value = 0

                            SpinEdit1.Focus()
                        End If

                    Else
                        ' Withdrawals are never sent to the data layer; only the "D" movement key
                        ' reaches SaveDeposito.
                        MessageBox.Show("Esta configuración solo permite aplicar Depósitos." + vbCrLf +
                                "No se realizará ningún movimiento.", "",
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Exit Sub
                    End If

                Else
                    MessageBox.Show("Movimiento cancelado." + vbCrLf +
                                "No se realizará ningún movimiento.", "",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
            Else
                MessageBox.Show("El número de Tarjeta no existe." + vbCrLf +
                                "No se realizará ningún movimiento.", "", MessageBoxButtons.OK,
                                MessageBoxIcon.Information)
            End If


        Catch ex As Exception
            MessageBox.Show("SaveSimpleButton_Click: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the form and then disposes it, releasing its controls immediately.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SimpleButton1.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub PanelControl2_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PanelControl2.Paint

    End Sub
End Class
