<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDE_CreditoSaldo
    Inherits WinForms.eBookGeneralRibbonForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.TarjetaDEClienteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.TarjetaDEClienteTextEditLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PuntoDeVentaComboBox = New System.Windows.Forms.ComboBox()
        Me.PuntoDeVentaComboBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NumReferenciaTextBox = New System.Windows.Forms.TextBox()
        Me.NumReferenciaTextBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MontoCreditoTextBox = New System.Windows.Forms.TextBox()
        Me.MontoCreditoTextBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnGuardar = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnGuardar})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(555, 131)
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnGuardar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        Me.btnGuardar.Caption = "Grabar Crédito"
        Me.btnGuardar.Id = 22
        Me.btnGuardar.Name = "btnGuardar"
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(555, 226)
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(555, 126)
        Me.LayoutControl1.Controls.Add(Me.TarjetaDEClienteTextEdit)
        Me.LayoutControl1.Controls.Add(Me.PuntoDeVentaComboBox)
        Me.LayoutControl1.Controls.Add(Me.NumReferenciaTextBox)
        Me.LayoutControl1.Controls.Add(Me.MontoCreditoTextBox)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 116)
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.TarjetaDEClienteTextEditLayoutControlItem, Me.PuntoDeVentaComboBoxLayoutControlItem, Me.NumReferenciaTextBoxLayoutControlItem, Me.MontoCreditoTextBoxLayoutControlItem})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'TarjetaDEClienteTextEdit
        '
        Me.TarjetaDEClienteTextEdit.Name = "TarjetaDEClienteTextEdit"
        Me.TarjetaDEClienteTextEdit.TabIndex = 0
        Me.TarjetaDEClienteTextEdit.MenuManager = Me.RibbonControl
        Me.TarjetaDEClienteTextEdit.StyleController = Me.LayoutControl1
        Me.TarjetaDEClienteTextEditLayoutControlItem.Control = Me.TarjetaDEClienteTextEdit
        Me.TarjetaDEClienteTextEditLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.TarjetaDEClienteTextEditLayoutControlItem.Name = "TarjetaDEClienteTextEditLayoutControlItem"
        Me.TarjetaDEClienteTextEditLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.TarjetaDEClienteTextEditLayoutControlItem.Text = "Tarjeta del Cliente :"
        Me.TarjetaDEClienteTextEditLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'PuntoDeVentaComboBox
        '
        Me.PuntoDeVentaComboBox.Name = "PuntoDeVentaComboBox"
        Me.PuntoDeVentaComboBox.TabIndex = 1
        Me.PuntoDeVentaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PuntoDeVentaComboBoxLayoutControlItem.Control = Me.PuntoDeVentaComboBox
        Me.PuntoDeVentaComboBoxLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.PuntoDeVentaComboBoxLayoutControlItem.Name = "PuntoDeVentaComboBoxLayoutControlItem"
        Me.PuntoDeVentaComboBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.PuntoDeVentaComboBoxLayoutControlItem.Text = "Punto de Venta :"
        Me.PuntoDeVentaComboBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'NumReferenciaTextBox
        '
        Me.NumReferenciaTextBox.Name = "NumReferenciaTextBox"
        Me.NumReferenciaTextBox.TabIndex = 2
        Me.NumReferenciaTextBoxLayoutControlItem.Control = Me.NumReferenciaTextBox
        Me.NumReferenciaTextBoxLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.NumReferenciaTextBoxLayoutControlItem.Name = "NumReferenciaTextBoxLayoutControlItem"
        Me.NumReferenciaTextBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.NumReferenciaTextBoxLayoutControlItem.Text = "Núm. Referencia :"
        Me.NumReferenciaTextBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'MontoCreditoTextBox
        '
        Me.MontoCreditoTextBox.Name = "MontoCreditoTextBox"
        Me.MontoCreditoTextBox.TabIndex = 3
        Me.MontoCreditoTextBoxLayoutControlItem.Control = Me.MontoCreditoTextBox
        Me.MontoCreditoTextBoxLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.MontoCreditoTextBoxLayoutControlItem.Name = "MontoCreditoTextBoxLayoutControlItem"
        Me.MontoCreditoTextBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.MontoCreditoTextBoxLayoutControlItem.Text = "$ Monto Crédito :"
        Me.MontoCreditoTextBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'frmDE_CreditoSaldo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(555, 388)
        Me.Name = "frmDE_CreditoSaldo"
        Me.Text = "frmDE_CreditoSaldo"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        Me.ClientPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents RibbonPageGroup1 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents btnGuardar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TarjetaDEClienteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TarjetaDEClienteTextEditLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PuntoDeVentaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents PuntoDeVentaComboBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumReferenciaTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NumReferenciaTextBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MontoCreditoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MontoCreditoTextBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
End Class
