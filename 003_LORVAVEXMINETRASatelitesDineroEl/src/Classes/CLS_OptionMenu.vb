' Runs the electronic-money module's menu options and its table-structure check. The base class
' stores a key, and PerformOption maps that key to one handler. Most handlers open a form: the
' configuration and balance forms become MDI children when a ParentForm exists and are modal
' otherwise, while the client, balance, points and card forms are always modal. The
' points-cancellation handler works without a form: it credits points back through
' CLS_CargaAybChequeBAL and writes two saves of a DE_UsoPuntos book document. The CHKAUTO path
' runs the structure check headless, streams progress through a named pipe, and then ends the
' whole process.
Imports LORVAVEX.PROCNASA.GLOBAL.DATA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports System.IO.Pipes
Imports System.Text

Namespace Classes

  ''' <summary>
  ''' The constructor hands the key string to the base class, and PerformOption branches on
  ''' m_OptionKeys, so the key must be one of the literal Case values, matched case-sensitively.
  ''' </summary>
  Public Class CLS_OptionMenu
    Inherits WinForms.Common.BaseMenuOptions

    Public Sub New(MenuOptionKeys As String)
      MyBase.New(MenuOptionKeys)
    End Sub

    ''' <summary>
    ''' An empty or Nothing key does nothing, and an unmatched key shows a notice. Most handlers
    ''' catch their own errors, but conversion errors in the parameter cases and a constructor
    ''' failure in the concentrator form reach the Catch here, which shows only the message.
    ''' </summary>
    Public Overrides Sub PerformOption()
      Try
        If Not String.IsNullOrEmpty(m_OptionKeys) Then

          Select Case m_OptionKeys
            Case "AA" : Perform_AbonarSaldoTarjeta()
            Case "AB" : Perform_Configuracion()

            ' Nothing is passed as the parent, so this menu path always opens the concentrator
            ' form modally, even when a ParentForm exists.
            Case "AC" : Me.PerformEnvioConcentradorDineroElectronicoClick(Nothing)


            Case "DE_ALTA" : Perform_DE_AltaCliente()
            Case "DE_SALDO" : Perform_DE_ConsultaSaldo()
            Case "DE_MVTOS" : Perform_DE_Movimientos()
            Case "DE_AYBCargo" : Perform_DE_AYBCargoCheque()
            Case "DE_CreditoSALDO" : Perform_DE_AYBCreditoSaldo()
            Case "CHK" : Perform_CHK()
            ' This call does not return, because PerformCHKAUTO calls Environment.Exit in its
            ' Finally block.
            Case "CHKAUTO" : PerformCHKAUTO()

            Case "DE_CalculoPuntos"
              Dim nombreXMLStr As String = ""

              ' Only the first parameter is used as the XML file name, and any further parameters
              ' are ignored.
              If Not Me.ParameterList Is Nothing AndAlso Me.ParameterList.Count > 0 Then
                nombreXMLStr = Me.ParameterList(0).ToString
              Else
                MessageBox.Show("No recibí parámetro [nombre Archivo XML].", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
              End If
              Perform_DE_CalculoPuntos(nombreXMLStr)

            Case "DE_ConsumoPuntos"
              Dim nombreXMLStr As String = ""

              If Not Me.ParameterList Is Nothing AndAlso Me.ParameterList.Count > 0 Then
                nombreXMLStr = Me.ParameterList(0).ToString
              Else
                MessageBox.Show("No recibí parámetro [nombre Archivo XML].", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
              End If

              Perform_DE_ConsumoPuntos(nombreXMLStr)

            Case "DE_CancelaConsumoPuntos"

              Dim idNumDoc_BitacoraPuntoDeVenta As Integer = 0
              Dim puntosAcancelar As Double = 0


              ' Two parameters are read: the document number and the points. A non-numeric value
              ' throws, and the outer Catch shows the message.
              If Not Me.ParameterList Is Nothing AndAlso Me.ParameterList.Count > 1 Then
                idNumDoc_BitacoraPuntoDeVenta = CInt(Me.ParameterList(0).ToString)
                puntosAcancelar = CDbl(Me.ParameterList(1).ToString)
              Else
                MessageBox.Show("No recibí parámetros [idNumDoc|puntosAcancelar].", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
              End If

              ' A zero or negative amount exits silently with no message. For example, parameters
              ' ("1502", "0") do nothing, while ("1502", "25.5") cancel 25.5 points of document
              ' 1502.
              If puntosAcancelar > 0 Then
                Perform_DE_CancelaConsumoPuntos(idNumDoc_BitacoraPuntoDeVenta, puntosAcancelar)
              End If

            Case "DE_CalculoPuntosManual" : Perform_DE_CalculoPuntosManual()
            Case "DE_AYBCredito" : Perform_DE_AYBCredito()
            Case "DE_ReiniciaSaldos" : Perform_DE_ReiniciaSaldos()
            Case Else
              MessageBox.Show("DineroElectrónico.EXE Opción seleccionada no existe.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
          End Select
        End If
      Catch ex As Exception
        MessageBox.Show(ex.Message)
      End Try
    End Sub

    ''' <summary>
    ''' The form is an MDI child shown modelessly when ParentForm is set, and otherwise it blocks as
    ''' a dialog.
    ''' </summary>
    Private Sub Perform_AbonarSaldoTarjeta()

      Try
        Dim frmOpcion As New Frm_AbonarSaldo()

        If Not Me.ParentForm Is Nothing Then
          frmOpcion.MdiParent = Me.ParentForm
          frmOpcion.Show()
        Else
          frmOpcion.ShowDialog()
        End If

      Catch ex As Exception
        MessageBox.Show("Perform_AbonarSaldoTarjeta: " & ex.Message)
      End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes and the check finishes. Answering No, or any
    ''' exception, falls through and returns the default False. The progress form is given
    ''' ProgressTable and shown before the check runs, so it is already on screen while progress
    ''' accumulates.
    ''' </summary>
    Private Function Perform_CHK() As Boolean
      Try
        If MessageBox.Show("Se verificará la estructura de las tablas que usa el Módulo de Dinero Electrónico. El proceso puede tardar un par de minutos. ¿Confirma que desea ejecutar el proceso de verificación de tablas?", "Pregunta", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
          Dim chkBAL As New CLS_ChkDE_BAL()

          ' ApplicationPath is assigned before ExecuteAssemblyBookStructure runs.
          chkBAL.ApplicationPath = Application.StartupPath

          Dim frm As New xFrmProgress(chkBAL.ProgressTable)
          frm.Show()

          chkBAL.ExecuteAssemblyBookStructure()

          MessageBox.Show("Proceso de verificación terminado correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

          Return True
        End If
      Catch ex As Exception
        MessageBox.Show("Perform_CHK: " & ex.Message)
      End Try
    End Function

    ''' <summary>
    ''' The pipe name that both this client and the waiting process must use.
    ''' </summary>
    Public Const Server As String = "ConnectionServer"
    Private Shared ClientStream As NamedPipeClientStream
    Private Sub PerformCHKAUTO()
      Dim ExitCode As Integer = 1
      Try
        ' Connects to the local pipe named by Server. Connect has no timeout and blocks until the
        ' waiting process has created the pipe. ClientStream is shared so ProgressPercent can write
        ' to it, and it must be connected before the first progress event.
        ClientStream = New NamedPipeClientStream(Server)
        Dim chkBAL As New CLS_ChkDE_BAL()
        ClientStream.Connect()


        ' The handler is attached before the check starts, so every percentage raised during
        ' ExecuteAssemblyBookStructure goes down the pipe.
        AddHandler chkBAL.ProgressPercent, AddressOf ProgressPercent
        chkBAL.ExecuteAssemblyBookStructure()
        ExitCode = 0
      Catch ex As Exception
        ' The original exception is wrapped with a prefix.
        Throw New Exception(String.Format("PerformCHK: {0}", ex.Message))
      Finally
        ' Environment.Exit runs on success and on failure, so the exception thrown above never
        ' reaches a caller. The process ends with exit code 0 only when the check completed, and
        ' with 1 when it failed.
        Environment.Exit(ExitCode)
      End Try
    End Sub

    ''' <summary>
    ''' Each percentage is sent as text with no terminator, so 40 becomes the ten bytes of
    ''' "[PROGRESS]40".
    ''' </summary>
    Private Sub ProgressPercent(porcentaje As Integer)
      SendMessage("[PROGRESS]" & porcentaje.ToString())
    End Sub

    Private Sub SendMessage(ByVal Message As String)
      ' ASCII encoding turns any non-ASCII character into '?', which is harmless for these digits
      ' and brackets.
      Dim Bytes() As Byte = ASCIIEncoding.ASCII.GetBytes(Message)
      ' ClientStream is assigned only in PerformCHKAUTO, so a progress event from any other path
      ' would find it Nothing.
      ClientStream.Write(Bytes, 0, Bytes.Length)
    End Sub

