' Edits and stores the connection settings and two default choices (deposit bank and movement
' type) held in a settings object shared by every handler. On load it creates the configuration
' book if it is missing, loads the stored settings or falls back to initial connection data, and
' fills the text fields. The two lists and the save button are enabled only after a connection
' check succeeds. The validate and save buttons both copy the controls back through EndEdit before
' testing the connection, and save writes only after that test passes.
Imports DineroElectronicoCore
Imports MinetraCore

Public Class Frm_Configurac
    ''' <summary>
    ''' Filled on load and updated by EndEdit. Every other method reads it, so it must be set before
    ''' loadControls runs.
    ''' </summary>
    Private DineroElectronicoInfo As CLS_ConfigDineroElectronicoInfo
    Private DineroElectronicoBal As New CLS_ConfigDineroElectronicoBAL

    Private Sub Frm_Configurac_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            If DineroElectronicoBal.ExistDineroElectronico = False Then
                MessageBox.Show("No existe book de Configuración de Dinero Electrónico, se creará a continuación.", "",
MessageBoxButtons.OK, MessageBoxIcon.Information)
                DineroElectronicoBal.CreateDineroElectronicoBook()
            End If

            DineroElectronicoInfo = DineroElectronicoBal.LoadDineroElectronicoConfig()

            ' When nothing is stored yet, the initial connection data is used so the text fields
            ' still have values to show.
            If DineroElectronicoInfo Is Nothing Then
                DineroElectronicoInfo = DineroElectronicoBal.cargaDatosConexionIniales
            End If
            ' loadControls leaves the lists and save disabled, so they stay off unless the check
            ' below succeeds and loadCombos finishes.
            loadControls()
            If DineroElectronicoBal.ValidaConexionDineroElectronico(DineroElectronicoInfo) Then
                loadCombos()
            End If
        Catch ex As Exception
            MessageBox.Show("Frm_Configurac_Load: " & ex.Message)

        End Try



    End Sub

    Private Sub CancelButton_Click(sender As Object, e As EventArgs) Handles ExitSimpleButton.Click
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub loadControls()
        Try
            Me.ServerNameTextEdit.Text = DineroElectronicoInfo.serverName
            Me.BddTextEdit.Text = DineroElectronicoInfo.BddName
            Me.UserTextEdit.Text = DineroElectronicoInfo.UserName
            Me.PasswTextEdit.Text = DineroElectronicoInfo.Password
            Me.ComboBox_TipoMvto.Enabled = False
            Me.ComboBox_BancoDeposito.Enabled = False
            Me.SaveSimpleButton.Enabled = False
        Catch ex As Exception
            MessageBox.Show("loadControls: " & ex.Message)
        End Try
    End Sub

    Private Sub loadCombos()
        Try
            Dim dtBancoDeposito As DataTable =
DineroElectronicoBal.dtBancoDeposito(DineroElectronicoInfo)
            Me.ComboBox_BancoDeposito.DataSource = dtBancoDeposito
            Me.ComboBox_BancoDeposito.DisplayMember = "Nombre"
            Me.ComboBox_BancoDeposito.ValueMember = "num_doc"

            Dim dtTipoMov As DataTable = DineroElectronicoBal.dtTipoDeMoviento
            Me.ComboBox_TipoMvto.DataSource = dtTipoMov
            Me.ComboBox_TipoMvto.DisplayMember = "DescripMovimiento"
            Me.ComboBox_TipoMvto.ValueMember = "CveMovimiento"


            ' A value of zero or less counts as no stored bank, so the list shows no selection
            ' instead of defaulting to its first row.
            If DineroElectronicoInfo.BancoCajaDeposito > 0 Then
                ' The stored value is the num_doc of the merchant row.
                Me.ComboBox_BancoDeposito.SelectedValue = DineroElectronicoInfo.BancoCajaDeposito
                Me.ComboBox_BancoDeposito.Enabled = False
            Else
                Me.ComboBox_BancoDeposito.SelectedIndex = -1
            End If

            If Not DineroElectronicoInfo.TipoMovimiento Is Nothing AndAlso Not _
