<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDE_CalculoPuntosXMLManual
    Inherits WinForms.eBookGeneralRibbonForm

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDE_CalculoPuntosXMLManual))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.NumFacturaTextBox1 = New System.Windows.Forms.TextBox()
        Me.TarjetaDEClienteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.TarjetaDELayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NombreClienteLayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnConsultar = New DevExpress.XtraBars.BarButtonItem()
        Me.LargeImageCollection = New DevExpress.Utils.ImageCollection(Me.components)
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ClientPanel.SuspendLayout()
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.TarjetaDEClienteTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TarjetaDELayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NombreClienteLayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnConsultar})
        Me.RibbonControl.LargeImages = Me.LargeImageCollection
        Me.RibbonControl.MaxItemId = 25
        Me.RibbonControl.Pages.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPage() {Me.RibbonPage1})
        Me.RibbonControl.Size = New System.Drawing.Size(555, 131)
        Me.RibbonControl.Toolbar.ShowCustomizeItem = False
        '
        'ClientPanel
        '
        Me.ClientPanel.Controls.Add(Me.PanelControl1)
        Me.ClientPanel.Location = New System.Drawing.Point(0, 131)
        Me.ClientPanel.Size = New System.Drawing.Size(555, 226)
        '
        'GeneralSmallImageCollection
        '
        Me.GeneralSmallImageCollection.ImageStream = CType(resources.GetObject("GeneralSmallImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.GeneralSmallImageCollection.Images.SetKeyName(0, "exit_24_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(1, "user_32.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(2, "win_32_hot.png")
        Me.GeneralSmallImageCollection.Images.SetKeyName(3, "Help.png")
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelControl1.Location = New System.Drawing.Point(0, 0)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(555, 197)
        Me.PanelControl1.TabIndex = 1
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.NumFacturaTextBox1)
        Me.LayoutControl1.Controls.Add(Me.TarjetaDEClienteTextEdit)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 181)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'NumFacturaTextBox1
        '
        Me.NumFacturaTextBox1.Location = New System.Drawing.Point(145, 36)
        Me.NumFacturaTextBox1.Name = "NumFacturaTextBox1"
        Me.NumFacturaTextBox1.Size = New System.Drawing.Size(323, 20)
        Me.NumFacturaTextBox1.TabIndex = 13
        '
        'TarjetaDEClienteTextEdit
        '
        Me.TarjetaDEClienteTextEdit.Location = New System.Drawing.Point(145, 12)
        Me.TarjetaDEClienteTextEdit.MenuManager = Me.RibbonControl
        Me.TarjetaDEClienteTextEdit.Name = "TarjetaDEClienteTextEdit"
        Me.TarjetaDEClienteTextEdit.Size = New System.Drawing.Size(323, 20)
        Me.TarjetaDEClienteTextEdit.StyleController = Me.LayoutControl1
        Me.TarjetaDEClienteTextEdit.TabIndex = 12
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.TarjetaDELayoutControlItem, Me.NombreClienteLayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(480, 181)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'TarjetaDELayoutControlItem
        '
        Me.TarjetaDELayoutControlItem.Control = Me.TarjetaDEClienteTextEdit
        Me.TarjetaDELayoutControlItem.CustomizationFormText = "Tarjeta del Cliente :"
        Me.TarjetaDELayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.TarjetaDELayoutControlItem.Name = "TarjetaDELayoutControlItem"
        Me.TarjetaDELayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.TarjetaDELayoutControlItem.Text = "Tarjeta Dinero Electrónico :"
        Me.TarjetaDELayoutControlItem.TextSize = New System.Drawing.Size(131, 13)
        '
        'NombreClienteLayoutControlItem1
        '
        Me.NombreClienteLayoutControlItem1.Control = Me.NumFacturaTextBox1
        Me.NombreClienteLayoutControlItem1.CustomizationFormText = "Nombre Cliente :"
        Me.NombreClienteLayoutControlItem1.Location = New System.Drawing.Point(0, 24)
        Me.NombreClienteLayoutControlItem1.Name = "NombreClienteLayoutControlItem1"
        Me.NombreClienteLayoutControlItem1.Size = New System.Drawing.Size(460, 137)
        Me.NombreClienteLayoutControlItem1.Text = "Núm.Factura POS :"
        Me.NombreClienteLayoutControlItem1.TextSize = New System.Drawing.Size(131, 13)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnConsultar)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Opciones"
        '
        'btnConsultar
        '
        Me.btnConsultar.Caption = "Consultar Factura"
        Me.btnConsultar.Id = 22
        Me.btnConsultar.LargeImageIndex = 6
        Me.btnConsultar.Name = "btnConsultar"
        '
        'LargeImageCollection
        '
        Me.LargeImageCollection.ImageSize = New System.Drawing.Size(32, 32)
        Me.LargeImageCollection.ImageStream = CType(resources.GetObject("LargeImageCollection.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.LargeImageCollection.Images.SetKeyName(0, "Document 2 Information 2.png")
        Me.LargeImageCollection.Images.SetKeyName(1, "Document 2 Search.png")
        Me.LargeImageCollection.Images.SetKeyName(2, "Documents Configuration.png")
        Me.LargeImageCollection.Images.SetKeyName(3, "Document 2 Information.png")
        Me.LargeImageCollection.Images.SetKeyName(4, "File Documents Restricted.png")
        Me.LargeImageCollection.Images.SetKeyName(5, "File Documents Search.png")
        Me.LargeImageCollection.Images.SetKeyName(6, "Save 2.png")
        '
        'frmDE_CalculoPuntosXMLManual
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(555, 388)
        Me.Name = "frmDE_CalculoPuntosXMLManual"
        Me.Text = "frmDE_CalculoPuntoxXMLManual"
        Me.UrlDocumentation = "http://docs.example/Extranet/FindDocumentation.aspx?MN=Product&FN=eBookGene" &
    "ralRibbonForm"
        CType(Me.RibbonControl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ClientPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ClientPanel.ResumeLayout(False)
        CType(Me.GeneralSmallImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemProgressBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.TarjetaDEClienteTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TarjetaDELayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NombreClienteLayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents btnConsultar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TarjetaDEClienteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TarjetaDELayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents NumFacturaTextBox1 As TextBox
    Friend WithEvents NombreClienteLayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
End Class
