' Stand-in for the DevExpress WinForms controls, which cannot be had: the types and members that the
' project's Designer files and code use, and no others, drawn with plain WinForms.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils
  Public Enum DefaultBoolean
    [True]
    [False]
    [Default]
  End Enum

  Public Class AppearanceOptions
    Public Property UseFont As Boolean
  End Class

  Public Class AppearanceObject
    Public Property Font As Font
    Public ReadOnly Property Options As New AppearanceOptions
  End Class

  ''' <summary>The images of an ImageCollection, named by SetKeyName.</summary>
  Public Class ImageCollectionImages
    Inherits List(Of Image)
    Private ReadOnly m_Keys As New Dictionary(Of Integer, String)

    Public Sub SetKeyName(index As Integer, name As String)
      m_Keys(index) = name
    End Sub
  End Class

  ''' <summary>The serialized images of an ImageCollection (kept as resources).</summary>
  <TypeConverter(GetType(ImageCollectionStreamerConverter))>
  Public Class ImageCollectionStreamer
    Public ReadOnly Property Images As New List(Of Image)
  End Class

  ''' <summary>Reads an ImageCollectionStreamer from the bytes stored in a .resx.</summary>
  Public Class ImageCollectionStreamerConverter
    Inherits TypeConverter

    Public Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean
      Return sourceType Is GetType(Byte()) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(context As ITypeDescriptorContext, culture As Globalization.CultureInfo, value As Object) As Object
      ' The stored bytes are ignored and an empty streamer is returned, so images saved in a .resx
      ' are not loaded in this stub, unlike DevExpress, which reads them back into the collection.
      If TypeOf value Is Byte() Then Return New ImageCollectionStreamer
      Return MyBase.ConvertFrom(context, culture, value)
    End Function
  End Class

  Public Class ImageCollection
    Inherits Component
    Implements ISupportInitialize

    Public Property ImageSize As New Size(16, 16)
    Public ReadOnly Property Images As New ImageCollectionImages

    Public Sub New()
    End Sub

    Public Sub New(container As IContainer)
      container.Add(Me)
    End Sub

    Public WriteOnly Property ImageStream As ImageCollectionStreamer
      Set(value As ImageCollectionStreamer)
        Images.Clear()
        If value IsNot Nothing Then Images.AddRange(value.Images)
      End Set
    End Property

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class
End Namespace

Namespace DevExpress.XtraEditors.Controls
  Public Class EditorButton
  End Class

  Public Class EditorButtonCollection
    Inherits List(Of EditorButton)
  End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
  Public Class RepositoryItem
    Inherits Component
    Implements ISupportInitialize

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  Public Class RepositoryItemProgressBar
    Inherits RepositoryItem
  End Class

  ''' <summary>The editor settings of a TextEdit, applied to its text box.</summary>
  Public Class RepositoryItemTextEdit
    Inherits RepositoryItem
    Private ReadOnly m_Owner As TextBox

    Friend Sub New(owner As TextBox)
      m_Owner = owner
    End Sub

    Public Property MaxLength As Integer
      Get
        Return m_Owner.MaxLength
      End Get
      Set(value As Integer)
        ' Zero or less becomes 32767 in this stub and reads back as such; in DevExpress 0 stays 0
        ' and means no limit.
        m_Owner.MaxLength = If(value <= 0, 32767, value)
      End Set
    End Property

    Public Property PasswordChar As Char
      Get
        Return m_Owner.PasswordChar
      End Get
      Set(value As Char)
        m_Owner.PasswordChar = value
      End Set
    End Property
  End Class

  Public Class RepositoryItemSpinEdit
    Inherits RepositoryItem
    Public ReadOnly Property Buttons As New Controls.EditorButtonCollection
  End Class
End Namespace

