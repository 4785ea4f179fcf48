' Posts two-row, balanced accounting entries (pólizas) into the ePoliza book for several cases:
' charging a food-and-beverage check, reopening one, resetting balances at month end, and
' crediting a balance. Each public method runs the same sequence. It reads the capture id, loads
' the process month and year, and rejects the current date if it falls outside that period. It
' then loads general configuration, opens an empty ePoliza dataset, takes the next folio and
' resolves the account keys. Finally it adds one charge (Cargo) row and one credit (Credito) row
' under that folio and calls Update once. The private row builders read shared fields that the
' public method fills first, so they are only valid after that setup. The public methods return 1
' on success and 0 when any step throws.
Imports LORVAVEX.MINETRA.SinfCore.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks

Namespace BussinesLayer
Public Class CLS_CargaAybChequeBAL

    ''' <summary>
    ''' Set by callers before any public method runs; every lookup, the dataset and the folio query
    ''' all use this value.
    ''' </summary>
    Private _ConnectionString As String
    ''' <summary>
    ''' Recreated by each public method and filled by the row builders. Its pending rows are written
    ''' only by the final Update call.
    ''' </summary>
    Private ePoliza_Dataset As CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
    ''' <summary>
    ''' Holds the id of the "PolizaCxC" capture configuration. If the lookup finds no configuration,
    ''' it keeps its previous value, which is 0 on the first call.
    ''' </summary>
    Dim idCaptura_PolizaCxC As Integer = 0
    ''' <summary>
    ''' Folio shared by both rows of one entry, so the charge and credit rows are grouped under the
    ''' same number.
    ''' </summary>
    Private nextFolio As Integer = 0


    ''' <summary>
    ''' These defaults come from the clock when the object is created. cargaVariableGlobales
    ''' overwrites them with the configured process period before they are used.
    ''' </summary>
    Dim MesProceso As Integer = Now.Month
    Dim AnioProceso As Integer = Now.Year

    ''' <summary>
    ''' Program and section under which the MesProceso and AnioProceso project variables are stored.
    ''' </summary>
    Private Const ProgramName As String = "Polizas"
    Private Const SectionName As String = "Polizas"

    Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal value As String)
            Me._ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the configured process month and year into the shared fields. Each public method calls
    ''' it before validaMesAnioProceso and before asking for a folio, since both depend on these
    ''' values.
    ''' </summary>
    Private Sub cargaVariableGlobales()
        Try


            Dim VarMesProceso As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProjectVariableBAL
            VarMesProceso.ConnectionString = ConnectionString

            ' NumeroValue is assigned directly to an Integer field, so the stored variable must
            ' hold a whole number.
            Dim projectVariableInfo As CLS_ProjectVariableInfo = VarMesProceso.GetProjectVariable(ProgramName, SectionName, "MesProceso")
            MesProceso = projectVariableInfo.NumeroValue


            projectVariableInfo = VarMesProceso.GetProjectVariable(ProgramName, SectionName, "AnioProceso")
            AnioProceso = projectVariableInfo.NumeroValue

        Catch ex As Exception

            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Validated entry date. It is written by the public method after the period check and then
    ''' copied into FechaPoliza on every row.
    ''' </summary>
    Dim fechaPoliza_ As Date
    ''' <summary>
    ''' Charges a check amount to the cardholder's account and credits the same amount to the
    ''' property's income account. Returns 1 when both rows are saved and 0 on any failure.
    ''' </summary>
    Public Function CargarCheque(ByVal CveTarjetaDE As String, ByVal CvePropiedadPOS As String, ByVal NumCheque As Long, ByVal CantidadChequeAyB As Double) As Integer
        ' Saves the process-wide system connection string so the Finally block can put it back
        ' after it is temporarily replaced below.
        Dim ConnectionStringSystem_ As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

        Try

            ' The capture id and process period must be loaded first, because the validation, the
            ' folio and every row depend on them.
            Call obtenIdCapturaDePoliza()
            cargaVariableGlobales()

            Dim FechaPoliza As Date = Now



            ' Example: with a process month of 5, a call made on any day of month 6 gets a
            ' non-empty message here, and the method returns 0 without writing anything.
            Dim mensajePeriodo = validaMesAnioProceso(FechaPoliza)

            If mensajePeriodo <> "" Then
                Throw New Exception(mensajePeriodo)
            End If

            fechaPoliza_ = FechaPoliza

            ' Points the shared global connection at this instance's database while the entry is
            ' built. The Finally block restores it whether or not the entry succeeds.
            LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = Me.ConnectionString

            Dim configGral As New SinfCore.BusinessLayer.CLS_ConfigGralBAL

            configGral.ConnectionString = Me.ConnectionString
            configGral.GetEntityObject()

            ' The condition 1 > 2 is never true, so no existing ePoliza rows are loaded, and the
            ' dataset serves only to hold the new rows.
            ePoliza_Dataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", "", Me.ConnectionString)

            Dim ImportaPoliza As New CLS_ImportaPolizaBAL
            ImportaPoliza.ConnectionString = Me.ConnectionString

            ' The folio is requested for the configured process year and month, not the calendar
            ' date. The period check above guarantees the two agree.
            nextFolio = ImportaPoliza.obtenSiguienteFolioPoliza(AnioProceso, MesProceso, 0)

            Dim ConsultaSaldoBAL As New CLS_ConsultaSaldoDEbal
            ConsultaSaldoBAL.ConnectionString = Me.ConnectionString

            ' The card key maps to the client's ledger account and the point-of-sale property maps
            ' to its income account.
            Dim CveCtaCliente As String = ConsultaSaldoBAL.GetCveCtaContableCliente(CveTarjetaDE)
            Dim CveCtaIngreso As String = ConsultaSaldoBAL.GetCveCtaContablePropiedad(CvePropiedadPOS)

            ' Both rows carry the same amount on opposite sides. For example, a check of 150.00
            ' produces Cargo 150 on the client row and Credito 150 on the income row, so the entry
            ' balances.
            Call InsertaChequeAyB_CargoCLIENTE(CveCtaCliente, CvePropiedadPOS, NumCheque, CantidadChequeAyB)
            Call InsertaChequeAyB_CreditoINGRESODE(CveCtaIngreso, CvePropiedadPOS, NumCheque, CantidadChequeAyB)

            ' Rows stay in memory until this call, so an exception raised before it leaves ePoliza
            ' unchanged by this method.
            ePoliza_Dataset.Update()

            CargarCheque = 1
        Catch ex As Exception
            ' The exception, including the period-mismatch message, is discarded; the caller only
            ' sees 0.
            CargarCheque = 0
        Finally
            'Devuelve la conectionString original
            LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = ConnectionStringSystem_
        End Try
    End Function

    ''' <summary>
    ''' Builds the charge row for the client account of a check charge and adds it to the pending
    ''' dataset. It relies on ePoliza_Dataset, fechaPoliza_, nextFolio, idCaptura_PolizaCxC and the
    ''' process period already being set.
    ''' </summary>
    Private Function InsertaChequeAyB_CargoCLIENTE(ByVal CveCtaCliente As String, ByVal CentroConsumo As String, ByVal NumFactura As Long, ByVal CantidadChequeAyB As Double) As Boolean

        Try


            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            ' These fixed values are identical on every row built in this class: search keys
            ' "FAC", status "P", department "50" and detail status 0.
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaCliente
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            ' Example: CentroConsumo "R1" and NumFactura 42 give "CONSUMO PUNTO DE VENTA =R1
            ' #ReferConsumo=42".
            lDataRowPolizaCxC.Item("ReferenciaMovto") = "CONSUMO PUNTO DE VENTA =" & CentroConsumo & " #ReferConsumo=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            ' FechaMovto records the exact time the row is built, while FechaPoliza holds the date
            ' validated against the process period.
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            ' The check number is used both as the entry number and as the reference number on
            ' these rows.
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            ' NumMovimiento is 1 on both rows of the entry; the two rows are told apart by account
            ' and by which of Cargo or Credito is non-zero.
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = CantidadChequeAyB
            lDataRowPolizaCxC.Item("Credito") = 0
            lDataRowPolizaCxC.Item("NumReferencia") = NumFactura
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)
            InsertaChequeAyB_CargoCLIENTE = True
        Catch ex As Exception

            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Mirror of the client charge row. It credits the property income account by the same amount,
    ''' with Cargo set to 0.
    ''' </summary>
    Private Function InsertaChequeAyB_CreditoINGRESODE(ByVal CveCtaIngreso As String, ByVal CentroConsumo As String, ByVal NumFactura As Long, ByVal CantidadChequeAyB As Double) As Boolean

        Try


            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaIngreso
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            lDataRowPolizaCxC.Item("ReferenciaMovto") = "CONSUMO PUNTO DE VENTA =" & CentroConsumo & " #ReferConsumo=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = 0
            lDataRowPolizaCxC.Item("Credito") = CantidadChequeAyB
            lDataRowPolizaCxC.Item("NumReferencia") = NumFactura
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


            InsertaChequeAyB_CreditoINGRESODE = True
        Catch ex As Exception

            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Reverses a check charge by crediting the client account and charging the income account.
    ''' Unlike CargarCheque, it leaves the global system connection string untouched. It also takes
    ''' the check number as an Integer.
    ''' </summary>
    Public Function AbonarCheque(ByVal CveTarjetaDE As String, ByVal CvePropiedadPOS As String, ByVal NumCheque As Integer, ByVal CantidadChequeAyB As Double) As Integer

        Try

            Call obtenIdCapturaDePoliza()
            cargaVariableGlobales()


            Dim FechaPoliza As Date = Now



            Dim mensajePeriodo = validaMesAnioProceso(FechaPoliza)

            If mensajePeriodo <> "" Then
                Throw New Exception(mensajePeriodo)
            End If

            fechaPoliza_ = FechaPoliza


            Dim configGral As New SinfCore.BusinessLayer.CLS_ConfigGralBAL

            configGral.ConnectionString = Me.ConnectionString
            configGral.GetEntityObject()

            ' Same empty-dataset setup as in CargarCheque. Rows from any earlier call on this
            ' instance are dropped when the field is replaced.
            ePoliza_Dataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", "", Me.ConnectionString)

            Dim ImportaPoliza As New CLS_ImportaPolizaBAL
            ImportaPoliza.ConnectionString = Me.ConnectionString

            nextFolio = ImportaPoliza.obtenSiguienteFolioPoliza(AnioProceso, MesProceso, 0)

            Dim ConsultaSaldoBAL As New CLS_ConsultaSaldoDEbal
            ConsultaSaldoBAL.ConnectionString = Me.ConnectionString

            Dim CveCtaCliente As String = ConsultaSaldoBAL.GetCveCtaContableCliente(CveTarjetaDE)
            Dim CveCtaIngreso As String = ConsultaSaldoBAL.GetCveCtaContablePropiedad(CvePropiedadPOS)


            ' The sides are swapped compared with CargarCheque: the client row carries Credito and
            ' the income row carries Cargo.
            Call InsertaChequeAyB_CreditoCLIENTE(CveCtaCliente, CvePropiedadPOS, NumCheque, CantidadChequeAyB)

            Call InsertaChequeAyB_CargoINGRESODE(CveCtaIngreso, CvePropiedadPOS, NumCheque, CantidadChequeAyB)

            ePoliza_Dataset.Update()

            AbonarCheque = 1
        Catch ex As Exception
            AbonarCheque = 0
        End Try
    End Function
    ''' <summary>
    ''' Builds the client credit row for a check reopening. It has no declared return type and
    ''' assigns no result, and callers ignore it.
    ''' </summary>
    Private Function InsertaChequeAyB_CreditoCLIENTE(ByVal CveCtaCliente As String, ByVal CentroConsumo As String, ByVal NumFactura As Integer, ByVal CantidadChequeAyB As Double)

        Try

            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaCliente
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            ' Example: CentroConsumo "R1" and check 42 give "REAPERTURA CHEQUE AYB C.C.=R1
            ' #Chq=42".
            lDataRowPolizaCxC.Item("ReferenciaMovto") = "REAPERTURA CHEQUE AYB C.C.=" & CentroConsumo & " #Chq=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = 0
            lDataRowPolizaCxC.Item("Credito") = CantidadChequeAyB
            ' Reopening rows store 0 as NumReferencia; the check number is kept only in NumPoliza
            ' and in the reference text.
            lDataRowPolizaCxC.Item("NumReferencia") = 0
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)

        Catch ex As Exception

            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Builds the income-side charge row that balances InsertaChequeAyB_CreditoCLIENTE for the same
    ''' amount.
    ''' </summary>
    Private Function InsertaChequeAyB_CargoINGRESODE(ByVal CveCtaIngreso As String, ByVal CentroConsumo As String, ByVal NumFactura As Integer, ByVal CantidadChequeAyB As Double)


        Try

            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaIngreso
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            lDataRowPolizaCxC.Item("ReferenciaMovto") = "REAPERTURA CHEQUE AYB C.C.=" & CentroConsumo & " #Chq=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = CantidadChequeAyB
            lDataRowPolizaCxC.Item("Credito") = 0
            lDataRowPolizaCxC.Item("NumReferencia") = 0
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


        Catch ex As Exception

            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Records a month-end balance reset by charging the client account and crediting a fixed
    ''' account. Returns 1 on success and 0 on any failure. It does not switch the global system
    ''' connection string.
    ''' </summary>
    Public Function CargarAjusteSaldos(ByVal CveTarjetaDE As String, ByVal CantidadSaldoReinicio As Double) As Integer

        Try

            Call obtenIdCapturaDePoliza()
            cargaVariableGlobales()


            Dim FechaPoliza As Date = Now



            Dim mensajePeriodo = validaMesAnioProceso(FechaPoliza)

            If mensajePeriodo <> "" Then
                Throw New Exception(mensajePeriodo)
            End If

            fechaPoliza_ = FechaPoliza

            Dim configGral As New SinfCore.BusinessLayer.CLS_ConfigGralBAL

            configGral.ConnectionString = Me.ConnectionString
            configGral.GetEntityObject()

            ' Uses the three-argument form of the dataset constructor, unlike the other entry
            ' methods, and the same never-true condition.
            ePoliza_Dataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", Me.ConnectionString)

            Dim ImportaPoliza As New CLS_ImportaPolizaBAL
            ImportaPoliza.ConnectionString = Me.ConnectionString

            nextFolio = ImportaPoliza.obtenSiguienteFolioPoliza(AnioProceso, MesProceso, 0)

            Dim ConsultaSaldoBAL As New CLS_ConsultaSaldoDEbal
            ConsultaSaldoBAL.ConnectionString = Me.ConnectionString


            Dim CveCtaCliente As String = ConsultaSaldoBAL.GetCveCtaContableCliente(CveTarjetaDE)
            ' The offsetting account is a fixed key here instead of one looked up from a property,
            ' because no property is passed to this method.
            Dim CveCtaIngreso As String = "4440000001"

            ' Example: a reset of 80.00 produces Cargo 80 on the client account and Credito 80 on
            ' the fixed account.
            InsertaAjusteSaldos_CargoCLIENTE(CveCtaCliente, CantidadSaldoReinicio)
            InsertaAjusteSaldos_CreditoINGRESODE(CveCtaIngreso, CantidadSaldoReinicio)

            ePoliza_Dataset.Update()

            CargarAjusteSaldos = 1
        Catch ex As Exception
            CargarAjusteSaldos = 0
        End Try


    End Function

    ''' <summary>
    ''' Builds the client charge row of a balance reset. It uses NumPoliza 0 and NumReferencia 0,
    ''' since no check number applies.
    ''' </summary>
    Private Function InsertaAjusteSaldos_CargoCLIENTE(ByVal CveCtaCliente As String, ByVal CantidadSaldoReinicio As Double)


        Try

            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaCliente
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            ' The reference text includes today's date formatted with the current culture's short
            ' date pattern, so the text depends on the machine's regional settings.
            lDataRowPolizaCxC.Item("ReferenciaMovto") = "REINICIO SALDOS FIN DE MES : " & Now.Date.ToShortDateString.Trim

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = 0
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = CantidadSaldoReinicio
            lDataRowPolizaCxC.Item("Credito") = 0
            lDataRowPolizaCxC.Item("NumReferencia") = 0
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


        Catch ex As Exception

            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Builds the credit row on the fixed account that balances InsertaAjusteSaldos_CargoCLIENTE.
    ''' </summary>
    Private Function InsertaAjusteSaldos_CreditoINGRESODE(ByVal CveCtaIngreso As String, ByVal CantidadSaldoReinicio As Double)

        Try


            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaIngreso
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            lDataRowPolizaCxC.Item("ReferenciaMovto") = "REINICIO SALDOS FIN DE MES : " & Now.Date.ToShortDateString.Trim

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = 0
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = 0
            lDataRowPolizaCxC.Item("Credito") = CantidadSaldoReinicio
            lDataRowPolizaCxC.Item("NumReferencia") = 0
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


        Catch ex As Exception

            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Credits a balance to the cardholder by crediting the client account and charging the
    ''' property income account. It follows the same steps as CargarCheque, including swapping and
    ''' restoring the global connection string.
    ''' </summary>
    Public Function CreditoSaldo(ByVal CveTarjetaDE As String, ByVal Propiedad As String, ByVal NumCheque As Long, ByVal CantidadCredito As Double) As Integer
        Dim ConnectionStringSystem_ As String = LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString

        Try

            Call obtenIdCapturaDePoliza()
            cargaVariableGlobales()

            Dim FechaPoliza As Date = Now


            Dim mensajePeriodo = validaMesAnioProceso(FechaPoliza)

            If mensajePeriodo <> "" Then
                Throw New Exception(mensajePeriodo)
            End If

            fechaPoliza_ = FechaPoliza


            LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = Me.ConnectionString

            Dim configGral As New SinfCore.BusinessLayer.CLS_ConfigGralBAL

            configGral.ConnectionString = Me.ConnectionString
            configGral.GetEntityObject()

            ePoliza_Dataset = New CoreFoundation.eBook.BusinessLayer.CLS_BookDataset("ePoliza", "1 > 2", "", Me.ConnectionString)

            Dim ImportaPoliza As New CLS_ImportaPolizaBAL
            ImportaPoliza.ConnectionString = Me.ConnectionString

            nextFolio = ImportaPoliza.obtenSiguienteFolioPoliza(AnioProceso, MesProceso, 0)

            Dim ConsultaSaldoBAL As New CLS_ConsultaSaldoDEbal
            ConsultaSaldoBAL.ConnectionString = Me.ConnectionString

            Dim CveCtaCliente As String = ConsultaSaldoBAL.GetCveCtaContableCliente(CveTarjetaDE)
            Dim CveCtaIngreso As String = ConsultaSaldoBAL.GetCveCtaContablePropiedad(Propiedad)

            ' The direction matches AbonarCheque: Credito on the client row and Cargo on the
            ' income row, for the same amount.
            Call InsertaSaldo_CreditoCLIENTE(CveCtaCliente, Propiedad, NumCheque, CantidadCredito)
            Call InsertaSaldo_CargoINGRESODE(CveCtaIngreso, Propiedad, NumCheque, CantidadCredito)

            ePoliza_Dataset.Update()

            CreditoSaldo = 1
        Catch ex As Exception
            ' This is the only entry method that shows the failure message, in a modal message
            ' box, before returning 0. Calling it from a context with no user interface would
            ' block or fail there.
            MsgBox("CreditoSaldo: " & ex.Message, MsgBoxStyle.Information, "")
            CreditoSaldo = 0
        Finally
            'Devuelve la conectionString original
            LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString = ConnectionStringSystem_
        End Try
    End Function

    ''' <summary>
    ''' Builds the client credit row. NumFactura fills both NumPoliza and NumReferencia.
    ''' </summary>
    Private Function InsertaSaldo_CreditoCLIENTE(ByVal CveCtaCliente As String, ByVal Propiedad As String, ByVal NumFactura As Long, ByVal CantidadCredito As Double)

        Try

            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaCliente
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            ' Example: property "P1" and reference 7 give "CRÉDITO SALDO PROPIEDAD=P1 #Refer=7".
            lDataRowPolizaCxC.Item("ReferenciaMovto") = "CRÉDITO SALDO PROPIEDAD=" & Propiedad & " #Refer=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = 0
            lDataRowPolizaCxC.Item("Credito") = CantidadCredito
            lDataRowPolizaCxC.Item("NumReferencia") = NumFactura
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


        Catch ex As Exception

            Throw ex
        End Try


    End Function

    ''' <summary>
    ''' Builds the income charge row that balances InsertaSaldo_CreditoCLIENTE, with the same
    ''' reference text and numbers.
    ''' </summary>
    Private Function InsertaSaldo_CargoINGRESODE(ByVal CveCtaIngreso As String, ByVal Propiedad As String, ByVal NumFactura As Long, ByVal CantidadCredito As Double)

        Try

            Dim lDataRowPolizaCxC As DataRow
            'CVEBUSCAR1 Clave de Registro en ePoliza
            'CABECERA DE LA PÓLIZA____________________________________________
            'Mostrador de Polizas
            lDataRowPolizaCxC = ePoliza_Dataset.HeaderTable.NewRow
            lDataRowPolizaCxC.Item("CveBusqueda1") = "FAC"
            lDataRowPolizaCxC.Item("CveBusqueda2") = "FAC"
            lDataRowPolizaCxC.Item("Estatus") = "P"
            lDataRowPolizaCxC.Item("CveCtaContable") = CveCtaIngreso
            lDataRowPolizaCxC.Item("CveDepartamento") = "50"
            lDataRowPolizaCxC.Item("EstatusDet") = 0

            lDataRowPolizaCxC.Item("ReferenciaMovto") = "CRÉDITO SALDO PROPIEDAD=" & Propiedad & " #Refer=" & NumFactura

            'Fecha Contable
            'determina que fecha de poliza va a aplicar
            lDataRowPolizaCxC.Item("FechaPoliza") = fechaPoliza_
            lDataRowPolizaCxC.Item("FechaMovto") = Now

            lDataRowPolizaCxC.Item("FolioPoliza") = nextFolio
            lDataRowPolizaCxC.Item("NumPoliza") = NumFactura
            lDataRowPolizaCxC.Item("IdCapturaContable") = idCaptura_PolizaCxC
            lDataRowPolizaCxC.Item("NumMovimiento") = 1
            lDataRowPolizaCxC.Item("Cargo") = CantidadCredito
            lDataRowPolizaCxC.Item("Credito") = 0
            lDataRowPolizaCxC.Item("NumReferencia") = NumFactura
            lDataRowPolizaCxC.Item("ReferPoliza") = ""
            lDataRowPolizaCxC.Item("MesProceso") = MesProceso
            lDataRowPolizaCxC.Item("AnioProceso") = AnioProceso
            ePoliza_Dataset.HeaderTable.Rows.Add(lDataRowPolizaCxC)


        Catch ex As Exception

            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Reads the capture configuration named "PolizaCxC" and stores its Id for the rows. When no
    ''' configuration is found, the field is left unchanged.
    ''' </summary>
    Private Sub obtenIdCapturaDePoliza()
        Try

            Dim PolicyConfigInfo As CLS_PolicyConfigInfo = New CLS_PolizaBAL().GetCapturaPolizaCxC_CxP("PolizaCxC")

            If Not PolicyConfigInfo Is Nothing Then
                idCaptura_PolizaCxC = PolicyConfigInfo.Id
            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns an empty string when the date's month and year both equal the loaded process period.
    ''' Otherwise it returns a message naming the expected month and year, which the callers turn
    ''' into an exception.
    ''' </summary>
    Private Function validaMesAnioProceso(ByVal FechaPoliza As Date) As String

        Try


            Dim mesFechaPoliza As Integer = Month(FechaPoliza)
            Dim anioFechaPoliza As Integer = Year(FechaPoliza)

            ' Both parts must match. For example, a process period of month 12 rejects a December
            ' date from a different year, because the year comparison fails.
            If mesFechaPoliza <> Me.MesProceso Or anioFechaPoliza <> Me.AnioProceso Then
                Return "Fecha de Póliza es de otro Periodo a Mes y Anio Proceso del Sistema ( Mes: " & Me.MesProceso & " y Anio: " & Me.AnioProceso & " )"
            End If

            Return ""
        Catch ex As Exception
            Throw ex
        End Try
    End Function

End Class
End Namespace
