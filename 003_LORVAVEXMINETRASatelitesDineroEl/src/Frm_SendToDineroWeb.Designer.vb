<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_SendToDineroWeb
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.FacturasDataGridView = New System.Windows.Forms.DataGridView()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.SendSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.ExitSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.GroupControl1.SuspendLayout()
        Me.PanelControl2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.Controls.Add(Me.FacturasDataGridView)
        Me.GroupControl1.Controls.Add(Me.PanelControl2)
        Me.GroupControl1.Location = New System.Drawing.Point(1, 2)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(664, 347)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Transmitir al Concentrador de Dinero Electrónico"
        '
        'FacturasDataGridView
        '
        Me.FacturasDataGridView.AllowUserToAddRows = False
        Me.FacturasDataGridView.AllowUserToDeleteRows = False
        Me.FacturasDataGridView.Location = New System.Drawing.Point(11, 25)
        Me.FacturasDataGridView.Name = "FacturasDataGridView"
        Me.FacturasDataGridView.ReadOnly = True
        Me.FacturasDataGridView.Size = New System.Drawing.Size(643, 272)
        Me.FacturasDataGridView.TabIndex = 0
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.ExitSimpleButton)
        Me.PanelControl2.Controls.Add(Me.SendSimpleButton)
        Me.PanelControl2.Location = New System.Drawing.Point(11, 305)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(643, 31)
        Me.PanelControl2.TabIndex = 1
        '
        'SendSimpleButton
        '
        Me.SendSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SendSimpleButton.Appearance.Options.UseFont = True
        Me.SendSimpleButton.Location = New System.Drawing.Point(429, 4)
        Me.SendSimpleButton.Name = "SendSimpleButton"
        Me.SendSimpleButton.Size = New System.Drawing.Size(86, 22)
        Me.SendSimpleButton.TabIndex = 0
        Me.SendSimpleButton.Text = "ENVIAR"
        '
        'ExitSimpleButton
        '
        Me.ExitSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ExitSimpleButton.Appearance.Options.UseFont = True
        Me.ExitSimpleButton.Location = New System.Drawing.Point(517, 4)
        Me.ExitSimpleButton.Name = "ExitSimpleButton"
        Me.ExitSimpleButton.Size = New System.Drawing.Size(86, 22)
        Me.ExitSimpleButton.TabIndex = 1
        Me.ExitSimpleButton.Text = "SALIR"
        '
        'Frm_SendToDineroWeb
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(667, 350)
        Me.Controls.Add(Me.GroupControl1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_SendToDineroWeb"
        Me.Text = "Tarjetas Dinero Electrónico"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.PanelControl2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents FacturasDataGridView As System.Windows.Forms.DataGridView
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents SendSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ExitSimpleButton As DevExpress.XtraEditors.SimpleButton
End Class
