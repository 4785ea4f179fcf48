' Stand-in for the maker's WinForms framework (LORVAVEX.MINETRA.WinForms, CoreFoundation.WaitForm1),
' which cannot be had: the base ribbon form, the menu-option base, the progress window and the wait
' form, with only the members the project uses.
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraBars.Ribbon

Namespace LORVAVEX.MINETRA.CoreFoundation
  Public Class WaitForm1
    Inherits DevExpress.XtraWaitForm.WaitForm
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.WinForms
  ''' <summary>A book form: ribbon on top, ClientPanel below it, and a status bar with the form's name.</summary>
  Public Class eBookGeneralRibbonForm
    Inherits Form

    Protected WithEvents RibbonControl As RibbonControl
    Protected WithEvents ClientPanel As DevExpress.XtraEditors.PanelControl
    Protected WithEvents GeneralSmallImageCollection As DevExpress.Utils.ImageCollection
    Protected WithEvents RepositoryItemProgressBar1 As DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
    Protected WithEvents FormNameBarStaticItem As BarStaticItem
    Private ReadOnly m_StatusBar As New StatusStrip

    ''' <summary>The address of the form's documentation.</summary>
    Public Property UrlDocumentation As String = ""

    Public Sub New()
      RibbonControl = New RibbonControl With {.Name = "RibbonControl", .Dock = DockStyle.Top, .Height = 131}
      ClientPanel = New DevExpress.XtraEditors.PanelControl With {.Name = "ClientPanel"}
      GeneralSmallImageCollection = New DevExpress.Utils.ImageCollection
      RepositoryItemProgressBar1 = New DevExpress.XtraEditors.Repository.RepositoryItemProgressBar
      Dim label As New ToolStripStatusLabel
      m_StatusBar.Items.Add(label)
      FormNameBarStaticItem = New BarStaticItem With {.Name = "FormNameBarStaticItem", .Label = label}
      Controls.Add(ClientPanel)
      Controls.Add(RibbonControl)
      Controls.Add(m_StatusBar)
      StartPosition = FormStartPosition.CenterScreen
    End Sub
  End Class

  ''' <summary>A window that shows a progress table as it changes.</summary>
  Public Class xFrmProgress
    Inherits Form
    Private ReadOnly m_Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                                                       .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill, .Name = "ProgressGrid"}

    Public Sub New(progressTable As DataTable)
      Text = "Progreso"
      Size = New Size(480, 360)
      StartPosition = FormStartPosition.CenterScreen
      Controls.Add(m_Grid)
      m_Grid.DataSource = progressTable
      AddHandler progressTable.RowChanged, Sub(s, e)
                                             m_Grid.Refresh()
                                             Application.DoEvents()
                                           End Sub
    End Sub
  End Class
End Namespace

Namespace LORVAVEX.MINETRA.WinForms.Common
  ''' <summary>The options of a module's menu: the ERP gives the option key and its parameters.</summary>
  Public MustInherit Class BaseMenuOptions
    Protected m_OptionKeys As String
    Public Property ParameterList As List(Of String)
    Public Property ParentForm As Form

    Public Sub New(MenuOptionKeys As String)
      m_OptionKeys = MenuOptionKeys
    End Sub

    Public MustOverride Sub PerformOption()
  End Class
End Namespace
