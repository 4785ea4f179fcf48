<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDE_TodasTarjetas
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
        Me.SaldoTotalTextBox = New System.Windows.Forms.TextBox()
        Me.SaldoTotalTextBoxLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.TarjetasDataGridView = New System.Windows.Forms.DataGridView()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup1 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnReiniciar = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        Me.PanelControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnReiniciar})
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(640, 131)
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup1})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        Me.RibbonPageGroup1.ItemLinks.Add(Me.btnReiniciar)
        Me.RibbonPageGroup1.Name = "RibbonPageGroup1"
        Me.RibbonPageGroup1.Text = "Opciones"
        Me.btnReiniciar.Caption = "Reiniciar Saldos"
        Me.btnReiniciar.Id = 22
        Me.btnReiniciar.Name = "btnReiniciar"
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.TarjetasDataGridView)
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(640, 298)
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(640, 54)
        Me.LayoutControl1.Controls.Add(Me.SaldoTotalTextBox)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 44)
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.SaldoTotalTextBoxLayoutControlItem})
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'SaldoTotalTextBox
        '
        Me.SaldoTotalTextBox.Name = "SaldoTotalTextBox"
        Me.SaldoTotalTextBox.TabIndex = 0
        Me.SaldoTotalTextBoxLayoutControlItem.Control = Me.SaldoTotalTextBox
        Me.SaldoTotalTextBoxLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.SaldoTotalTextBoxLayoutControlItem.Name = "SaldoTotalTextBoxLayoutControlItem"
        Me.SaldoTotalTextBoxLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.SaldoTotalTextBoxLayoutControlItem.Text = "Saldo total $ :"
        Me.SaldoTotalTextBoxLayoutControlItem.TextSize = New System.Drawing.Size(120, 13)
        '
        'TarjetasDataGridView
        '
        Me.TarjetasDataGridView.AllowUserToAddRows = False
        Me.TarjetasDataGridView.AllowUserToDeleteRows = False
        Me.TarjetasDataGridView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TarjetasDataGridView.Name = "TarjetasDataGridView"
        Me.TarjetasDataGridView.ReadOnly = True
        '
        'frmDE_TodasTarjetas
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(640, 460)
        Me.Name = "frmDE_TodasTarjetas"
        Me.Text = "frmDE_TodasTarjetas"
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
    Friend WithEvents btnReiniciar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents SaldoTotalTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SaldoTotalTextBoxLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents TarjetasDataGridView As System.Windows.Forms.DataGridView
End Class
