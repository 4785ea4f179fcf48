Imports System.IO
Imports System.IO.Pipes
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports Xunit

<Collection("Sql")>
Public Class CheckTests
    Private ReadOnly Sql As SqlServerFixture

    Public Sub New(sql As SqlServerFixture)
        Me.Sql = sql
    End Sub

    ''' <summary>
    ''' Builds a single string holding each user table's row count plus the total object count.
    ''' Comparing two such strings detects any table or object that a later step adds or changes.
    ''' </summary>
    Private Function Counts() As String
        Dim tables = SqlHelper.ExecuteDatatable("SELECT name FROM sysobjects WHERE xtype = 'U' ORDER BY name", LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        ' Table names are wrapped in brackets so that any name is usable in the COUNT query.
        Return String.Join(" ", tables.Rows.Cast(Of DataRow).Select(Function(r) r(0) & "=" & Scalar("SELECT COUNT(*) FROM [" & r(0).ToString & "]").ToString)) &
               " objects=" & Scalar("SELECT COUNT(*) FROM sysobjects").ToString
    End Function

    <Fact>
    Public Sub CheckOptionAsksFirstAndAnsweredNoWritesNothing()
        ' With the module not installed, the database starts with no objects. The zero count
        ' afterwards shows that answering No creates nothing at all.
        NewSystem(Sql, installed:=False)
        ' The one queued answer, No, goes to the opening question, which is the only message
        ' shown.
        Dim r = New Robot().Answering(DialogResult.No).Run("CHK")
        Assert.Single(r.Messages)
        Assert.StartsWith("Se verificará la estructura de las tablas", r.Messages(0))
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM sysobjects")))
    End Sub

    <Fact>
    Public Sub CheckOptionAnsweredYesInstallsTheModule()
        NewSystem(Sql, installed:=False)
        ' No answers are queued, so the Robot's default lets the check go ahead to its closing
        ' message.
        Dim r = New Robot().Run("CHK")
        Assert.Equal("Proceso de verificación terminado correctamente.", r.Messages.Last())
        Assert.True(New CLS_Book().ChkifBookExists("eClient"))
    End Sub

    <Fact>
    Public Sub CheckInstallsTheModuleOnceAndReportsItsProgress()
        NewSystem(Sql, installed:=False)
        ' Calls the business class directly so the progress events can be recorded without any
        ' form.
        Dim check As New CLS_ChkDE_BAL()
        Dim progress As New List(Of Integer)
        AddHandler check.ProgressPercent, Sub(p) progress.Add(p)
        check.ExecuteAssemblyBookStructure()

        Dim books As New CLS_Book
        For Each name In {"eClient", "TarjetasDineroElectr", "PuntosDeVenta", "Ticket", "ePoliza", "DE_Ventas", "DE_UsoPuntos", "DE_RegimenFiscal", "DE_UsoCFDI"}
            Assert.True(books.ChkifBookExists(name), name)
        Next
        ' The names cover a trigger, stored procedures and a function; each one is checked through
        ' StoreProcedureExists.
        For Each name In {"tr_altaSocio", "SP_AltaSocio", "sp_CargoCreditoSocio", "usp_CARGOSOCIO", "usp_CREDITOSOCIO", "fnt_SALDO_DineroElectronico", "CargoSocio", "CreditoSocio"}
            Assert.True(SqlHelper.StoreProcedureExists(name), name)
        Next
        ' The DE_UsoCFDI catalogue is seeded with 24 rows.
        Assert.Equal(24, CInt(Scalar("SELECT COUNT(*) FROM " & books.GetBook("DE_UsoCFDI").HeaderTableName)))
        Assert.True(New CLS_ReportBAL().GetId("API_GetSaldo") > 0)
        Assert.True(New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet().GetSubSetConfiguration("REWORDS").Id > 0)
        Assert.Equal(100, progress.Last())
        ' One progress event is raised for each row of ProgressTable, and the last event reports
        ' 100.
        Assert.Equal(check.ProgressTable.Rows.Count, progress.Count)

        ' A second check on a fresh instance has to leave every table's row count and the object
        ' count unchanged.
        Dim before = Counts()
        Dim again As New CLS_ChkDE_BAL()
        again.ExecuteAssemblyBookStructure()
        Assert.Equal(before, Counts())
    End Sub

    <Fact>
    Public Sub TheTicketSubsetIsNotCreatedWithoutItsReport()
        NewSystem(Sql, installed:=False)
        ' In a system where the module is not installed, SUBSET_TICKET returns Nothing because the
        ' report it needs is absent.
        Assert.Null(New LORVAVEX.MINETRA.Satelites.DineroElectronico.BusinessLayer.CLS_SUBSETSBAL().SUBSET_TICKET())
    End Sub

    ''' <summary>The program's own App.config names 127.0.0.1,14330, where no SQL Server listens while the tests run.</summary>
    <Fact>
    Public Sub UnattendedCheckThatFailsEndsWithAnErrorCode()
        ' The pipe server takes the name that CLS_OptionMenu.Server gives. The child process
        ' connects to it, and the connection proves the unattended run got under way.
        Using pipe As New NamedPipeServerStream(LORVAVEX.MINETRA.Satelites.DineroElectronico.Classes.CLS_OptionMenu.Server)
            Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DineroElectronico.exe")
            ' Runs the program under mono with CHKAUTO. The path is quoted so a base directory
            ' containing spaces still arrives as one argument.
            Using check = Process.Start(New ProcessStartInfo("mono", """" & exe & """ CHKAUTO") With {.UseShellExecute = False})
                ' Each wait is capped at 60 seconds, so a hung child fails the test instead of
                ' blocking it.
                Assert.True(pipe.WaitForConnectionAsync().Wait(60000))
                Assert.True(check.WaitForExit(60000))
                ' Exit code 1 is how the unattended check reports that it failed.
                Assert.Equal(1, check.ExitCode)
            End Using
        End Using
    End Sub
End Class
