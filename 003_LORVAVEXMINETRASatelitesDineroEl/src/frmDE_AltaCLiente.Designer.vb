<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDE_AltaCLiente
    Inherits LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDE_AltaCLiente))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.emailClienteTextBox3 = New System.Windows.Forms.TextBox()
        Me.RFCclienteTextBox2 = New System.Windows.Forms.TextBox()
        Me.NombreClienteTextBox1 = New System.Windows.Forms.TextBox()
        Me.TarjetaDEClienteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.TarjetaDELayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.NombreClienteLayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.RibbonPage1 = New DevExpress.XtraBars.Ribbon.RibbonPage()
        Me.RibbonPageGroup3 = New DevExpress.XtraBars.Ribbon.RibbonPageGroup()
        Me.btnGuardar = New DevExpress.XtraBars.BarButtonItem()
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
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
        '
        '
        '
        '
        Me.RibbonControl.ExpandCollapseItem.Id = 0
        Me.RibbonControl.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.btnGuardar})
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
        Me.LayoutControl1.Controls.Add(Me.emailClienteTextBox3)
        Me.LayoutControl1.Controls.Add(Me.RFCclienteTextBox2)
        Me.LayoutControl1.Controls.Add(Me.NombreClienteTextBox1)
        Me.LayoutControl1.Controls.Add(Me.TarjetaDEClienteTextEdit)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 181)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'emailClienteTextBox3
        '
        Me.emailClienteTextBox3.Location = New System.Drawing.Point(145, 84)
        Me.emailClienteTextBox3.Name = "emailClienteTextBox3"
        Me.emailClienteTextBox3.Size = New System.Drawing.Size(323, 20)
        Me.emailClienteTextBox3.TabIndex = 15
        '
        'RFCclienteTextBox2
        '
        Me.RFCclienteTextBox2.Location = New System.Drawing.Point(145, 60)
        Me.RFCclienteTextBox2.Name = "RFCclienteTextBox2"
        Me.RFCclienteTextBox2.Size = New System.Drawing.Size(323, 20)
        Me.RFCclienteTextBox2.TabIndex = 14
        '
        'NombreClienteTextBox1
        '
        Me.NombreClienteTextBox1.Location = New System.Drawing.Point(145, 36)
        Me.NombreClienteTextBox1.Name = "NombreClienteTextBox1"
        Me.NombreClienteTextBox1.Size = New System.Drawing.Size(323, 20)
        Me.NombreClienteTextBox1.TabIndex = 13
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
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.TarjetaDELayoutControlItem, Me.NombreClienteLayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3})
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
        Me.NombreClienteLayoutControlItem1.Control = Me.NombreClienteTextBox1
        Me.NombreClienteLayoutControlItem1.CustomizationFormText = "Nombre Cliente :"
        Me.NombreClienteLayoutControlItem1.Location = New System.Drawing.Point(0, 24)
        Me.NombreClienteLayoutControlItem1.Name = "NombreClienteLayoutControlItem1"
        Me.NombreClienteLayoutControlItem1.Size = New System.Drawing.Size(460, 24)
        Me.NombreClienteLayoutControlItem1.Text = "Nombre Cliente :"
        Me.NombreClienteLayoutControlItem1.TextSize = New System.Drawing.Size(131, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.RFCclienteTextBox2
        Me.LayoutControlItem2.CustomizationFormText = "Núm. Cheque :"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 48)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(460, 24)
        Me.LayoutControlItem2.Text = "RFC Cliente :"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(131, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.emailClienteTextBox3
        Me.LayoutControlItem3.CustomizationFormText = "$ Monto Cheque :"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 72)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(460, 89)
        Me.LayoutControlItem3.Text = "Email Cliente :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(131, 13)
        '
        'RibbonPage1
        '
        Me.RibbonPage1.Groups.AddRange(New DevExpress.XtraBars.Ribbon.RibbonPageGroup() {Me.RibbonPageGroup3})
        Me.RibbonPage1.Name = "RibbonPage1"
        Me.RibbonPage1.Text = "Opciones"
        '
        'RibbonPageGroup3
        '
        Me.RibbonPageGroup3.ItemLinks.Add(Me.btnGuardar)
        Me.RibbonPageGroup3.Name = "RibbonPageGroup3"
        Me.RibbonPageGroup3.Text = "Opciones"
        '
        'btnGuardar
        '
        Me.btnGuardar.Caption = "Grabar Alta de Cliente"
        Me.btnGuardar.Id = 22
        Me.btnGuardar.LargeImageIndex = 6
        Me.btnGuardar.Name = "btnGuardar"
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
        'frmDE_AltaCLiente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(555, 388)
        Me.Name = "frmDE_AltaCLiente"
        Me.Text = "frmDE_AltaCliente"
        Me.UrlDocumentation = "http://www.vendor.example/Extranet/FindDocumentation.aspx?MN=Vendor&FN=eBookGeneralRibbonForm"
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
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents RibbonPage1 As DevExpress.XtraBars.Ribbon.RibbonPage
    Friend WithEvents LargeImageCollection As DevExpress.Utils.ImageCollection
    Friend WithEvents RibbonPageGroup3 As DevExpress.XtraBars.Ribbon.RibbonPageGroup
    Friend WithEvents btnGuardar As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents TarjetaDEClienteTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents TarjetaDELayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents emailClienteTextBox3 As TextBox
    Friend WithEvents RFCclienteTextBox2 As TextBox
    Friend WithEvents NombreClienteTextBox1 As TextBox
    Friend WithEvents NombreClienteLayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
End Class