Namespace DevExpress.XtraEditors
  Public Class PanelControl
    Inherits Panel
    Implements ISupportInitialize

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  Public Class GroupControl
    Inherits GroupBox
    Implements ISupportInitialize

    Public ReadOnly Property AppearanceCaption As New Utils.AppearanceObject

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
      ' The caption font becomes the Font of the whole box, which its child controls inherit,
      ' whereas in DevExpress AppearanceCaption changes only the caption.
      If AppearanceCaption.Options.UseFont AndAlso AppearanceCaption.Font IsNot Nothing Then Font = AppearanceCaption.Font
    End Sub
  End Class

  Public Class ImageOptions
    Public Property Image As Image
  End Class

  Public Class SimpleButton
    Inherits Button

    Public ReadOnly Property Appearance As New Utils.AppearanceObject
    Public ReadOnly Property ImageOptions As New ImageOptions
    Public Property StyleController As Object
  End Class

  Public Class TextEdit
    Inherits TextBox

    Public ReadOnly Property Properties As Repository.RepositoryItemTextEdit
    Public Property MenuManager As Object
    Public Property StyleController As Object

    Public Sub New()
      Properties = New Repository.RepositoryItemTextEdit(Me)
    End Sub
  End Class

  Public Class SpinEdit
    Inherits NumericUpDown

    Public ReadOnly Property Properties As New Repository.RepositoryItemSpinEdit
    Public Property StyleController As Object

    Public Sub New()
      Maximum = Decimal.MaxValue
      Minimum = Decimal.MinValue
      DecimalPlaces = 2
    End Sub

    Public Property EditValue As Object
      Get
        Return Value
      End Get
      Set(value As Object)
        Me.Value = Convert.ToDecimal(value)
      End Set
    End Property
  End Class
End Namespace

Namespace DevExpress.XtraLayout
  Public Class OptionsItemText
    Public Property TextToControlDistance As Integer = 5
  End Class

  Public Class BaseLayoutItem
    Inherits Component
    Implements ISupportInitialize

    Public Property Name As String = ""
    Public Property Text As String = ""
    Public Property CustomizationFormText As String = ""
    Public Property Location As Point
    Public Property Size As Size
    Public Property TextSize As Size
    Public Property TextVisible As Boolean = True

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  Public Class LayoutControlItem
    Inherits BaseLayoutItem
    Public Property Control As Control
    Public Property TextToControlDistance As Integer = -1
  End Class

  Public Class EmptySpaceItem
    Inherits BaseLayoutItem
    Public Property AllowHotTrack As Boolean
  End Class

  Public Class LayoutControlGroup
    Inherits BaseLayoutItem
    Public ReadOnly Property Items As New List(Of BaseLayoutItem)
    Public Property EnableIndentsWithoutBorders As Utils.DefaultBoolean
    Public Property GroupBordersVisible As Boolean = True
    Public ReadOnly Property OptionsItemText As New OptionsItemText
  End Class

  ''' <summary>Shows each item's control with its caption at the item's place.</summary>
  Public Class LayoutControl
    Inherits Panel
    Implements ISupportInitialize

    Public Property Root As LayoutControlGroup

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Only the direct LayoutControlItems of Root are placed; nested groups and empty space items
    ''' are not laid out, unlike the DevExpress LayoutControl.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
      If Root Is Nothing Then Return
      For Each item In Root.Items.OfType(Of LayoutControlItem)().Where(Function(i) i.Control IsNot Nothing)
        Dim distance = If(item.TextToControlDistance >= 0, item.TextToControlDistance, Root.OptionsItemText.TextToControlDistance)
        Dim x = Root.Location.X + item.Location.X + 10
        Dim y = Root.Location.Y + item.Location.Y + 10
        Dim textWidth = 0
        If item.TextVisible Then
          Dim caption As New Label With {.Text = item.Text, .Location = New Point(x, y + 3), .AutoSize = True, .Name = item.Name & "Label"}
          Controls.Add(caption)
          textWidth = Math.Max(item.TextSize.Width, caption.PreferredWidth) + distance
        End If
        item.Control.Location = New Point(x + textWidth, y)
        item.Control.Width = Math.Max(20, item.Size.Width - textWidth)
      Next
    End Sub
  End Class
End Namespace

