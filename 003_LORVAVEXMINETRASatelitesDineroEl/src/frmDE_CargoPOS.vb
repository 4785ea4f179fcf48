' Records a consumption charge against an electronic money card at a chosen point of sale. On
' load, the combo box is filled from a point-of-sale catalog. On save, the fields are validated,
' the card balance is checked, and only then is the charge sent to CargarCheque. The KeyPress
' handlers limit each text field to digits and control keys.
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.PROCNASA.GLOBAL
Imports DevExpress.XtraEditors

Public Class frmDE_CargoPOS
    Dim dtPropiedadesPOS As DataTable = Nothing

    Private Sub frmDE_CargoPOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Caption de la Pantalla
            Me.FormNameBarStaticItem.Caption = Me.Text

            ' Card numbers are capped at 16 typed characters.
            TarjetaDEClienteTextEdit.Properties.MaxLength = 16

            Dim consultaSaldo As New CLS_ConsultaSaldoDEbal
            dtPropiedadesPOS = consultaSaldo.catalogoPropiedadesPOS()

            ' SelectedValue then yields the ClavePOS column, which the save handler passes as the
            ' point of sale.
            PuntoDeVentaComboBox.DataSource = dtPropiedadesPOS
            PuntoDeVentaComboBox.DisplayMember = "DescripcionPOS"
            PuntoDeVentaComboBox.ValueMember = "ClavePOS"

        Catch ex As Exception
            MessageBox.Show("frmDE_CargoPOS_Load: " & ex.Message)
        End Try
    End Sub

    Private Sub btnGuardar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnGuardar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            ' All four fields must be non-blank after trimming before any conversion or balance
            ' query runs.
            If TarjetaDEClienteTextEdit.Text.Trim = "" Or PuntoDeVentaComboBox.Text.Trim = "" Or NumReferenciaTextBox2.Text.Trim = "" Or _
               MontoConsumoTextBox3.Text.Trim = "" Then
                MessageBox.Show("Todos los campos deben estar llenos, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim POS As String = PuntoDeVentaComboBox.SelectedValue
            ' The text converts implicitly. Non-numeric text, or a value too large for Integer
            ' (e.g. 3000000000), raises an exception that the Catch below reports.
            Dim referencia As Integer = NumReferenciaTextBox2.Text
            ' The KeyPress filter rejects '.', so typed amounts are whole numbers.
            Dim monto As Double = MontoConsumoTextBox3.Text
            Dim numCuenta As String = ""
            If Not String.IsNullOrEmpty(TarjetaDEClienteTextEdit.Text) Then
                numCuenta = TarjetaDEClienteTextEdit.Text.Trim
                Dim sldGeneral As Double = New CLS_ConsultaSaldoDEbal().ConsultaSaldo(numCuenta)
                'verificar que el saldo de dinero electronico no sea 0 y que el consumo pueda ser cubierto por el saldo de dinero electronico
                If sldGeneral = 0 Or sldGeneral < monto Then
                    MessageBox.Show("Saldo de Dinero Electrónico Insuficiente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                Dim cargAyB As New CLS_CargaAybChequeBAL()
                ' The connection string must be set before CargarCheque is called.
                cargAyB.ConnectionString = CONFIG.CONN_STRING_BOOK
                Dim cargoConsumido As Integer = cargAyB.CargarCheque(numCuenta, POS, referencia, monto)
                'si el cargo quedó registrado mostrar mensaje de completado
                If cargoConsumido = 1 Then
                    MessageBox.Show("Cargo del Consumo registrado correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me.Close()
                Else
                    MessageBox.Show("No se pudo registrar el Cargo del Consumo, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Favor de ingresar un número de Tarjeta de Dinero Electrónico.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            Exit Sub
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            ' This also runs on the early Exit Sub paths, so the wait cursor is always cleared.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub TarjetaDEClienteTextEdit_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TarjetaDEClienteTextEdit.KeyPress
        ' Control characters pass so Backspace still works. Char.IsNumber also accepts non-ASCII
        ' numeric characters.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub NumReferenciaTextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NumReferenciaTextBox2.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub MontoConsumoTextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MontoConsumoTextBox3.KeyPress
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsNumber(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

End Class