#Region "Configurador"


    ''' <summary>
    ''' Uses the same MDI-or-modal choice as Perform_AbonarSaldoTarjeta.
    ''' </summary>
    Private Sub Perform_Configuracion()

      Try
        Dim frmOpcion As New Frm_Configurac()

        If Not Me.ParentForm Is Nothing Then
          frmOpcion.MdiParent = Me.ParentForm
          frmOpcion.Show()
        Else

          frmOpcion.ShowDialog()
        End If
      Catch ex As Exception
        MessageBox.Show("Perform_Configuracion: " & ex.Message)
      End Try
    End Sub

#End Region

#Region "Transimitir al Concentrador de DE"

    ''' <summary>
    ''' The form is created before the Try, so a constructor failure propagates to the caller rather
    ''' than showing this handler's message.
    ''' </summary>
    Public Sub PerformEnvioConcentradorDineroElectronicoClick(Parent As System.Windows.Forms.Form)

      Dim frm As New Frm_SendToDineroWeb()
      Try

        If Not Parent Is Nothing Then
          frm.MdiParent = Parent
          frm.Show()
        Else
          frm.ShowDialog()
        End If
      Catch ex As Exception
        MessageBox.Show(String.Format("PerformEnvioConcentradorDineroElectronicoClick: {0}", ex.Message))
      End Try

    End Sub

#End Region

#Region "Alta de nuevo cliente DE"
    ''' <summary>
    ''' Returns True once the dialog closes, whatever the dialog result, and returns False only on
    ''' an exception.
    ''' </summary>
    Private Function Perform_DE_AltaCliente() As Boolean
      Try

        Dim frm As New frmDE_AltaCLiente
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Execute_DE_ConsultaSaldo: " & ex.Message)
      End Try
    End Function
#End Region

#Region "Consulta de Saldo"

    Private Function Perform_DE_ConsultaSaldo() As Boolean
      Try

        Dim frm As New frmDE_Saldo_y_Movtos
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Execute_DE_ConsultaSaldo: " & ex.Message)
      End Try

    End Function

#End Region

#Region "Movimientos de tarjeta DE"
    ''' <summary>
    ''' Opens the same form as the balance query, but with MuestraMovtos set to True.
    ''' </summary>
    Private Function Perform_DE_Movimientos() As Boolean
      Try

        Dim frm As New frmDE_Saldo_y_Movtos With {.MuestraMovtos = True}
        frm.ShowDialog()
        Return True

      Catch ex As Exception
        MessageBox.Show("Execute_DE_Movimientos: " & ex.Message)
      End Try
    End Function