DineroElectronicoInfo.TipoMovimiento.Trim = "" Then
                ' The choice is made by index, not by CveMovimiento. "D" selects row 0 and any
                ' other non-blank code selects row 1, so it depends on the row order returned by
                ' dtTipoDeMoviento.
                If DineroElectronicoInfo.TipoMovimiento.Trim = "D" Then
                    Me.ComboBox_TipoMvto.SelectedIndex = 0
                Else
                    Me.ComboBox_TipoMvto.SelectedIndex = 1
                End If
            Else
                Me.ComboBox_TipoMvto.SelectedIndex = -1
            End If

            ' These are reached only if both lists were bound without an exception. On load, an
            ' earlier exception leaves them disabled as loadControls set them.
            Me.ComboBox_TipoMvto.Enabled = True
            Me.ComboBox_BancoDeposito.Enabled = True

            Me.SaveSimpleButton.Enabled = True

        Catch ex As Exception
            MessageBox.Show("loadCombos: " & ex.Message)
        End Try
    End Sub

    Private Sub EndEdit()
        ' Copies the typed connection fields back into the shared settings object, so the next
        ' connection check and Save use what is on screen.
        DineroElectronicoInfo.serverName = Me.ServerNameTextEdit.Text
        DineroElectronicoInfo.BddName = Me.BddTextEdit.Text
        DineroElectronicoInfo.UserName = Me.UserTextEdit.Text
        DineroElectronicoInfo.Password = Me.PasswTextEdit.Text
        ' SelectedValue comes from the num_doc and CveMovimiento columns, so these two values are
        ' only taken after loadCombos has bound the lists; before that the stored ones stay.
        If Me.ComboBox_BancoDeposito.DataSource Is Nothing Then Exit Sub
        ' With SelectedIndex at -1, SelectedValue is Nothing, so a list left without a selection
        ' writes Nothing into the setting.
        DineroElectronicoInfo.BancoCajaDeposito = Me.ComboBox_BancoDeposito.SelectedValue
        DineroElectronicoInfo.TipoMovimiento = Me.ComboBox_TipoMvto.SelectedValue
    End Sub

    Private Sub ValidarConexionSimpleButton_Click(sender As Object, e As EventArgs) Handles ValidarConexionSimpleButton.Click
        Try
            ' EndEdit runs first so the check uses the fields as typed now, not the values loaded
            ' at startup.
            EndEdit()
            If DineroElectronicoBal.ValidaConexionDineroElectronico(DineroElectronicoInfo) Then
                MessageBox.Show("Conexión correcta.")
                loadCombos()
            Else
                MessageBox.Show("No se puede establecer la conexión a la base de datos.")
                ' A failed check disables the lists and save again, so lists bound by an earlier
                ' successful check cannot be saved against a server that now fails.
                Me.ComboBox_TipoMvto.Enabled = False
                Me.ComboBox_BancoDeposito.Enabled = False
                Me.SaveSimpleButton.Enabled = False
            End If


        Catch ex As Exception
            MessageBox.Show("ValidarConexionSimpleButton_Click: " & ex.Message)

        End Try
    End Sub

    Private Sub SaveSimpleButton_Click(sender As Object, e As EventArgs) Handles SaveSimpleButton.Click
        Try
            EndEdit()
            ' The connection is checked again even if the validate button passed, because the
            ' fields may have been edited since then.
            If DineroElectronicoBal.ValidaConexionDineroElectronico(DineroElectronicoInfo) Then

                ' A result of zero or less shows no message and keeps the form open.
                If DineroElectronicoBal.Save(DineroElectronicoInfo) > 0 Then
                    MessageBox.Show("Información grabada correctamente.", "",
        MessageBoxButtons.OK, MessageBoxIcon.Information)

                    Me.Close()
                End If
            Else
                MessageBox.Show("La conexión a la base de datos no es correcta.",
        "", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If
        Catch ex As Exception
            MessageBox.Show("SimpleButton_Click: " & ex.Message)

        End Try

    End Sub
End Class
