<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmDE_CargoPOS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDE_CargoPOS))
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.PuntoDeVentaComboBox = New System.Windows.Forms.ComboBox()
        Me.MontoConsumoTextBox3 = New System.Windows.Forms.TextBox()
        Me.NumReferenciaTextBox2 = New System.Windows.Forms.TextBox()
        Me.TarjetaDEClienteTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.CveCuentaClienteLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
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
        CType(Me.CveCuentaClienteLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LargeImageCollection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RibbonControl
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
        Me.LayoutControl1.Controls.Add(Me.PuntoDeVentaComboBox)
        Me.LayoutControl1.Controls.Add(Me.MontoConsumoTextBox3)
        Me.LayoutControl1.Controls.Add(Me.NumReferenciaTextBox2)
        Me.LayoutControl1.Controls.Add(Me.TarjetaDEClienteTextEdit)
        Me.LayoutControl1.Location = New System.Drawing.Point(5, 5)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(480, 181)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'PuntoDeVentaComboBox
        '
        Me.PuntoDeVentaComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PuntoDeVentaComboBox.FormattingEnabled = True
        Me.PuntoDeVentaComboBox.Location = New System.Drawing.Point(109, 36)
        Me.PuntoDeVentaComboBox.Name = "PuntoDeVentaComboBox"
        Me.PuntoDeVentaComboBox.Size = New System.Drawing.Size(359, 21)
        Me.PuntoDeVentaComboBox.TabIndex = 16
        '
        'MontoConsumoTextBox3
        '
        Me.MontoConsumoTextBox3.Location = New System.Drawing.Point(109, 85)
        Me.MontoConsumoTextBox3.Name = "MontoConsumoTextBox3"
        Me.MontoConsumoTextBox3.Size = New System.Drawing.Size(359, 20)
        Me.MontoConsumoTextBox3.TabIndex = 15
        '
        'NumReferenciaTextBox2
        '
        Me.NumReferenciaTextBox2.Location = New System.Drawing.Point(109, 61)
        Me.NumReferenciaTextBox2.Name = "NumReferenciaTextBox2"
        Me.NumReferenciaTextBox2.Size = New System.Drawing.Size(359, 20)
        Me.NumReferenciaTextBox2.TabIndex = 14
        '
        'TarjetaDEClienteTextEdit
        '
        Me.TarjetaDEClienteTextEdit.Location = New System.Drawing.Point(109, 12)
        Me.TarjetaDEClienteTextEdit.MenuManager = Me.RibbonControl
        Me.TarjetaDEClienteTextEdit.Name = "TarjetaDEClienteTextEdit"
        Me.TarjetaDEClienteTextEdit.Size = New System.Drawing.Size(359, 20)
        Me.TarjetaDEClienteTextEdit.StyleController = Me.LayoutControl1
        Me.TarjetaDEClienteTextEdit.TabIndex = 12
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.CveCuentaClienteLayoutControlItem, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem1})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.OptionsItemText.TextToControlDistance = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(480, 181)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'CveCuentaClienteLayoutControlItem
        '
        Me.CveCuentaClienteLayoutControlItem.Control = Me.TarjetaDEClienteTextEdit
        Me.CveCuentaClienteLayoutControlItem.CustomizationFormText = "Tarjeta del Cliente :"
        Me.CveCuentaClienteLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.CveCuentaClienteLayoutControlItem.Name = "CveCuentaClienteLayoutControlItem"
        Me.CveCuentaClienteLayoutControlItem.Size = New System.Drawing.Size(460, 24)
        Me.CveCuentaClienteLayoutControlItem.Text = "Tarjeta del Cliente :"
        Me.CveCuentaClienteLayoutControlItem.TextSize = New System.Drawing.Size(95, 13)
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.NumReferenciaTextBox2
        Me.LayoutControlItem2.CustomizationFormText = "Núm. Cheque :"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 49)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(460, 24)
        Me.LayoutControlItem2.Text = "Núm. Referencia :"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(95, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.MontoConsumoTextBox3
        Me.LayoutControlItem3.CustomizationFormText = "$ Monto Cheque :"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 73)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(460, 88)
        Me.LayoutControlItem3.Text = "$ Monto Consumo :"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(95, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.PuntoDeVentaComboBox
        Me.LayoutControlItem1.CustomizationFormText = "Punto de Venta :"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 24)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(460, 25)
        Me.LayoutControlItem1.Text = "Punto de Venta :"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(95, 13)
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
        Me.btnGuardar.Caption = "Grabar Consumo POS"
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
        'frmDE_CargoPOS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(555, 388)
        Me.Name = "frmDE_CargoPOS"
        Me.Text = "frmCargaConsumoPOS"
        Me.UrlDocumentation = "http://www.docs.example/Extranet/FindDocumentation.aspx?MN=Suite&FN=eBookGener" &
    "alRibbonForm"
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
        CType(Me.CveCuentaClienteLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents CveCuentaClienteLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents MontoConsumoTextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents NumReferenciaTextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PuntoDeVentaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
End Class
