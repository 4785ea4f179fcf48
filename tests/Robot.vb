Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Plays the user while the program runs an option: on a timer of the UI thread it answers each
''' message box (recording its text; Yes or OK unless an answer was queued) and runs the
''' given steps, one a tick, on the open form; with no steps left it closes the form. A run
''' that takes over a minute is ended.
''' </summary>
Public Class Robot
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Steps As New Queue(Of Action(Of Form))
    Private ReadOnly m_Answers As New Queue(Of DialogResult)
    Private ReadOnly m_Timer As New Timer With {.Interval = 20}
    Private m_Busy As Form
    Private ReadOnly m_Started As Date = Now

    Public Sub New(ParamArray steps As Action(Of Form)())
        For Each s In steps
            m_Steps.Enqueue(s)
        Next
        AddHandler m_Timer.Tick, AddressOf Tick
        m_Timer.Start()
    End Sub

    ''' <summary>The answers to the next message boxes, in order.</summary>
    Public Function Answering(ParamArray answers As DialogResult()) As Robot
        For Each a In answers
            m_Answers.Enqueue(a)
        Next
        Return Me
    End Function

    Private Sub Tick(sender As Object, e As EventArgs)
        Dim top = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible)
        If top Is Nothing Then Return
        If top.GetType().Name = "MessageBoxForm" Then
            Messages.Add(CStr(top.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(top)))
            Dim offersYes = top.Controls.OfType(Of Button)().Any(Function(b) b.Text = "Yes")
            top.DialogResult = If(m_Answers.Count > 0, m_Answers.Dequeue(), If(offersYes, DialogResult.Yes, DialogResult.OK))
            top.Close()
        ElseIf (Now - m_Started).TotalSeconds > 60 Then
            Messages.Add("(sin respuesta)")
            m_Steps.Clear()
            top.Close()
        ElseIf top Is m_Busy Then
            Return
        ElseIf m_Steps.Count > 0 Then
            ' Run after this tick returns, so that the timer keeps answering the message boxes the step opens.
            Dim stepToRun = m_Steps.Dequeue()
            m_Busy = top
            top.BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      stepToRun(top)
                                                  Finally
                                                      m_Busy = Nothing
                                                  End Try
                                              End Sub))
        Else
            top.Close()
        End If
    End Sub

    ''' <summary>Stops, and closes what the option left open (the progress and wait windows).</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Close()
        Next
    End Sub

    ''' <summary>Runs an option of the menu as the program's start does, with this robot playing the user.</summary>
    Public Function Run(key As String, ParamArray parameters As String()) As Robot
        Using Me
            Dim options As New LORVAVEX.MINETRA.Satelites.DineroElectronico.Classes.CLS_OptionMenu(key) With {.ParameterList = parameters.ToList()}
            options.PerformOption()
        End Using
        Return Me
    End Function

    ''' <summary>A control or component of the form, by its name.</summary>
    Public Shared Function Find(form As Form, name As String) As Object
        Dim found = form.Controls.Find(name, True)
        If found.Length > 0 Then Return found(0)
        Return form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(form)
    End Function

    Public Shared Sub Type(form As Form, name As String, text As String)
        CType(Find(form, name), Control).Text = text
    End Sub

    Public Shared Sub Choose(form As Form, name As String, value As Object)
        CType(Find(form, name), ComboBox).SelectedValue = value
    End Sub

    Public Shared Sub Click(form As Form, name As String)
        Dim target = Find(form, name)
        If TypeOf target Is DevExpress.XtraBars.BarItem Then CType(target, DevExpress.XtraBars.BarItem).PerformClick() Else CType(target, Button).PerformClick()
    End Sub
End Class