#End Region

#Region "Perform_DE_AYBCargoCheque()"
    Private Function Perform_DE_AYBCargoCheque() As Boolean

      Try

        Dim frm As New frmDE_CargoPOS
        frm.ShowDialog()
        Return True

      Catch ex As Exception
        MessageBox.Show("Execute_DE_AYBCargoCheque: " & ex.Message)
      End Try

    End Function
#End Region

#Region "Perform_DE_AYBCreditoSaldo()"
    Private Function Perform_DE_AYBCreditoSaldo() As Boolean

      Try
        Dim frm As New frmDE_CreditoSaldo()
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Perform_DE_AYBCreditoSaldo: " & ex.Message)
      End Try
    End Function
#End Region

#Region "Perform_DE_CalculoPuntos"
    ''' <summary>
    ''' The XML name is set on the form before ShowDialog, so the form already has it when it loads.
    ''' </summary>
    Private Function Perform_DE_CalculoPuntos(ByVal nombreXML As String) As Boolean
      Try
        Dim frm As New frmDE_CalculoPuntosXML()
        frm.Prop_nombreXML = nombreXML
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Perform_DE_CalculoPuntos: " & ex.Message)
      End Try
    End Function

#End Region

#Region "Perform_DE_ConsumoPuntos"
    Private Function Perform_DE_ConsumoPuntos(ByVal nombreXML As String) As Boolean
      Try
        Dim frm As New frmDE_ConsumoPuntosXML()
        frm.Prop_nombreXML = nombreXML
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Perform_DE_ConsumoPuntos: " & ex.Message)
      End Try
    End Function

#End Region


#Region "Perform_DE_CancelaConsumoPuntos()"

    ''' <summary>
    ''' Reverses a points use. It loads the original DE_UsoPuntos document, saves a copy of its
    ''' header as a new document, and credits the points back to the card. Only if the credit
    ''' returns 1 is the copy saved and marked Procesado with negative points, so a failed or
    ''' throwing credit leaves no copy.
    ''' </summary>
    Private Function Perform_DE_CancelaConsumoPuntos(ByVal idNumDoc_BitacoraPuntoDeVenta As Integer, ByVal puntosAcancelar As Double) As Boolean

      ' This book name selects the document schema and also identifies the book when reading the
      ' last assigned document number.
      Dim bookStr As String = "DE_UsoPuntos"

      Dim totPuntos As Double = 0

      Dim Puntoventa As String = ""
      Dim TarjetaDE As String = ""
      Dim NumReferencia As String = ""

      Try
        'Armando formaPagoDE_UsoPuntos_IntDev
        Dim bookBal As New CLS_Book()

        Dim info As CLS_BookInfo = bookBal.GetBook(bookStr)

        Dim Formapago_Book As New CLS_Book_Document(info)
        ' This loads the original document. If the number does not exist, reading Rows(0) below
        ' throws, the Catch shows the message, and no credit is made.
        Formapago_Book.SetNumDocto(idNumDoc_BitacoraPuntoDeVenta)

        Dim Formapago_Book_copia As New CLS_Book_Document(info)
        ' The new row takes its schema from the copy's header table, but it is added only after
        ' the credit succeeds.
        Dim FormaPagoDERow As DataRow = Formapago_Book_copia.dtEnc.NewRow

        ' Header values are copied as trimmed text from the original's first header row.
        FormaPagoDERow("PuntoVenta") = Formapago_Book.dtEnc.Rows(0)("PuntoVenta").ToString.Trim
        FormaPagoDERow("FhaEmision") = Formapago_Book.dtEnc.Rows(0)("FhaEmision").ToString.Trim
        FormaPagoDERow("PuntoVenta") = Formapago_Book.dtEnc.Rows(0)("Puntoventa").ToString.Trim
        FormaPagoDERow("NumHabt") = Formapago_Book.dtEnc.Rows(0)("Numhabt").ToString.Trim
        FormaPagoDERow("NombreHuesp") = Formapago_Book.dtEnc.Rows(0)("nombreHuesp").ToString.Trim
        FormaPagoDERow("FhaEntrada") = Formapago_Book.dtEnc.Rows(0)("FhaEntrada").ToString.Trim
        FormaPagoDERow("FhaSalida") = Formapago_Book.dtEnc.Rows(0)("FhaSalida").ToString.Trim
        FormaPagoDERow("NumReferencia") = Formapago_Book.dtEnc.Rows(0)("NumReferencia").ToString.Trim
        FormaPagoDERow("TarjetaDE") = Formapago_Book.dtEnc.Rows(0)("TarjetaDE").ToString.Trim
        FormaPagoDERow("totSinImpuestos") = Formapago_Book.dtEnc.Rows(0)("totSinImpuestos").ToString.Trim
        FormaPagoDERow("totDescuento") = Formapago_Book.dtEnc.Rows(0)("totDescuento").ToString.Trim
        FormaPagoDERow("propina") = Formapago_Book.dtEnc.Rows(0)("propina").ToString.Trim
        FormaPagoDERow("IVA") = Formapago_Book.dtEnc.Rows(0)("IVA").ToString.Trim
        FormaPagoDERow("ISH") = Formapago_Book.dtEnc.Rows(0)("ISH").ToString.Trim
        FormaPagoDERow("totImporte") = Formapago_Book.dtEnc.Rows(0)("totImporte").ToString.Trim


        ' These values are kept separately to feed the credit call.
        TarjetaDE = Formapago_Book.dtEnc.Rows(0)("TarjetaDE").ToString.Trim
        Puntoventa = Formapago_Book.dtEnc.Rows(0)("Puntoventa").ToString.Trim
        NumReferencia = Formapago_Book.dtEnc.Rows(0)("NumReferencia").ToString.Trim

        ' The credited amount is the requested one, not a value read from the document.
        totPuntos = puntosAcancelar


        Dim IdEmpresa As Integer = 92433

        Dim cadDB As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

        ' Reading My.Forms.frmDE_CalculoPuntosXML creates that form's default instance if none
        ' exists, and the form supplies the DE connection string for the company id.
        Dim cadDE As String = My.Forms.frmDE_CalculoPuntosXML.GetStringConexion_DE(IdEmpresa)

        Dim cargAyB As New CLS_CargaAybChequeBAL With {.ConnectionString = cadDE}
        ' CLng throws on an empty or non-numeric reference, which reaches the Catch before any
        ' credit is made.
        Dim res As Integer = cargAyB.CreditoSaldo(TarjetaDE, Puntoventa, CLng(NumReferencia), totPuntos)

        If res = 1 Then


          ' Puts back the connection string read into cadDB before the DE calls, so both saves
          ' below use that value.
          LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = cadDB
          Formapago_Book_copia.dtEnc.Rows.Add(FormaPagoDERow)
          Formapago_Book_copia.Save()

          ' The copy is reloaded by the book's last assigned number, which is taken to be the
          ' number the Save above just assigned. For example, cancelling 25.5 points stores
          ' DE_TotPuntos as -25.5 on the copy.
          Dim NumeroDeDocumentoInterfacesDev As Integer = bookBal.GetLastAssignedDocumentNumber(bookStr)
          Dim Formapago_Book2 As New CLS_Book_Document(info)
          Formapago_Book2.SetNumDocto(NumeroDeDocumentoInterfacesDev)
          Formapago_Book2.dtEnc.Rows(0)("Procesado") = True
          Formapago_Book2.dtEnc.Rows(0)("DE_TotPuntos") = totPuntos * -1

          Formapago_Book2.Save()

        Else
          MessageBox.Show("Aviso: No se pudo conectar con DE, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


      Catch ex As Exception
        MessageBox.Show("Perform_DE_CancelaConsumoPuntos: " & ex.Message)
      End Try
    End Function

#End Region

#Region "Perform_DE_CalculoPuntosManual"
    ''' <summary>
    ''' No return type is declared, so the function returns Object: True after the dialog closes, or
    ''' Nothing after an exception.
    ''' </summary>
    Private Function Perform_DE_CalculoPuntosManual()
      Try
        Dim frm As New frmDE_CalculoPuntosXMLManual()
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Perform_DE_CalculoPuntosManual: " & ex.Message)
      End Try
    End Function


#End Region


#Region "Perform_DE_AYBCredito()"
    ''' <summary>
    ''' Every call sends the same literal card, point of sale, reference and amount, using
    ''' CONN_STRING_BOOK rather than the DE connection string, and reports success only when the
    ''' result is 1.
    ''' </summary>
    Private Function Perform_DE_AYBCredito() As Boolean

      Try

        Dim cargAyB As New CLS_CargaAybChequeBAL() With {.ConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.CONN_STRING_BOOK}
        Dim res As Integer = cargAyB.AbonarCheque("7519359713648045", "REST99", 99, 750.5)

        If res = 1 Then
          MessageBox.Show("Re-Apertura de Cheque registrado correctamente.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
          MessageBox.Show("No se pudo registrar la Re-Apertura de Cheque, favor de verificar.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If


      Catch ex As Exception
        MessageBox.Show("Execute_DE_AYBCreditoPru: " & ex.Message)
      End Try

    End Function

#End Region

#Region "Reinicia Saldos"
    ''' <summary>
    ''' Opens the all-cards form modally and returns True once it closes.
    ''' </summary>
    Private Function Perform_DE_ReiniciaSaldos() As Boolean
      Try

        Dim frm As New frmDE_TodasTarjetas
        frm.ShowDialog()

        Return True

      Catch ex As Exception
        MessageBox.Show("Perform_DE_ReiniciaSaldos: " & ex.Message)
      End Try
    End Function
#End Region


  End Class
End Namespace
