<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDE_Saldo_y_Movtos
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
        Me.NombreClienteTextBox = New System.Windows.Forms.TextBox()
        Me.NombreClienteTextBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SaldoTextBox = New System.Windows.Forms.TextBox()
        Me.SaldoTextBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.MovimientosDataGridView = New System.Windows.Forms.DataGridView()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnConsultar = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnConsultar})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(640, 131)
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnConsultar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        Me.btnConsultar.Caption = "Consultar Saldo"
        Me.btnConsultar.Id = 22
        Me.btnConsultar.Name = "btnConsultar"
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.MovimientosDataGridView)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(640, 298)
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(640, 102)
        Me.LayoutControl1.Controls.Add(Me.TarjetaDEClienteTextEdit)
        Me.LayoutControl1.Controls.Add(Me.NombreClienteTextBox)
        Me.LayoutControl1.Controls.Add(Me.SaldoTextBox)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 92)
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.TarjetaDEClienteTextEditLayoutControlItem, Me.NombreClienteTextBoxLayoutControlItem, Me.SaldoTextBoxLayoutControlItem})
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
        Me.TarjetaDEClienteTextEditLayoutControlItem.Text = "Tarjeta Dinero Electrónico :"
        Me.TarjetaDEClienteTextEditLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'NombreClienteTextBox
        '
        Me.NombreClienteTextBox.Name = "NombreClienteTextBox"
        Me.NombreClienteTextBox.TabIndex = 1
        Me.NombreClienteTextBoxLayoutControlItem.Control = Me.NombreClienteTextBox
        Me.NombreClienteTextBoxLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.NombreClienteTextBoxLayoutControlItem.Name = "NombreClienteTextBoxLayoutControlItem"
        Me.NombreClienteTextBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.NombreClienteTextBoxLayoutControlItem.Text = "Nombre Cliente :"
        Me.NombreClienteTextBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'SaldoTextBox
        '
        Me.SaldoTextBox.Name = "SaldoTextBox"
        Me.SaldoTextBox.TabIndex = 2
        Me.SaldoTextBoxLayoutControlItem.Control = Me.SaldoTextBox
        Me.SaldoTextBoxLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.SaldoTextBoxLayoutControlItem.Name = "SaldoTextBoxLayoutControlItem"
        Me.SaldoTextBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.SaldoTextBoxLayoutControlItem.Text = "Saldo $ :"
        Me.SaldoTextBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'MovimientosDataGridView
        '
        Me.MovimientosDataGridView.AllowUserToAddRows = False
        Me.MovimientosDataGridView.AllowUserToDeleteRows = False
        Me.MovimientosDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MovimientosDataGridView.Name = "MovimientosDataGridView"
        Me.MovimientosDataGridView.ReadOnly = True
        '
        'frmDE_Saldo_y_Movtos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(640, 460)
        Me.Name = "frmDE_Saldo_y_Movtos"
        Me.Text = "frmDE_Saldo_y_Movtos"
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
    Friend WithEvents btnConsultar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TarjetaDEClienteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TarjetaDEClienteTextEditLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NombreClienteTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NombreClienteTextBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents SaldoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaldoTextBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MovimientosDataGridView As System.Windows.Forms.DataGridView
End Class
