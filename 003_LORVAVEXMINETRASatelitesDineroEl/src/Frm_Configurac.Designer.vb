<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_Configurac
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_Configurac))
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.PanelControl2 = New DevExpress.XtraEditors.PanelControl()
        Me.ExitSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.ValidarConexionSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.PasswTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.UserTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.BddTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ServerNameTextEdit = New DevExpress.XtraEditors.TextEdit()
        Me.ComboBox_BancoDeposito = New System.Windows.Forms.ComboBox()
        Me.ComboBox_TipoMvto = New System.Windows.Forms.ComboBox()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.ServerNameLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.BddLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.UserLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.PasswLayoutControlItem = New DevExpress.XtraLayout.LayoutControlItem()
        Me.EmptySpaceItem3 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.EmptySpaceItem4 = New DevExpress.XtraLayout.EmptySpaceItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.SaveSimpleButton = New DevExpress.XtraEditors.SimpleButton()
        Me.PanelControl1 = New DevExpress.XtraEditors.PanelControl()
        Me.EmptySpaceItem2 = New DevExpress.XtraLayout.EmptySpaceItem()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl2.SuspendLayout()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.PasswTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BddTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ServerNameLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BddLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UserLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PasswLayoutControlItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelControl1.SuspendLayout()
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupControl1
        '
        Me.GroupControl1.AppearanceCaption.Font = New System.Drawing.Font("Tahoma", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle))
        Me.GroupControl1.AppearanceCaption.Options.UseFont = True
        Me.GroupControl1.Controls.Add(Me.PanelControl2)
        Me.GroupControl1.Controls.Add(Me.PanelControl1)
        Me.GroupControl1.Location = New System.Drawing.Point(1, 2)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(464, 317)
        Me.GroupControl1.TabIndex = 0
        Me.GroupControl1.Text = "Configuración Dinero Electrónico"
        '
        'PanelControl2
        '
        Me.PanelControl2.Controls.Add(Me.ExitSimpleButton)
        Me.PanelControl2.Controls.Add(Me.SaveSimpleButton)
        Me.PanelControl2.Location = New System.Drawing.Point(11, 275)
        Me.PanelControl2.Name = "PanelControl2"
        Me.PanelControl2.Size = New System.Drawing.Size(443, 31)
        Me.PanelControl2.TabIndex = 10
        '
        'ExitSimpleButton
        '
        Me.ExitSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ExitSimpleButton.Appearance.Options.UseFont = True
        Me.ExitSimpleButton.Image = CType(resources.GetObject("ExitSimpleButton.Image"), System.Drawing.Image)
        Me.ExitSimpleButton.Location = New System.Drawing.Point(347, 4)
        Me.ExitSimpleButton.Name = "ExitSimpleButton"
        Me.ExitSimpleButton.Size = New System.Drawing.Size(86, 22)
        Me.ExitSimpleButton.StyleController = Me.LayoutControl1
        Me.ExitSimpleButton.TabIndex = 10
        Me.ExitSimpleButton.Text = "SALIR"
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.ValidarConexionSimpleButton)
        Me.LayoutControl1.Controls.Add(Me.PasswTextEdit)
        Me.LayoutControl1.Controls.Add(Me.UserTextEdit)
        Me.LayoutControl1.Controls.Add(Me.BddTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ServerNameTextEdit)
        Me.LayoutControl1.Controls.Add(Me.ComboBox_BancoDeposito)
        Me.LayoutControl1.Controls.Add(Me.ComboBox_TipoMvto)
        Me.LayoutControl1.Location = New System.Drawing.Point(15, 15)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(397, 208)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'ValidarConexionSimpleButton
        '
        Me.ValidarConexionSimpleButton.Location = New System.Drawing.Point(200, 108)
        Me.ValidarConexionSimpleButton.Name = "ValidarConexionSimpleButton"
        Me.ValidarConexionSimpleButton.Size = New System.Drawing.Size(185, 22)
        Me.ValidarConexionSimpleButton.StyleController = Me.LayoutControl1
        Me.ValidarConexionSimpleButton.TabIndex = 11
        Me.ValidarConexionSimpleButton.Text = "Validar Conexión"
        '
        'PasswTextEdit
        '
        Me.PasswTextEdit.Location = New System.Drawing.Point(133, 84)
        Me.PasswTextEdit.Name = "PasswTextEdit"
        Me.PasswTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.PasswTextEdit.Size = New System.Drawing.Size(252, 20)
        Me.PasswTextEdit.StyleController = Me.LayoutControl1
        Me.PasswTextEdit.TabIndex = 10
        '
        'UserTextEdit
        '
        Me.UserTextEdit.Location = New System.Drawing.Point(133, 60)
        Me.UserTextEdit.Name = "UserTextEdit"
        Me.UserTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.UserTextEdit.Size = New System.Drawing.Size(252, 20)
        Me.UserTextEdit.StyleController = Me.LayoutControl1
        Me.UserTextEdit.TabIndex = 9
        '
        'BddTextEdit
        '
        Me.BddTextEdit.Location = New System.Drawing.Point(133, 36)
        Me.BddTextEdit.Name = "BddTextEdit"
        Me.BddTextEdit.Properties.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.BddTextEdit.Size = New System.Drawing.Size(252, 20)
        Me.BddTextEdit.StyleController = Me.LayoutControl1
        Me.BddTextEdit.TabIndex = 8
        '
        'ServerNameTextEdit
        '
        Me.ServerNameTextEdit.Location = New System.Drawing.Point(133, 12)
        Me.ServerNameTextEdit.Name = "ServerNameTextEdit"
        Me.ServerNameTextEdit.Size = New System.Drawing.Size(252, 20)
        Me.ServerNameTextEdit.StyleController = Me.LayoutControl1
        Me.ServerNameTextEdit.TabIndex = 7
        '
        'ComboBox_BancoDeposito
        '
        Me.ComboBox_BancoDeposito.FormattingEnabled = True
        Me.ComboBox_BancoDeposito.Location = New System.Drawing.Point(133, 150)
        Me.ComboBox_BancoDeposito.Name = "ComboBox_BancoDeposito"
        Me.ComboBox_BancoDeposito.Size = New System.Drawing.Size(252, 21)
        Me.ComboBox_BancoDeposito.TabIndex = 6
        '
        'ComboBox_TipoMvto
        '
        Me.ComboBox_TipoMvto.FormattingEnabled = True
        Me.ComboBox_TipoMvto.Location = New System.Drawing.Point(133, 175)
        Me.ComboBox_TipoMvto.Name = "ComboBox_TipoMvto"
        Me.ComboBox_TipoMvto.Size = New System.Drawing.Size(252, 21)
        Me.ComboBox_TipoMvto.TabIndex = 5
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.CustomizationFormText = "LayoutControlGroup1"
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem1, Me.ServerNameLayoutControlItem, Me.BddLayoutControlItem, Me.UserLayoutControlItem, Me.PasswLayoutControlItem, Me.EmptySpaceItem3, Me.EmptySpaceItem4, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlGroup1.Name = "LayoutControlGroup1"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(397, 208)
        Me.LayoutControlGroup1.Text = "LayoutControlGroup1"
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.ComboBox_TipoMvto
        Me.LayoutControlItem2.CustomizationFormText = "LayoutControlItem2"
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 163)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(377, 25)
        Me.LayoutControlItem2.Text = "Tipo de Movimiento :"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(118, 13)
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.ComboBox_BancoDeposito
        Me.LayoutControlItem1.CustomizationFormText = "LayoutControlItem1"
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 138)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.Size = New System.Drawing.Size(377, 25)
        Me.LayoutControlItem1.Text = "Comercio :"
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(118, 13)
        '
        'ServerNameLayoutControlItem
        '
        Me.ServerNameLayoutControlItem.Control = Me.ServerNameTextEdit
        Me.ServerNameLayoutControlItem.CustomizationFormText = "Servidor"
        Me.ServerNameLayoutControlItem.Location = New System.Drawing.Point(0, 0)
        Me.ServerNameLayoutControlItem.Name = "ServerNameLayoutControlItem"
        Me.ServerNameLayoutControlItem.Size = New System.Drawing.Size(377, 24)
        Me.ServerNameLayoutControlItem.Text = "Servidor"
        Me.ServerNameLayoutControlItem.TextSize = New System.Drawing.Size(118, 13)
        '
        'BddLayoutControlItem
        '
        Me.BddLayoutControlItem.Control = Me.BddTextEdit
        Me.BddLayoutControlItem.CustomizationFormText = "Nombre Base de Datos"
        Me.BddLayoutControlItem.Location = New System.Drawing.Point(0, 24)
        Me.BddLayoutControlItem.Name = "BddLayoutControlItem"
        Me.BddLayoutControlItem.Size = New System.Drawing.Size(377, 24)
        Me.BddLayoutControlItem.Text = "Nombre Base de Datos"
        Me.BddLayoutControlItem.TextSize = New System.Drawing.Size(118, 13)
        '
        'UserLayoutControlItem
        '
        Me.UserLayoutControlItem.Control = Me.UserTextEdit
        Me.UserLayoutControlItem.CustomizationFormText = "Usuario Base de Datos"
        Me.UserLayoutControlItem.Location = New System.Drawing.Point(0, 48)
        Me.UserLayoutControlItem.Name = "UserLayoutControlItem"
        Me.UserLayoutControlItem.Size = New System.Drawing.Size(377, 24)
        Me.UserLayoutControlItem.Text = "Usuario Base de Datos"
        Me.UserLayoutControlItem.TextSize = New System.Drawing.Size(118, 13)
        '
        'PasswLayoutControlItem
        '
        Me.PasswLayoutControlItem.Control = Me.PasswTextEdit
        Me.PasswLayoutControlItem.CustomizationFormText = "Password Base de Datos"
        Me.PasswLayoutControlItem.Location = New System.Drawing.Point(0, 72)
        Me.PasswLayoutControlItem.Name = "PasswLayoutControlItem"
        Me.PasswLayoutControlItem.Size = New System.Drawing.Size(377, 24)
        Me.PasswLayoutControlItem.Text = "Password Base de Datos"
        Me.PasswLayoutControlItem.TextSize = New System.Drawing.Size(118, 13)
        '
        'EmptySpaceItem3
        '
        Me.EmptySpaceItem3.AllowHotTrack = False
        Me.EmptySpaceItem3.CustomizationFormText = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Location = New System.Drawing.Point(0, 122)
        Me.EmptySpaceItem3.Name = "EmptySpaceItem3"
        Me.EmptySpaceItem3.Size = New System.Drawing.Size(377, 16)
        Me.EmptySpaceItem3.Text = "EmptySpaceItem3"
        Me.EmptySpaceItem3.TextSize = New System.Drawing.Size(0, 0)
        '
        'EmptySpaceItem4
        '
        Me.EmptySpaceItem4.AllowHotTrack = False
        Me.EmptySpaceItem4.CustomizationFormText = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Location = New System.Drawing.Point(0, 96)
        Me.EmptySpaceItem4.Name = "EmptySpaceItem4"
        Me.EmptySpaceItem4.Size = New System.Drawing.Size(188, 26)
        Me.EmptySpaceItem4.Text = "EmptySpaceItem4"
        Me.EmptySpaceItem4.TextSize = New System.Drawing.Size(0, 0)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.ValidarConexionSimpleButton
        Me.LayoutControlItem3.CustomizationFormText = "LayoutControlItem3"
        Me.LayoutControlItem3.Location = New System.Drawing.Point(188, 96)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.Size = New System.Drawing.Size(189, 26)
        Me.LayoutControlItem3.Text = "LayoutControlItem3"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextToControlDistance = 0
        Me.LayoutControlItem3.TextVisible = False
        '
        'SaveSimpleButton
        '
        Me.SaveSimpleButton.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SaveSimpleButton.Appearance.Options.UseFont = True
        Me.SaveSimpleButton.Image = CType(resources.GetObject("SaveSimpleButton.Image"), System.Drawing.Image)
        Me.SaveSimpleButton.Location = New System.Drawing.Point(259, 4)
        Me.SaveSimpleButton.Name = "SaveSimpleButton"
        Me.SaveSimpleButton.Size = New System.Drawing.Size(86, 22)
        Me.SaveSimpleButton.StyleController = Me.LayoutControl1
        Me.SaveSimpleButton.TabIndex = 9
        Me.SaveSimpleButton.Text = "ACEPTAR"
        '
        'PanelControl1
        '
        Me.PanelControl1.Controls.Add(Me.LayoutControl1)
        Me.PanelControl1.Location = New System.Drawing.Point(11, 35)
        Me.PanelControl1.Name = "PanelControl1"
        Me.PanelControl1.Size = New System.Drawing.Size(443, 231)
        Me.PanelControl1.TabIndex = 0
        '
        'EmptySpaceItem2
        '
        Me.EmptySpaceItem2.AllowHotTrack = False
        Me.EmptySpaceItem2.CustomizationFormText = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Location = New System.Drawing.Point(0, 102)
        Me.EmptySpaceItem2.Name = "EmptySpaceItem2"
        Me.EmptySpaceItem2.Size = New System.Drawing.Size(330, 26)
        Me.EmptySpaceItem2.Text = "EmptySpaceItem2"
        Me.EmptySpaceItem2.TextSize = New System.Drawing.Size(0, 0)
        '
        'Frm_Configurac
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 332)
        Me.Controls.Add(Me.GroupControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_Configurac"
        Me.Text = "Tarjetas Dinero Electrónico"
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        CType(Me.PanelControl2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl2.ResumeLayout(False)
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.PasswTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BddTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerNameTextEdit.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ServerNameLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BddLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UserLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PasswLayoutControlItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmptySpaceItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PanelControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelControl1.ResumeLayout(False)
        CType(Me.EmptySpaceItem2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents PanelControl1 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents ComboBox_TipoMvto As System.Windows.Forms.ComboBox
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents EmptySpaceItem3 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem2 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents EmptySpaceItem4 As DevExpress.XtraLayout.EmptySpaceItem
    Friend WithEvents SaveSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PanelControl2 As DevExpress.XtraEditors.PanelControl
    Friend WithEvents ExitSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents ComboBox_BancoDeposito As System.Windows.Forms.ComboBox
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents UserTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents BddTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerNameTextEdit As DevExpress.XtraEditors.TextEdit
    Friend WithEvents ServerNameLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents BddLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents UserLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PasswLayoutControlItem As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents ValidarConexionSimpleButton As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
End Class
