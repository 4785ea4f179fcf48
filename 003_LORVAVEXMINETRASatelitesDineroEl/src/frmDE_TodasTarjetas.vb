Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.PROCNASA.GLOBAL

''' <summary>Month-end: lists every assigned card with its balance and sets the balances to zero.</summary>
Public Class frmDE_TodasTarjetas

    Private Sub frmDE_TodasTarjetas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Text
            SaldoTotalTextBox.ReadOnly = True
            CargaTarjetas()
        Catch ex As Exception
            MessageBox.Show("frmDE_TodasTarjetas_Load: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The grid is bound to the table itself, which btnReiniciar reads back through DataSource. The
    ''' total adds every Saldo, so an empty table shows 0.00 and a null Saldo makes CDbl throw.
    ''' </summary>
    Private Sub CargaTarjetas()
        Dim Tarjetas As DataTable = New CLS_ConsultaSaldoDEbal().TarjetasAsignadas()
        TarjetasDataGridView.DataSource = Tarjetas
        SaldoTotalTextBox.Text = Tarjetas.AsEnumerable().Sum(Function(r) CDbl(r("Saldo"))).ToString("N2")
    End Sub

    Private Sub btnReiniciar_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles btnReiniciar.ItemClick
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Only nonzero balances are reset, negative ones included: balances 10, 0 and -3 give
            ' two cards.
            Dim Tarjetas = CType(TarjetasDataGridView.DataSource, DataTable).AsEnumerable().Where(Function(r) CDbl(r("Saldo")) <> 0).ToList()
            If Tarjetas.Count = 0 Then
                MessageBox.Show("No hay saldos que reiniciar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            ' Answering anything but Yes leaves every balance as it is.
            If MessageBox.Show("¿Confirma reiniciar el saldo de " & Tarjetas.Count & " tarjetas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            Dim AjusteBAL As New CLS_CargaAybChequeBAL With {.ConnectionString = CONFIG.CONN_STRING_BOOK}
            Dim Fallidas As New List(Of String)
            For Each Row As DataRow In Tarjetas
                ' Each card gets an adjustment of its current balance. A result other than 1 is
                ' recorded and the loop goes on, but an exception ends the loop at that card,
                ' keeps the adjustments already made and skips the reload.
                If AjusteBAL.CargarAjusteSaldos(Row("TarjetaDineroEl").ToString, CDbl(Row("Saldo"))) <> 1 Then Fallidas.Add(Row("TarjetaDineroEl").ToString)
            Next
            ' Reloading shows the balances after the adjustments, so cards that failed still show
            ' theirs.
            CargaTarjetas()
            If Fallidas.Count = 0 Then
                MessageBox.Show("Saldos reiniciados correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                MessageBox.Show("No se pudo reiniciar el saldo de las tarjetas: " & String.Join(", ", Fallidas), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