Namespace DevExpress.XtraBars
  Public Class ItemClickEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As BarItem

    Public Sub New(item As BarItem)
      Me.Item = item
    End Sub
  End Class

  Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

  Public Class BarItem
    Inherits Component
    Public Property Caption As String = ""
    Public Property Id As Integer
    Public Property Name As String = ""
    Public Property LargeImageIndex As Integer = -1
    Public Event ItemClick As ItemClickEventHandler

    Public Sub PerformClick()
      RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
    End Sub
  End Class

  Public Class BarButtonItem
    Inherits BarItem
  End Class

  ''' <summary>A text in the status bar.</summary>
  Public Class BarStaticItem
    Inherits BarItem
    Public Property Label As ToolStripStatusLabel

    ''' <summary>
    ''' Shadows hides BarItem.Caption instead of overriding it, so the status label changes only
    ''' when Label is set and Caption is assigned through a BarStaticItem reference; in DevExpress
    ''' any caption change is shown.
    ''' </summary>
    Public Shadows Property Caption As String
      Get
        Return MyBase.Caption
      End Get
      Set(value As String)
        MyBase.Caption = value
        If Label IsNot Nothing Then Label.Text = value
      End Set
    End Property
  End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
  Public Class RibbonPageGroup
    Public Property Name As String = ""
    Public Property Text As String = ""
    Public ReadOnly Property ItemLinks As New List(Of BarItem)
  End Class

  Public Class RibbonPage
    Public Property Name As String = ""
    Public Property Text As String = ""
    Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
  End Class

  Public Class RibbonToolbar
    Public Property ShowCustomizeItem As Boolean = True
  End Class

  ''' <summary>Shows each page as a tab, its groups as boxes and their items as buttons; a click raises the item's ItemClick.</summary>
  Public Class RibbonControl
    Inherits TabControl
    Implements ISupportInitialize

    Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
    Public ReadOnly Property Items As New List(Of BarItem)
    Public ReadOnly Property Pages As New List(Of RibbonPage)
    Public ReadOnly Property Toolbar As New RibbonToolbar
    Public Property LargeImages As Object
    Public Property MaxItemId As Integer

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    ''' <summary>
    ''' Buttons show captions only: LargeImages and LargeImageIndex are not used, unlike the
    ''' DevExpress ribbon, which draws item images.
    ''' </summary>
    Public Sub EndInit() Implements ISupportInitialize.EndInit
      TabPages.Clear()
      For Each page In Pages
        Dim tab As New TabPage(page.Text) With {.Name = page.Name}
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        For Each group In page.Groups
          Dim box As New GroupBox With {.Text = group.Text, .Name = group.Name, .AutoSize = True}
          Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoSize = True}
          For Each item In group.ItemLinks
            Dim button As New Button With {.Text = item.Caption, .Name = item.Name, .AutoSize = True, .Tag = item}
            AddHandler button.Click, Sub(s, e) CType(CType(s, Button).Tag, BarItem).PerformClick()
            buttons.Controls.Add(button)
          Next
          box.Controls.Add(buttons)
          flow.Controls.Add(box)
        Next
        tab.Controls.Add(flow)
        TabPages.Add(tab)
      Next
    End Sub
  End Class
End Namespace

Namespace DevExpress.XtraWaitForm
  ''' <summary>A small window that tells what a long task is doing.</summary>
  Public Class WaitForm
    Inherits Form
    Private ReadOnly m_Description As New Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
      FormBorderStyle = FormBorderStyle.FixedToolWindow
      StartPosition = FormStartPosition.CenterScreen
      Size = New Size(320, 90)
      Text = "Espere…"
      Controls.Add(m_Description)
    End Sub

    Public Overridable Sub SetDescription(description As String)
      m_Description.Text = description
      m_Description.Refresh()
    End Sub
  End Class
End Namespace

Namespace DevExpress.XtraSplashScreen
  ''' <summary>Shows a wait form while a task runs; Default is Nothing until ShowForm.</summary>
  Public Class SplashScreenManager
    Public Shared Property [Default] As SplashScreenManager
    Private m_Form As Form

    ''' <summary>
    ''' The form is shown on the calling thread, and parentForm and both fade flags are ignored,
    ''' whereas DevExpress shows the splash form on a thread of its own.
    ''' </summary>
    Public Shared Sub ShowForm(parentForm As Form, splashFormType As Type, useFadeIn As Boolean, useFadeOut As Boolean, throwExceptionIfAlreadyOpened As Boolean)
      If [Default] IsNot Nothing AndAlso [Default].IsSplashFormVisible Then
        If throwExceptionIfAlreadyOpened Then Throw New InvalidOperationException("Splash Form has already been opened.")
        Return
      End If
      Dim form = CType(Activator.CreateInstance(splashFormType), Form)
      form.Show()
      form.Refresh()
      [Default] = New SplashScreenManager With {.m_Form = form}
    End Sub

    Public ReadOnly Property IsSplashFormVisible As Boolean
      Get
        Return m_Form IsNot Nothing AndAlso Not m_Form.IsDisposed AndAlso m_Form.Visible
      End Get
    End Property

    Public Sub SetWaitFormDescription(description As String)
      Dim wait = TryCast(m_Form, XtraWaitForm.WaitForm)
      If wait IsNot Nothing Then wait.SetDescription(description)
    End Sub
  End Class
End Namespace
