Imports LORVAVEX.MINETRA.Satelites.DineroElectronico
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.Classes
Imports LORVAVEX.PROCNASA.DataAccess
Imports Xunit

''' <summary>Options AB (configure the electronic-money database) and AA (deposit to a card).</summary>
<Collection("Sql")>
Public Class CardDatabaseTests
    Private ReadOnly Sql As SqlServerFixture
    ''' <summary>
    ''' The field is filled by Configure, and the lambdas built by Connection read it only when they
    ''' run. Configure therefore has to assign it before it creates any Robot that uses those
    ''' lambdas.
    ''' </summary>
    Private CardDatabase As String

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
    End Sub

    ''' <summary>
    ''' Returns one form action: it fills in server, database and login, then validates with the
    ''' given password. Because the password is a parameter, Configure can queue a failing attempt
    ''' and a passing one against the same form.
    ''' </summary>
    Private Function Connection(password As String) As Action(Of Form)
        Return Sub(f)
                   Robot.Type(f, "ServerNameTextEdit", Sql.Address)
                   Robot.Type(f, "BddTextEdit", CardDatabase)
                   Robot.Type(f, "UserTextEdit", SqlServerFixture.Login)
                   Robot.Type(f, "PasswTextEdit", password)
                   Robot.Click(f, "ValidarConexionSimpleButton")
               End Sub
    End Function

    ''' <summary>Configures the bank (merchant num_doc 3, not the third listed) and deposits.</summary>
    Private Sub Configure()
        ' The system database starts without the module installed, so the AB option's first
        ' message is the one about the missing configuration book.
        NewSystem(Sql, installed:=False)
        ' The name of the freshly created card database is kept for the Connection actions and for
        ' Movimientos.
        CardDatabase = NewCardDatabase(Sql)
        ' The three actions line up with the expected messages. The wrong password "mala" produces
        ' the connection error, the real password produces "Conexión correcta.", and the last
        ' action saves the bank and movement type.
        Using r As New Robot(Connection("mala"), Connection(SqlServerFixture.Password),
                             Sub(f)
                                 ' The later tests compare 3 with SelectedValue, with
                                 ' BancoCajaDeposito and with IdBancoDeposito. So this argument
                                 ' has to match the stored bank value.
                                 Robot.Choose(f, "ComboBox_BancoDeposito", 3)
                                 ' "D" is later read back as the saved TipoMovimiento.
                                 Robot.Choose(f, "ComboBox_TipoMvto", "D")
                                 Robot.Click(f, "SaveSimpleButton")
                             End Sub)
            Dim option_ As New CLS_OptionMenu("AB")
            option_.PerformOption()
            ' Exactly four dialogs are expected. Any extra or missing message breaks every test
            ' that starts with Configure.
            Assert.Equal(4, r.Messages.Count)
            Assert.StartsWith("No existe book de Configuración", r.Messages(0))
            Assert.Equal("No se puede establecer la conexión a la base de datos.", r.Messages(1))
            Assert.Equal("Conexión correcta.", r.Messages(2))
            Assert.Equal("Información grabada correctamente.", r.Messages(3))
        End Using
    End Sub

    ''' <summary>
    ''' Queries the card database, not the system database, so it sees only the movements written by
    ''' the deposit option.
    ''' </summary>
    Private Function Movimientos() As DataTable
        Return SqlHelper.ExecuteDatatable("SELECT idCuenta, Deposito, IdBancoDeposito, usuario FROM eMovimiento", Sql.ConnectionString(CardDatabase))
    End Function

    <Fact>
    Public Sub ConfigurationIsSavedAndShownAgain()
        Configure()
        Dim shown As Object = Nothing
        ' This run only reads the form. The action captures the combo's selected value, which
        ' shows that reopening AB loads the saved bank.
        Using r As New Robot(Sub(f) shown = CType(Robot.Find(f, "ComboBox_BancoDeposito"), ComboBox).SelectedValue)
            Dim option_ As New CLS_OptionMenu("AB")
            option_.PerformOption()
        End Using
        Assert.Equal(3, CInt(shown))
        ' Reads the stored configuration back, independently of the form.
        Dim saved = CLS_ConfigDineroElectronicoDAL.GetEntityObject()
        Assert.Equal(CardDatabase, saved.BddName)
        Assert.Equal("D", saved.TipoMovimiento)
        Assert.Equal(3, saved.BancoCajaDeposito)

        ' The configuration already exists, so one connection action is enough before the bank is
        ' changed from 3 to 1 and saved again.
        Using r As New Robot(Connection(SqlServerFixture.Password),
                             Sub(f)
                                 Robot.Choose(f, "ComboBox_BancoDeposito", 1)
                                 Robot.Click(f, "SaveSimpleButton")
                             End Sub)
            Dim option_ As New CLS_OptionMenu("AB")
            option_.PerformOption()
            Assert.Equal("Información grabada correctamente.", r.Messages.Last())
        End Using
        ' The second save replaces the bank value.
        Assert.Equal(1, CLS_ConfigDineroElectronicoDAL.GetEntityObject().BancoCajaDeposito)
        ' The configuration book's header table still holds one row after two saves, so saving
        ' again updates the row rather than adding one.
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM " & LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.Functions.GetHeaderTableName(CLS_ConfigDineroElectronicoDAL.BookName))))
    End Sub

    <Fact>
    Public Sub DepositWritesOneMovementForTheCardAndAdvancesTheFolio()
        Configure()
        ' On a machine with a decimal comma the amount still reaches the database as 150.5.
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        ' es-ES formats decimals with a comma, which exercises how the amount is converted before
        ' it reaches SQL.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("es-ES")
        ' The Finally block puts the thread's culture back even if an assertion fails, so later
        ' code on the same thread keeps its culture.
        Try
            Using r As New Robot(Sub(f)
                                     Robot.Type(f, "NumTarjetaTextEdit", "7519359713648046")
                                     CType(Robot.Find(f, "SpinEdit1"), NumericUpDown).Value = 150.5D
                                     Robot.Click(f, "SaveSimpleButton")
                                 End Sub)
                Dim option_ As New CLS_OptionMenu("AA")
                option_.PerformOption()
                ' Two dialogs are expected: the confirmation question, answered by the Robot's
                ' default, and the success message.
                Assert.Equal(2, r.Messages.Count)
                Assert.StartsWith("Esta usted seguro de aplicar el movimiento", r.Messages(0))
                Assert.Equal("Movimiento aplicado con éxito.", r.Messages(1))
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
        Dim rows = Movimientos()
        Assert.Equal(1, rows.Rows.Count)
        ' The typed card number is stored in the card database as account 102.
        Assert.Equal(102, CInt(rows.Rows(0)("idCuenta")))
        Assert.Equal(150.5D, CDec(rows.Rows(0)("Deposito")))
        ' The bank chosen in Configure, 3, is copied onto the movement.
        Assert.Equal(3, CInt(rows.Rows(0)("IdBancoDeposito")))
        ' FOL_ACT in dbCONF_BLOQ holds the current folio for eMovimiento. After one deposit on a
        ' fresh database it is 1.
        Assert.Equal(1, CInt(SqlHelper.ExecuteScalar("SELECT FOL_ACT FROM dbCONF_BLOQ WHERE des_bloq = 'eMovimiento'", Sql.ConnectionString(CardDatabase))))
    End Sub

    <Fact>
    Public Sub UnknownCardZeroAmountAndCancelWriteNothing()
        Configure()
        ' Builds one deposit attempt per call, so the three cases can be queued in order on a
        ' single Robot.
        Dim deposit = Function(card As String, amount As Decimal) As Action(Of Form)
                          Return Sub(f)
                                     Robot.Type(f, "NumTarjetaTextEdit", card)
                                     CType(Robot.Find(f, "SpinEdit1"), NumericUpDown).Value = amount
                                     Robot.Click(f, "SaveSimpleButton")
                                 End Sub
                      End Function
        ' The attempts are an unknown card, a zero amount and a valid deposit. The answers are
        ' given in the same order, so Cancel falls on the third dialog, the confirmation that
        ' appears as the unasserted Messages(2).
        Using r = New Robot(deposit("1111222233334444", 10), deposit("7519359713648045", 0), deposit("7519359713648045", 10)).Answering(DialogResult.OK, DialogResult.OK, DialogResult.Cancel)
            Dim option_ As New CLS_OptionMenu("AA")
            option_.PerformOption()
            Assert.Equal(4, r.Messages.Count)
            Assert.StartsWith("El número de Tarjeta no existe.", r.Messages(0))
            Assert.StartsWith("La cantidad debe ser mayor a CERO.", r.Messages(1))
            Assert.StartsWith("Movimiento cancelado.", r.Messages(3))
        End Using
        ' None of the three attempts writes a movement row.
        Assert.Equal(0, Movimientos().Rows.Count)
    End Sub
End Class
