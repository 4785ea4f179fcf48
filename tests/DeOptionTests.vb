Imports System.IO
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Classes
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Utilities
Imports LORVAVEX.MINETRA.Satelites.Facturak
Imports Xunit

''' <summary>The card holders' options, on an installed module with the sample data.</summary>
<Collection("Sql")>
Public Class DeOptionTests
    Private ReadOnly Sql As SqlServerFixture
    ''' <summary>
    ''' Ana's card has a holder and a starting balance of 1000 in the sample data, as every balance
    ''' assertion below assumes.
    ''' </summary>
    Private Const Ana As String = "7519359713648045"
    ''' <summary>
    ''' This card sits in the pool with no holder assigned.
    ''' </summary>
    Private Const Free As String = "7519359713648046"

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
        ' Runs in the constructor, so each test gets a fresh installed system with the sample
        ' data.
        NewSystem(sql)
    End Sub

    Private Shared Function Run(key As String, r As Robot, ParamArray parameters As String()) As Robot
        Return r.Run(key, parameters)
    End Function

    ''' <summary>
    ''' Returns the balance as a Double, which the tests compare with whole-number and decimal
    ''' literals.
    ''' </summary>
    Private Shared Function Balance(card As String) As Double
        Return New CLS_ConsultaSaldoDEbal().ConsultaSaldo(card)
    End Function

    ''' <summary>
    ''' Counts only policy rows whose num_doc is above zero, so tests can compare the count before
    ''' and after an option.
    ''' </summary>
    Private Shared Function Polizas() As Integer
        Return CInt(Scalar("SELECT COUNT(*) FROM ePoliza WHERE num_doc > 0"))
    End Function

    <Fact>
    Public Sub AltaRegistersTheHolderOnAFreePoolCard()
        Dim r = Run("DE_ALTA", New Robot(Sub(f)
                                             Robot.Type(f, "TarjetaDEClienteTextEdit", Free)
                                             Robot.Type(f, "NombreClienteTextBox1", "Beto Ruiz")
                                             Robot.Type(f, "RFCclienteTextBox2", "RUBE800101BBB")
                                             Robot.Type(f, "emailClienteTextBox3", "beto@example.com")
                                             Robot.Click(f, "btnGuardar")
                                         End Sub))
        Assert.Equal({"Cliente dado de Alta correctamente.", "El Cliente recibirá un eMail con sus datos de Dinero Electrónico."}, r.Messages)
        Dim consulta As New CLS_ConsultaSaldoDEbal
        ' After registration the card is no longer counted as free.
        Assert.False(consulta.TarjetaDE_ExisteSinAsignar(Free))
        Assert.True(consulta.UserEmail_ExisteRegistrado("beto@example.com"))
        Assert.Equal("Beto Ruiz", consulta.NombreClienteTarjeta(Free))
        ' The holder's accounting key is the card number itself.
        Assert.Equal(Free, consulta.GetCveCtaContableCliente(Free))
    End Sub

    <Fact>
    Public Sub AltaRefusesAnAssignedCardARegisteredEmailAndAnEmptyField()
        Dim fill = Function(card As String, name As String, email As String) As Action(Of Form)
                       Return Sub(f)
                                  Robot.Type(f, "TarjetaDEClienteTextEdit", card)
                                  Robot.Type(f, "NombreClienteTextBox1", name)
                                  Robot.Type(f, "RFCclienteTextBox2", "XAXX010101000")
                                  Robot.Type(f, "emailClienteTextBox3", email)
                                  Robot.Click(f, "btnGuardar")
                              End Sub
                   End Function
        Dim clients = Scalar("SELECT COUNT(*) FROM eClient")
        ' Each of the four attempts breaks one rule: a card that is already assigned, an email
        ' already registered, a name that is only a space, and an empty card. The messages appear
        ' in that order.
        Dim r = Run("DE_ALTA", New Robot(fill(Ana, "Otro", "otro@example.com"), fill(Free, "Otro", "ana@example.com"), fill(Free, " ", "otro@example.com"), fill("", "Otro", "otro@example.com")))
        Assert.Equal({"Tarjeta de Dinero Electrónico no existe en el Pool de Tarjetas o ya fué asignada.",
                      "Correo Electrónico del Cliente ya existe en la Base de Datos de Dinero Electrónico.",
                      "Todos los campos deben estar llenos, favor de verificar.",
                      "Favor de ingresar un número de Tarjeta de Dinero Electrónico."}, r.Messages)
        ' None of the refused attempts adds a client row.
        Assert.Equal(clients, Scalar("SELECT COUNT(*) FROM eClient"))
    End Sub

    Private Shared Function Consumo(card As String, pos As String, reference As String, amount As String) As Action(Of Form)
        Return Sub(f)
                   Robot.Type(f, "TarjetaDEClienteTextEdit", card)
                   Robot.Choose(f, "PuntoDeVentaComboBox", pos)
                   Robot.Type(f, "NumReferenciaTextBox2", reference)
                   Robot.Type(f, "MontoConsumoTextBox3", amount)
                   Robot.Click(f, "btnGuardar")
               End Sub
    End Function

    <Fact>
    Public Sub ChargeWritesTheTwoPolicyRowsAndLowersTheBalance()
        ' Charges 300 against the starting 1000, leaving 700.
        Dim r = Run("DE_AYBCargo", New Robot(Consumo(Ana, "REST99", "12", "300")))
        Assert.Equal({"Cargo del Consumo registrado correctamente."}, r.Messages)
        Assert.Equal(700, Balance(Ana))
        ' Only rows with reference 12 and num_doc above zero are read, ordered so the card's debit
        ' comes before the other account's credit.
        Dim rows = LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteDatatable("SELECT CveCtaContable, Cargo, Credito, FolioPoliza, ReferenciaMovto FROM ePoliza WHERE NumReferencia = 12 AND num_doc > 0 ORDER BY num_doc", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(Ana, rows.Rows(0)("CveCtaContable"))
        Assert.Equal(300D, CDec(rows.Rows(0)("Cargo")))
        Assert.Equal("4010000001", rows.Rows(1)("CveCtaContable"))
        Assert.Equal(300D, CDec(rows.Rows(1)("Credito")))
        ' Both rows share one policy folio, so the debit and credit belong to the same entry.
        Assert.Equal(rows.Rows(0)("FolioPoliza"), rows.Rows(1)("FolioPoliza"))
        Assert.Equal("CONSUMO PUNTO DE VENTA =REST99 #ReferConsumo=12", rows.Rows(0)("ReferenciaMovto"))
    End Sub

    <Fact>
    Public Sub ChargeAboveTheBalanceOrWithoutHolderIsRefused()
        Dim before = Polizas()
        ' 1000.01 is one cent above Ana's balance. The Free card has no holder and gets the same
        ' insufficient-balance message.
        Dim r = Run("DE_AYBCargo", New Robot(Consumo(Ana, "REST99", "13", "1000.01"), Consumo(Free, "REST99", "14", "10")))
        Assert.Equal({"Saldo de Dinero Electrónico Insuficiente.", "Saldo de Dinero Electrónico Insuficiente."}, r.Messages)
        Assert.Equal(before, Polizas())
    End Sub

    <Fact>
    Public Sub CreditRaisesTheBalance()
        ' Crediting 250 onto 1000 gives 1250.
        Dim r = Run("DE_CreditoSALDO", New Robot(Sub(f)
                                                    Robot.Type(f, "TarjetaDEClienteTextEdit", Ana)
                                                    Robot.Choose(f, "PuntoDeVentaComboBox", "BAR01")
                                                    Robot.Type(f, "NumReferenciaTextBox", "5")
                                                    Robot.Type(f, "MontoCreditoTextBox", "250")
                                                    Robot.Click(f, "btnGuardar")
                                                End Sub))
        Assert.Equal({"Crédito registrado correctamente."}, r.Messages)
        Assert.Equal(1250, Balance(Ana))
    End Sub

    <Fact>
    Public Sub BalanceAndMovementsOfACard()
        Dim holder As String = Nothing, shown As String = Nothing, movements As DataTable = Nothing
        ' The first action uses card "1111", which produces the only error message. The second
        ' action queries Ana's card and captures the holder's name, the balance text and the
        ' grid's table.
        Dim r = Run("DE_MVTOS", New Robot(Sub(f)
                                              Robot.Type(f, "TarjetaDEClienteTextEdit", "1111")
                                              Robot.Click(f, "btnConsultar")
                                          End Sub,
                                          Sub(f)
                                              Robot.Type(f, "TarjetaDEClienteTextEdit", Ana)
                                              Robot.Click(f, "btnConsultar")
                                              holder = CType(Robot.Find(f, "NombreClienteTextBox"), Control).Text
                                              shown = CType(Robot.Find(f, "SaldoTextBox"), Control).Text
                                              movements = CType(CType(Robot.Find(f, "MovimientosDataGridView"), DataGridView).DataSource, DataTable)
                                          End Sub))
        Assert.Equal({"La Tarjeta 1111 no existe o no tiene cliente asignado."}, r.Messages)
        Assert.Equal("Ana Pérez", holder)
        ' The balance text is compared using the current culture's N2 format, so the assertion
        ' holds under any culture.
        Assert.Equal(1000.ToString("N2"), shown)
        Assert.Equal(1, movements.Rows.Count)
        Assert.Equal(1000.0, CDbl(movements.Rows(0)("SaldoFinal")))
    End Sub

    <Fact>
    Public Sub ReopeningACheckCreditsTheTestCard()
        ' This option shows no form. The expected balance of 1750.5 means the reopened check
        ' credits 750.5 onto 1000.
        Dim r = Run("DE_AYBCredito", New Robot())
        Assert.Equal({"Re-Apertura de Cheque registrado correctamente."}, r.Messages)
        Assert.Equal(1750.5, Balance(Ana))
    End Sub

    <Fact>
    Public Sub MonthEndResetSetsEveryBalanceToZero()
        ' Raises Ana's balance to 1020 before the reset.
        Run("DE_CreditoSALDO", New Robot(Sub(f)
                                             Robot.Type(f, "TarjetaDEClienteTextEdit", Ana)
                                             Robot.Choose(f, "PuntoDeVentaComboBox", "BAR01")
                                             Robot.Type(f, "NumReferenciaTextBox", "6")
                                             Robot.Type(f, "MontoCreditoTextBox", "20")
                                             Robot.Click(f, "btnGuardar")
                                         End Sub))
        Dim r = Run("DE_ReiniciaSaldos", New Robot(Sub(f) Robot.Click(f, "btnReiniciar")))
        ' The confirmation counts one card with a balance.
        Assert.Equal({"¿Confirma reiniciar el saldo de 1 tarjetas?", "Saldos reiniciados correctamente."}, r.Messages)
        Assert.Equal(0, Balance(Ana))
        ' The reset posts the whole 1020 as a credit to account 4440000001.
        Assert.Equal(1020D, CDec(Scalar("SELECT Credito FROM ePoliza WHERE CveCtaContable = '4440000001' AND num_doc > 0")))
    End Sub

    ''' <summary>
    ''' Writes the invoice as XML into FacturasXML under the base directory. The file is named
    ''' XMLfactura plus the reference, which is the name the tests pass as a parameter.
    ''' </summary>
    Private Shared Sub WriteInvoice(reference As Long, card As String, total As Decimal)
        Dim folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "FacturasXML")
        Directory.CreateDirectory(folder)
        Dim invoice As New CLS_ComprobanteInfo With {.PuntoVenta = "REST99", .NumReferencia = reference, .FhaEmision = Now, .NumHabt = "101", .NombreHuesp = "Ana Pérez",
            .FhaEntrada = Now.AddDays(-2), .FhaSalida = Now, .TarjetaDE = card, .totSinImpuestos = total, .totImporte = total}
        File.WriteAllText(Path.Combine(folder, "XMLfactura" & reference & ".xml"), SerializeConprobante(invoice))
    End Sub

    <Fact>
    Public Sub PointsAreAwardedOnceForAnInvoice()
        ' A 500 invoice earns 50 points, taking the balance from 1000 to 1050.
        WriteInvoice(77, Ana, 500)
        Dim r = Run("DE_CalculoPuntos", New Robot(Sub(f) Robot.Click(f, "btnGuardar")), "XMLfactura77.xml")
        Assert.Equal({"Se otorgaron " & 50.ToString("N2") & " puntos a la Tarjeta " & Ana & "."}, r.Messages)
        Assert.Equal(1050, Balance(Ana))
        ' Asking for points again on the same invoice is refused, and the balance stays at 1050.
        r = Run("DE_CalculoPuntosManual", New Robot(Sub(f)
                                                        Robot.Type(f, "TarjetaDEClienteTextEdit", Ana)
                                                        Robot.Type(f, "NumFacturaTextBox1", "77")
                                                        Robot.Click(f, "btnConsultar")
                                                    End Sub))
        Assert.Equal({"La Factura Num.[77], ya otorgó Puntos, favor de verificar."}, r.Messages)
        Assert.Equal(1050, Balance(Ana))
    End Sub

    <Fact>
    Public Sub ManualPointsOpenThePointsFormForTheTypedCard()
        ' The invoice carries no card. The first action types Ana's card and the second confirms
        ' on the points form: 30 points for a 300 invoice.
        WriteInvoice(78, "", 300)
        Dim r = Run("DE_CalculoPuntosManual", New Robot(Sub(f)
                                                            Robot.Type(f, "TarjetaDEClienteTextEdit", Ana)
                                                            Robot.Type(f, "NumFacturaTextBox1", "78")
                                                            Robot.Click(f, "btnConsultar")
                                                        End Sub,
                                                        Sub(f) Robot.Click(f, "btnGuardar")))
        Assert.Equal({"Se otorgaron " & 30.ToString("N2") & " puntos a la Tarjeta " & Ana & "."}, r.Messages)
        Assert.Equal(1030, Balance(Ana))
    End Sub

    <Fact>
    Public Sub AMissingInvoiceFileIsReported()
        ' Two messages are expected, but only the first is checked. The balance stays at 1000.
        Dim r = Run("DE_CalculoPuntos", New Robot(Sub(f) Robot.Click(f, "btnGuardar")), "XMLfactura999.xml")
        Assert.Equal(2, r.Messages.Count)
        Assert.StartsWith("No se pudo leer el archivo XML [XMLfactura999.xml]", r.Messages(0))
        Assert.Equal(1000, Balance(Ana))
    End Sub

    <Fact>
    Public Sub PointsPaymentIsChargedAndItsCancellationCreditsThemBack()
        WriteInvoice(80, Ana, 200)
        ' Spending 200 points creates usage document 1 and lowers the balance to 800.
        Dim r = Run("DE_ConsumoPuntos", New Robot(Sub(f) Robot.Click(f, "btnGuardar")), "XMLfactura80.xml")
        Assert.Equal({"Consumo de " & 200.ToString("N2") & " puntos registrado. Documento: 1"}, r.Messages)
        Assert.Equal(800, Balance(Ana))

        ' The parameters are the document number and the points to cancel. The cancellation
        ' returns the balance to 1000 without showing any message.
        r = Run("DE_CancelaConsumoPuntos", New Robot(), "1", "200")
        Assert.Empty(r.Messages)
        Assert.Equal(1000, Balance(Ana))
        Dim book = New CLS_Book().GetBook("DE_UsoPuntos")
        Dim copy As New CLS_Book_Document(book)
        ' The cancellation is stored as document 2, with -200 points and marked as processed.
        copy.SetNumDocto(2)
        Assert.Equal(-200D, CDec(copy.dtEnc.Rows(0)("DE_TotPuntos")))
        Assert.True(CBool(copy.dtEnc.Rows(0)("Procesado")))
    End Sub

    <Fact>
    Public Sub OutsideTheProcessingPeriodNothingIsPostedNorKept()
        WriteInvoice(82, Ana, 200)
        Run("DE_ConsumoPuntos", New Robot(Sub(f) Robot.Click(f, "btnGuardar")), "XMLfactura82.xml")
        ' Moves the processing month to next month. For example, 5 becomes 6, and 12 wraps to 1
        ' through Mod 12.
        LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery("UPDATE CLS_ProjectVariableInfo SET NumeroValue = " & (Now.Month Mod 12 + 1) & " WHERE Name = 'MesProceso'", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        Dim before = Polizas()
        ' Outside the processing month the charge is refused and no policy rows are written.
        Dim r = Run("DE_AYBCargo", New Robot(Consumo(Ana, "REST99", "15", "10")))
        Assert.Equal({"No se pudo registrar el Cargo del Consumo, favor de verificar."}, r.Messages)
        r = Run("DE_CancelaConsumoPuntos", New Robot(), "1", "200")
        Assert.Equal("Aviso: No se pudo conectar con DE, favor de verificar.", r.Messages.Last())
        Assert.Equal(before, Polizas())
        ' The balance stays at the 800 left by the earlier consumption, because the cancellation
        ' was not applied.
        Assert.Equal(800, Balance(Ana))
        ' No cancellation document is kept: the last document number is still the consumption's 1.
        Assert.Equal(1, New CLS_Book().GetLastAssignedDocumentNumber("DE_UsoPuntos"))
    End Sub

    <Fact>
    Public Sub PointsPaymentAboveTheBalanceIsRefused()
        ' A 1500 points payment exceeds the 1000 balance and is refused.
        WriteInvoice(81, Ana, 1500)
        Dim r = Run("DE_ConsumoPuntos", New Robot(Sub(f) Robot.Click(f, "btnGuardar")), "XMLfactura81.xml")
        Assert.Equal({"Saldo de Dinero Electrónico Insuficiente."}, r.Messages)
        Assert.Equal(1000, Balance(Ana))
    End Sub

    <Fact>
    Public Sub KeysWithoutTheirParametersAndUnknownKeysAreReported()
        ' Only one of the two required parameters is given, so the option reports what it
        ' expected.
        Dim r = Run("DE_CancelaConsumoPuntos", New Robot(), "1")
        Assert.Equal({"No recibí parámetros [idNumDoc|puntosAcancelar]."}, r.Messages)
        r = Run("DE_XYZ", New Robot())
        Assert.Equal({"DineroElectrónico.EXE Opción seleccionada no existe."}, r.Messages)
        ' An empty key shows no message at all.
        r = Run("", New Robot())
        Assert.Empty(r.Messages)
    End Sub
End Class
