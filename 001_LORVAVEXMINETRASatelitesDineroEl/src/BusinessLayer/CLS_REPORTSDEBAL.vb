' Registers a fixed set of SQL-backed report definitions, with their parameter prompts, through
' CLS_ReportBAL so that other parts of the program can later run them by name. CreateReports calls
' every builder in turn. Each builder looks up its report by name and starts a new CLS_ReportInfo
' when none with a positive Id comes back. It then overwrites the name, description, type and SQL
' text, and builds a list of CLS_ReportQuestionInfo whose FilterName values match the @ parameters
' in that SQL. It saves only when ActualizarPorChk is True. Several queries take their table name
' at run time from CLS_Book.GetBook(key).HeaderTableName, and two builders also store a .rpt
' layout from the project resources as a file attachment keyed by "dbCONF_REPORTES" and the report
' id.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
    ''' <summary>
    ''' Holds no fields, so every builder is independent and the only shared state is what
    ''' CLS_ReportBAL, CLS_Book and CLS_FileAttach keep in storage.
    ''' </summary>
    Public Class CLS_REPORTSDEBAL

        ''' <summary>
        ''' Runs every report builder once and discards the ids they return. The calls do not depend
        ''' on one another's results, so the order only sets which definition is written first.
        ''' </summary>
        Public Sub CreateReports()

            ' The wait-form text is set only when a DevExpress splash form is already showing, so
            ' calling CreateReports without one open does not try to update a form that isn't
            ' there.
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando reportes...")
            End If

            ' Card and balance lookups, followed by the account-based movement, client-data and
            ' monthly-statement reports and the duplicate-card check.
            API_TarjetasDineroElectronico()
            API_GetSaldo()
            Movimientos()
            DatosUsuario()
            EstadoCuentaMensual()
            API_TarjetasDuplicadas()

            ' Variants keyed by the USRSOCIO user value instead of the accounting account number.
            MovimientosUsuario()
            EstadoCuentaMensualUsuario()
            DatosUSR()

            ' Ticket, charge/credit and available-card reports.
            API_TarjetasDisponiblesAsignadas()
            API_Ticket()
            API_TickeMovimiento()
            API_CargoyCredito()
            API_CargoyCreditoAplicados()
            API_TarjetasDisponibles()

        End Sub

        ''' <summary>
        ''' Public, unlike the other builders, so it can be called on its own; returns the stored
        ''' report id, or 0 when nothing was saved and the existing record had no positive Id.
        ''' </summary>
        Public Function MovimientosUsuario() As Integer
            Dim REP_ID As Integer = 0

            ' The batch first resolves the user to an accounting account in ECLIENT. If no row
            ' matches, it returns a single row holding the text 'USUARIO NO ENCONTRADO' instead of
            ' calling the movements stored procedure, so callers get one message row rather than
            ' an empty result.
            Dim sSql As String = "DECLARE @CVACTACONTABLE AS BIGINT
            IF EXISTS(SELECT * FROM ECLIENT WHERE USRSOCIO = @USRSOCIO)
            BEGIN
	            SELECT @CVACTACONTABLE = CVECTACONTABLE FROM ECLIENT WHERE USRSOCIO = @USRSOCIO

	            EXEC USP_RPT_MOVIMIENTOS @CVACTACONTABLE
            END
            ELSE
            BEGIN
	            SELECT 'USUARIO NO ENCONTRADO'
            END
            "

            Dim repBAL As New CLS_ReportBAL()
            ' The lookup name must stay identical to the Name assigned below, otherwise each run
            ' would miss the existing record and create a new one.
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("MovimientosUsuario")

            ' A missing record, or one whose Id is zero or negative, is treated as new, and its
            ' fields are filled from scratch below.
            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            ' Name, description, type and SQL are overwritten on every run, so edits made to a
            ' stored definition are replaced by these values whenever it is saved again.
            repBOINF.Name = "MovimientosUsuario"
            repBOINF.Description = "Reporte de los movimientos de los usuarios"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            ' FilterName must match the @USRSOCIO parameter in the SQL text. Obligatorio marks the
            ' prompt as required before the report can run.
            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@USRSOCIO",
                .FilterPrompt = "USUARIO",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            ' Save runs only when ActualizarPorChk is True. If the looked-up record already had a
            ' positive Id, that Id replaces whatever Save returned. If Save does not set Id on the
            ' object, the value Save returned is what comes back.
            If repBOINF.ActualizarPorChk Then REP_ID = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then REP_ID = repBOINF.Id

            Return REP_ID

        End Function


        ''' <summary>
        ''' Same user-based lookup as MovimientosUsuario, but it calls the monthly statement
        ''' procedure and also stores the EDO_MENSUAL.rpt layout alongside the definition.
        ''' </summary>
        Private Function EstadoCuentaMensualUsuario() As Integer
            Dim rep_id As Integer = 0
            ' There is no existence check here. When no ECLIENT row has the given USRSOCIO, the
            ' variable stays NULL and the procedure is called with NULL.
            Dim sSql As String = "DECLARE @CVACTACONTABLE AS BIGINT
            SELECT @CVACTACONTABLE = CVECTACONTABLE FROM ECLIENT WHERE USRSOCIO = @USRSOCIO
            EXEC USP_RPT_ESTADOCUENTAMENSUAL @CVACTACONTABLE"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("EstadodeCuentaMensualUsuario")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "EstadodeCuentaMensualUsuario"
            repBOINF.Description = "Reporte de estado de cuenta mensual"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@USRSOCIO",
                .FilterPrompt = "USUARIO",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            ' The layout is attached only under the same ActualizarPorChk condition that controls
            ' saving the definition, so the report and its .rpt are refreshed together.
            If repBOINF.ActualizarPorChk Then
                ' The layout bytes come from the compiled project resources, so changing the
                ' layout means replacing that resource and rebuilding.
                Dim repData() As Byte = My.Resources.EDO_MENSUAL
                Dim faBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                ' Looks up any existing attachment for this report id under the "dbCONF_REPORTES"
                ' key, so a later run updates that attachment instead of adding another one.
                Dim faBOINF As CLS_FileAttachInfo = faBAL.GetFileAttach("dbCONF_REPORTES", rep_id, False)

                If faBOINF Is Nothing OrElse faBOINF.Id <= 0 Then
                    faBOINF = New CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = rep_id}
                End If

                ' Key fields are assigned again even for an existing attachment, which keeps it
                ' tied to the current rep_id. AttachDate is refreshed on every save.
                faBOINF.ProgramSec = "dbCONF_REPORTES"
                faBOINF.IdSec = rep_id
                faBOINF.AttachDate = DateTime.Now
                faBOINF.FileName = "EDO_MENSUAL.rpt"
                faBOINF.FileData = repData
                faBAL.Save(faBOINF)
            End If

            Return rep_id

        End Function


        ''' <summary>
        ''' Lists every client row whose card number is shared by more than one client document,
        ''' together with its electronic-money balance.
        ''' </summary>
        Private Function API_TarjetasDuplicadas() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "eclient"
            ' The client table name is read from the book registered under "eclient" instead of
            ' being written into the SQL.
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' The inner query counts documents per card, skipping NUM_DOC <= 0 and null or empty
            ' cards. For example, if card X appears on documents 5 and 9, the count is 2 and both
            ' rows are returned by the outer query. SALDO is the balance function's result with
            ' NULL turned into 0 and rounded to two decimals.
            Dim sSql As String = String.Format("SELECT NUM_DOC, CVECTACONTABLE,TARJETA,RFC,NOMBRECOMERCIAL,EMAIL,TELEFONO, ROUND(ISNULL(DBO.FNT_SALDO_DINEROELECTRONICO(CVECTACONTABLE),0),2) AS SALDO  FROM {0}
            WHERE TARJETA IN(
            SELECT TARJETA FROM {1} 
            WHERE NUM_DOC > 0 AND ISNULL(TARJETA,'') <>''
            GROUP BY TARJETA
            HAVING COUNT(NUM_DOC) >1)", book, book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_TarjetasDuplicadas")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_TarjetasDuplicadas"
            repBOINF.Description = "Reporte de tarjetas duplicadas"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            ' The report takes no parameters, so Save receives an empty filter list.
            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Lists ECLIENT rows whose card also appears in the electronic-money card book with
        ''' CLIENTID = -1, meaning cards that are recorded there as unassigned yet are carried by a
        ''' client.
        ''' </summary>
        Private Function API_TarjetasDisponiblesAsignadas() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "TarjetasDineroElectr"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' Only ECLIENT is hard-coded. The card table comes from the "TarjetasDineroElectr"
            ' book, and rows with NUM_DOC <= 0 are excluded on both sides.
            Dim sSql As String = String.Format("SELECT NUM_DOC AS ID, TARJETA, NOMBRECOMERCIAL,EMAIL, TELEFONO, ROUND(ISNULL(DBO.FNT_SALDO_DINEROELECTRONICO(CVECTACONTABLE),0),2) AS SALDO 
            FROM ECLIENT 

            WHERE TARJETA IN (SELECT TARJETADINEROEL FROM {0} WHERE NUM_DOC > 0 AND  CLIENTID = -1 ) 

            AND NUM_DOC > 0", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_TarjetasDisponiblesAsignadas")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_TarjetasDisponiblesAsignadas"
            repBOINF.Description = "Reporte de tarjetas disponibles ya asignadas"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function


        ''' <summary>
        ''' Defines a report whose SQL runs the charge/credit stored procedure, so running this
        ''' report with its six prompts records a movement rather than only reading data.
        ''' </summary>
        Private Function API_CargoyCredito() As Integer

            Dim rep_id As Integer = 0

            ' Parameters are passed by position, so the procedure receives them in the order
            ' written here. The filter list below follows the same order.
            Dim sSql As String = "EXEC [SP_CARGOCREDITOSOCIO] @TARJETA, @PVENTA, @NUMREF, @CARGO, @CREDITO, @USUARIO"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_CargoyCredito")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_CargoyCredito"
            repBOINF.Description = "Reporte para el registro de cargos y creditos"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            ' All six prompts are required. The two amounts are typed NUMERO and the rest TEXTO.
            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@TARJETA",
                .FilterPrompt = "TARJETA DE",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }
            lstFiltros.Add(fil1)

            Dim fil2 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@PVENTA",
                .FilterPrompt = "HOTEL",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }
            lstFiltros.Add(fil2)

            Dim fil3 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@NUMREF",
                .FilterPrompt = "REFERENCIA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }
            lstFiltros.Add(fil3)

            ' Charge and credit are separate values. The running-balance reports in this class
            ' treat a movement as credit minus charge.
            Dim fil4 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@CARGO",
                .FilterPrompt = "CARGO",
                .FieldType = "NUMERO",
                .CompareOperator = "=",
                .Obligatorio = True
            }
            lstFiltros.Add(fil4)

            Dim fil5 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@CREDITO",
                .FilterPrompt = "CREDITO",
                .FieldType = "NUMERO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil5)

            Dim fil6 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@USUARIO",
                .FilterPrompt = "USUARIO",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil6)


            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function


        ''' <summary>
        ''' Returns the charge/credit records for a card whose reference ends with the given value,
        ''' so a caller can confirm what API_CargoyCredito applied.
        ''' </summary>
        Private Function API_CargoyCreditoAplicados() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "DE_CarYCred"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' The LIKE pattern has a leading wildcard only. For example, @NUMREF = '123' matches
            ' the reference 'HT-123' but not '1234'. The table comes from the "DE_CarYCred" book.
            Dim sSql As String = String.Format("SELECT * FROM {0} WHERE TARJETA = @TARJETA AND REFERENCIA LIKE '%'+@NUMREF", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_CargosYCreditosAplicados")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_CargosYCreditosAplicados"
            repBOINF.Description = "Reporte para el registro de cargos y creditos disponibles"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@TARJETA",
                .FilterPrompt = "TARJETA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            Dim fil2 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@NUMREF",
                .FilterPrompt = "REFERENCIA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil2)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function


        ''' <summary>
        ''' Builds a one-row balance report for a card. Its SQL text matches API_GetSaldo, but it is
        ''' stored under its own name.
        ''' </summary>
        Private Function API_TarjetasDisponibles() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "TarjetasDineroElectr"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' Card → CLIENTID → account and company name → balance. The final SELECT always
            ' returns one row: for an unknown card the first three columns are NULL and SALDO is
            ' 0. For example, credits totalling 500 and charges totalling 120 on the account give
            ' SALDO 380.
            Dim sSql As String = String.Format("DECLARE @CLIENID AS INTEGER
            DECLARE @CVECTACONTABLE AS NVARCHAR(50)
            DECLARE @RAZONSOCIAL AS NVARCHAR(300)
            DECLARE @SALDO AS FLOAT

            SELECT @CLIENID = CLIENTID FROM {0}
            WHERE NUM_DOC > 0
            AND TARJETADINEROEL = @TARJETA


            SELECT @CVECTACONTABLE = CVECTACONTABLE, @RAZONSOCIAL = RAZONSOCIAL FROM ECLIENT WHERE NUM_DOC = @CLIENID

            SELECT @SALDO =  (SUM(CREDITO) - SUM(CARGO))  FROM EPOLIZA
            WHERE CVECTACONTABLE = @CVECTACONTABLE  AND NUM_DOC > 0

            SELECT @CLIENID AS CLIENTID, 
            @CVECTACONTABLE AS CVECTACONTABLE,
            @RAZONSOCIAL AS RAZONSOCIAL,
            ISNULL(@SALDO,0) AS SALDO", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_TarjetasDisponibles")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_TarjetasDisponibles"
            repBOINF.Description = "Reporte de las tarjetas disponibles"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@TARJETA",
                .FilterPrompt = "TARJETA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Lists the ticket movements recorded for a card, newest first by FHA_ALTA.
        ''' </summary>
        Private Function API_TickeMovimiento() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "Ticket"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' The ticket table name comes from the "Ticket" book. The same book also feeds
            ' API_Ticket.
            Dim sSql As String = String.Format("SELECT USUARIOCARGO, HOTEL, REFERENCIA, NOTARJETA, CARGO, CREDITO, FOLIOPOLIZA, 
            FHA_ALTA FROM {0} WHERE NOTARJETA = @TARJETA ORDER BY FHA_ALTA DESC", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_TickeMovimiento")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_TickeMovimiento"
            repBOINF.Description = "Reporte de movimientos"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@TARJETA",
                .FilterPrompt = "TARJETA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Returns the ticket rows for one folio and, when it saves, also attaches the
        ''' Ticket_Movimiento.rpt layout used to print them.
        ''' </summary>
        Private Function API_Ticket() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "Ticket"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' The filter is on FOLIOPOLIZA rather than on the card, so the result holds every
            ' movement recorded under that folio.
            Dim sSql As String = String.Format("SELECT USUARIOCARGO, HOTEL, REFERENCIA, NOTARJETA,CARGO,CREDITO,FOLIOPOLIZA,
            FHA_ALTA FROM {0} WHERE FOLIOPOLIZA = @FOLIOPOLIZA", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_Ticket")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_Ticket"
            repBOINF.Description = "Reporte de los tickets"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@FOLIOPOLIZA",
                .FilterPrompt = "FOLIO POLIZA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            ' Same attachment steps as EstadoCuentaMensualUsuario: find or create the
            ' "dbCONF_REPORTES" attachment for rep_id, re-key it, restamp the date, replace the
            ' bytes and save.
            If repBOINF.ActualizarPorChk Then
                Dim repData() As Byte = My.Resources.Ticket_Movimiento
                Dim faBAL As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach()
                Dim faBOINF As CLS_FileAttachInfo = faBAL.GetFileAttach("dbCONF_REPORTES", rep_id, False)

                If faBOINF Is Nothing OrElse faBOINF.Id <= 0 Then
                    faBOINF = New CLS_FileAttachInfo() With {.ProgramSec = "dbCONF_REPORTES", .IdSec = rep_id}
                End If

                faBOINF.ProgramSec = "dbCONF_REPORTES"
                faBOINF.IdSec = rep_id
                faBOINF.AttachDate = DateTime.Now
                faBOINF.FileName = "Ticket_Movimiento.rpt"
                faBOINF.FileData = repData
                faBAL.Save(faBOINF)
            End If

            Return rep_id
        End Function


        ''' <summary>
        ''' Lists cards from the electronic-money card book that have a client assigned, joined to
        ''' that client's data and balance.
        ''' </summary>
        Private Function API_TarjetasDineroElectronico() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "TarjetasDineroElectr"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' All five placeholders receive the same table name. Because the NUM_DOC > 0 test on
            ' ECLIENT sits in the join condition, a card is kept even when its client row is
            ' missing or has NUM_DOC <= 0. The client columns are then NULL, and
            ' SALDO_DINEROELECTRONICO falls back to 0 through ISNULL. The WHERE clause keeps only
            ' card rows with positive NUM_DOC and CLIENTID.
            Dim sSql As String = String.Format("SELECT TARJETADINEROEL,CAST(CLIENTID AS INTEGER) AS CLIENTID, RFC, NOMBRECOMERCIAL, RAZONSOCIAL, CVECTACONTABLE, ROUND(ISNULL(DBO.FNT_SALDO_DINEROELECTRONICO(CVECTACONTABLE),0),2) AS SALDO_DINEROELECTRONICO, {0}.NUM_DOC AS ID
            FROM {1}
            LEFT OUTER JOIN ECLIENT ON ({2}.CLIENTID = ECLIENT.NUM_DOC AND ECLIENT.NUM_DOC > 0)
            WHERE {3}.NUM_DOC > 0 AND {4}.CLIENTID>0", book, book, book, book, book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_TarjetasDineroElectronico")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_TarjetasDineroElectronico"
            repBOINF.Description = "Reporte de las tarjetas de dinero electronico"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        Private Function API_GetSaldo() As Integer

            Dim bkBAL As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book()
            Dim keyBook As String = "TarjetasDineroElectr"
            Dim book As String = bkBAL.GetBook(keyBook).HeaderTableName
            Dim rep_id As Integer = 0

            ' SALDO is SUM(CREDITO) - SUM(CARGO) over active EPOLIZA rows for the card's account.
            ' SUM skips NULLs, and if either sum is NULL the difference is NULL, which ISNULL
            ' turns into 0.
            Dim sSql As String = String.Format("--DECLARE @TARJETA AS NVARCHAR(50) = '1234567890123456'
            DECLARE @CLIENID AS INTEGER
            DECLARE @CVECTACONTABLE AS NVARCHAR(50)
            DECLARE @RAZONSOCIAL AS NVARCHAR(300)
            DECLARE @SALDO AS FLOAT

            SELECT @CLIENID = CLIENTID FROM {0}
            WHERE NUM_DOC > 0
            AND TARJETADINEROEL = @TARJETA

            SELECT @CVECTACONTABLE = CVECTACONTABLE, @RAZONSOCIAL = RAZONSOCIAL FROM ECLIENT WHERE NUM_DOC = @CLIENID

            SELECT @SALDO =  (SUM(CREDITO) - SUM(CARGO))  FROM EPOLIZA
            WHERE CVECTACONTABLE = @CVECTACONTABLE  AND NUM_DOC > 0

            SELECT @CLIENID AS CLIENTID, 
            @CVECTACONTABLE AS CVECTACONTABLE,
            @RAZONSOCIAL AS RAZONSOCIAL,
            ISNULL(@SALDO,0) AS SALDO", book)

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("API_GetSaldo")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "API_GetSaldo"
            repBOINF.Description = "Reporte para obtener el saldo de una tarjeta"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@TARJETA",
                .FilterPrompt = "TARJETA",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        Private Function Movimientos() As Integer
            Dim rep_id As Integer = 0

            ' Movements are copied into #MOVIMIENTOS with null amounts set to 0, then a cursor
            ' walks them while carrying @SALDO from 0. Each row gets SALDOINICIAL = the running
            ' balance and SALDOFINAL = the balance - CARGO + CREDITO. For example, credit 100
            ' gives 0 → 100, and a following charge of 30 gives 100 → 70. Values are rounded to
            ' two decimals only on output, and the temp table is dropped at the end of the batch.
            Dim sSql As String = "SELECT NUM_DOC,FECHAMOVTO, REFERENCIAMOVTO,
            CAST(0.0 AS FLOAT) AS [SALDOINICIAL], 
            ISNULL(CARGO,0) AS CARGO, 
            ISNULL(CREDITO,0) AS CREDITO,
            CAST(0.0 AS FLOAT) AS [SALDOFINAL],
            FOLIOPOLIZA
            INTO #MOVIMIENTOS
            FROM EPOLIZA WHERE CVECTACONTABLE = @CUENTA
            AND NUM_DOC > 0
            ORDER BY FECHAMOVTO

            --CURSOR SQL

            -- DECLARAS LAS VARIABLES DE CADA COLUMNA QUE HAR?S EN TU LECTURA SQL, EN ESTE CASO TOMAR? 3 COLUMNAS
            DECLARE @ND INT
            DECLARE @SI AS FLOAT
            DECLARE @CA AS FLOAT
            DECLARE @CR AS FLOAT
            DECLARE @SF AS FLOAT
            DECLARE @SALDO AS FLOAT

            SET @SALDO = 0

            -- SE DECLARA UNA TEMPORAL QUE SER? PARA INICIAR EL CURSOR
            DECLARE #MOV CURSOR LOCAL
            FOR
            SELECT NUM_DOC, SALDOINICIAL, CARGO, CREDITO, SALDOFINAL FROM  #MOVIMIENTOS

            OPEN #MOV

            FETCH #MOV
            INTO @ND,@SI,@CA, @CR, @SF
     
            WHILE @@FETCH_STATUS=0 -- AQUI EMPIEZA EL CICLO
            BEGIN
                 UPDATE #MOVIMIENTOS SET SALDOINICIAL = @SALDO, SALDOFINAL = (@SALDO - @CA + @CR) WHERE NUM_DOC = @ND
	             SET @SALDO = @SALDO - @CA + @CR
    
            FETCH #MOV
            INTO @ND,@SI,@CA, @CR, @SF
            END 

            CLOSE #MOV
            DEALLOCATE #MOV

            SELECT NUM_DOC AS ID,FECHAMOVTO, REFERENCIAMOVTO, 
            ROUND(SALDOINICIAL, 2) AS SALDOINICIAL, 
            ROUND(CARGO, 2) AS CARGO, 
            ROUND(CREDITO, 2) AS CREDITO, 
            ROUND(SALDOFINAL,2) AS SALDOFINAL,
            FOLIOPOLIZA 
            FROM #MOVIMIENTOS
            DROP TABLE #MOVIMIENTOS"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("Movimientos")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "Movimientos"
            repBOINF.Description = "Reporte para obtener los movimientos del usuario"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@CUENTA",
                .FilterPrompt = "Cuenta",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Returns one client row for an accounting account, with its rounded balance appended.
        ''' </summary>
        Private Function DatosUsuario() As Integer

            Dim rep_id As Integer = 0

            ' TOP 1 limits the result to a single row even if several active clients share the
            ' account. MENSAJECUENTA is always returned as an empty string column.
            Dim sSql As String = "SELECT TOP 1 *, ROUND(ISNULL(DBO.FNT_SALDO_DINEROELECTRONICO(CVECTACONTABLE),0),2) AS SALDO,'' AS MENSAJECUENTA FROM ECLIENT WHERE CVECTACONTABLE = @CUENTA AND NUM_DOC > 0"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("DatosUsuario")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "DatosUsuario"
            repBOINF.Description = "Reporte para obtener los datos del usuario"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@CUENTA",
                .FilterPrompt = "Cuenta",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Monthly statement for an account: the running balance is computed over the account's
        ''' whole history, and only the current month's rows are shown.
        ''' </summary>
        Private Function EstadoCuentaMensual() As Integer
            Dim rep_id As Integer = 0

            ' The month and year come from the server clock through GETDATE. Because the cursor
            ' runs over all movements before the month filter, the first row shown carries the
            ' balance built up in earlier months. For example, a 250 balance at the end of last
            ' month makes this month's first SALDOINICIAL 250, not 0.
            Dim sSql As String = "--DECLARE @CUENTA AS NVARCHAR(50)
            DECLARE @FHAACTUAL AS DATETIME
            DECLARE  @MESACTUAL AS INTEGER
            DECLARE @ANIOACTUAL AS INTEGER

            SET @FHAACTUAL = GETDATE()
            SET @MESACTUAL = MONTH(@FHAACTUAL)
            SET @ANIOACTUAL = YEAR(@FHAACTUAL)
            --SET @CUENTA = '2150000000'

            SELECT NUM_DOC,FECHAMOVTO, REFERENCIAMOVTO,
            CAST(0.0 AS FLOAT) AS [SALDOINICIAL], 
            ISNULL(CARGO,0) AS CARGO, 
            ISNULL(CREDITO,0) AS CREDITO,
            CAST(0.0 AS FLOAT) AS [SALDOFINAL]
            INTO #MOVIMIENTOS
            FROM EPOLIZA WHERE CVECTACONTABLE = @CUENTA
            AND NUM_DOC > 0
            ORDER BY FECHAMOVTO

            --CURSOR SQL

            -- DECLARAS LAS VARIABLES DE CADA COLUMNA QUE HAR?S EN TU LECTURA SQL, EN ESTE CASO TOMAR? 3 COLUMNAS
            DECLARE @ND INT
            DECLARE @SI AS FLOAT
            DECLARE @CA AS FLOAT
            DECLARE @CR AS FLOAT
            DECLARE @SF AS FLOAT
            DECLARE @SALDO AS FLOAT

            SET @SALDO = 0

            -- SE DECLARA UNA TEMPORAL QUE SER? PARA INICIAR EL CURSOR
            DECLARE #MOV CURSOR LOCAL
            FOR
            SELECT NUM_DOC, SALDOINICIAL, CARGO, CREDITO, SALDOFINAL FROM  #MOVIMIENTOS

            OPEN #MOV

            FETCH #MOV
            INTO @ND,@SI,@CA, @CR, @SF
     
            WHILE @@FETCH_STATUS=0 -- AQUI EMPIEZA EL CICLO
            BEGIN
                 UPDATE #MOVIMIENTOS SET SALDOINICIAL = @SALDO, SALDOFINAL = (@SALDO - @CA + @CR) WHERE NUM_DOC = @ND
	             SET @SALDO = @SALDO - @CA + @CR
    
            FETCH #MOV
            INTO @ND,@SI,@CA, @CR, @SF
            END 

            CLOSE #MOV
            DEALLOCATE #MOV

            SELECT FECHAMOVTO, REFERENCIAMOVTO, 
            ROUND(SALDOINICIAL, 2) AS SALDOINICIAL, 
            ROUND(CARGO, 2) AS CARGO, 
            ROUND(CREDITO, 2) AS CREDITO, 
            ROUND(SALDOFINAL,2) AS SALDOFINAL 
            FROM #MOVIMIENTOS
            WHERE YEAR(FECHAMOVTO) = @ANIOACTUAL AND MONTH(FECHAMOVTO) = @MESACTUAL
            DROP TABLE #MOVIMIENTOS"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("EstadoCuentaMensual")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "EstadoCuentaMensual"
            repBOINF.Description = "Reporte para obtener el estado de cuenta mensual"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@CUENTA",
                .FilterPrompt = "Cuenta",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }

            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

        ''' <summary>
        ''' Same client-data report as DatosUsuario, but looked up by USRSOCIO and stored as
        ''' "DatosUsuarioUSR", without the MENSAJECUENTA column.
        ''' </summary>
        Private Function DatosUSR() As Integer

            Dim rep_id As Integer = 0

            ' TOP 1 returns at most one active client for the user. If no row matches, the result
            ' is empty rather than a message row.
            Dim sSql As String = "SELECT TOP 1 *, ROUND(ISNULL(DBO.FNT_SALDO_DINEROELECTRONICO(CVECTACONTABLE),0),2) AS SALDO FROM ECLIENT WHERE USRSOCIO = @USRSOCIO AND NUM_DOC > 0"

            Dim repBAL As New CLS_ReportBAL()
            Dim repBOINF As CLS_ReportInfo = repBAL.GetReport("DatosUsuarioUSR")

            If repBOINF Is Nothing OrElse repBOINF.Id <= 0 Then
                repBOINF = New CLS_ReportInfo()
            End If

            repBOINF.Name = "DatosUsuarioUSR"
            repBOINF.Description = "Reporte para obtener los datos del usuario"
            repBOINF.ReportType = CLS_ReportInfo.eReportType.SQL
            repBOINF.SQLStatement = sSql

            Dim lstFiltros As New List(Of CLS_ReportQuestionInfo)

            Dim fil1 As New CLS_ReportQuestionInfo With
            {
                .FilterName = "@USRSOCIO",
                .FilterPrompt = "USUARIO",
                .FieldType = "TEXTO",
                .CompareOperator = "=",
                .Obligatorio = True
            }


            lstFiltros.Add(fil1)

            If repBOINF.ActualizarPorChk Then rep_id = repBAL.Save(repBOINF, lstFiltros)
            If repBOINF.Id > 0 Then rep_id = repBOINF.Id

            Return rep_id

        End Function

    End Class

End Namespace
