' Makes sure a fixed set of subset configurations exists in the InternalBooks store at start-up,
' creating any that are missing and, for some, adding action buttons and filters. CreateSubsetDE
' drives the work by calling one SUBSET_ function per subset in a fixed order. Each function looks
' up its record by code through CLS_SubSet.GetSubSetConfiguration, resolves a source id from a
' book, a template or a report, and saves a new CLS_SubsetInfo when that source exists. Buttons
' are tied to the saved subset id through IdConfiguracion and are added only when FindBy finds
' none with the same prompt. SUBSET_REWORDS and SUBSET_SOCIOS read the TICKET subset id, so
' SUBSET_TICKET has to run before them; the two filter functions supply FilterId values to the
' partner subsets.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer
''' <summary>
''' Its only state is one report helper; every function creates its own CLS_SubSet and CLS_Button
''' instances, so each function can be called on its own as well as through CreateSubsetDE.
''' </summary>
Public Class CLS_SUBSETSBAL
    ''' <summary>
    ''' Used by SUBSET_TICKET, SUBSET_REWORDS and SUBSET_SOCIOS to turn report names into ids, both
    ''' for a subset's SourceId paired with SourceType 3 and for the OptionTypeId of OPTION buttons.
    ''' </summary>
    Dim ReportBAL As New CLS_ReportBAL
#Region "Creacion de Subconjuntos"
    ''' <summary>
    ''' Runs every subset check in sequence. The unwrapped functions let exceptions through, and the
    ''' three wrapped ones rethrow theirs, so the first failure stops the sequence and later subsets
    ''' are not checked on that run. SUBSET_CLIENTES is not part of this sequence.
    ''' </summary>
    Public Sub CreateSubsetDE()
        ' The wait-form text is set only when a DevExpress splash form is currently visible, so
        ' this can run with or without a splash screen showing.
        If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando subconjuntos...")
        End If
        SUBSET_PUNTOSVENTA()
        SUBSET_ALTA_SOCIO()
        SUBSET_GIROS()
        SUBSET_USOCFDI()
        SUBSET_REGIMENFISCAL()
        SUBSET_POOL_TARJETAS()
        SUBSET_PROSPECTOS()
        SUBSET_SOCIOSINACTIVOS()
        ' TICKET must exist before REWORDS and SOCIOS run, because both read
        ' GetSubSetConfiguration("TICKET").Id for their Movimientos button. That read fails on
        ' Nothing if TICKET could not be created, for example when the Movimientos report id was
        ' not found.
        SUBSET_TICKET()
        SUBSET_REWORDS()
        SUBSET_SOCIOS()
    End Sub

    ''' <summary>
    ''' Get-or-create pattern used by most functions here. An existing record is returned as stored
    ''' and is never updated, so changes to the settings below only affect databases where
    ''' PUNTOSVENTA does not exist yet. Without a record, the source book id is looked up; a result
    ''' of 0 or less returns Nothing and nothing is saved.
    ''' </summary>
    Public Function SUBSET_PUNTOSVENTA() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        ' The code passed here equals the Code saved below, and that match is what lets later runs
        ' find the record instead of creating another one.
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("PUNTOSVENTA")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            ' SourceType 1 is always paired with an id from CLS_Book.GetId in this class, so the
            ' subset reads a book directly.
            Dim NewSourceId As Integer = New CLS_Book().GetId("PuntosDeVenta")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "PUNTOSVENTA"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "PUNTOS DE VENTA"
                ' Save returns the stored id, and writing it back gives the caller a record that
                ' carries its new Id.
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Same get-or-create steps as SUBSET_PUNTOSVENTA; here the subset code and the book name are
    ''' both PROSPECTOS.
    ''' </summary>
    Public Function SUBSET_PROSPECTOS() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("PROSPECTOS")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("PROSPECTOS")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "PROSPECTOS"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "PROSPECTOS"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Get-or-create for POOL_TARJETAS, sourced from the book TarjetasDineroElectr. The book name
    ''' and the subset code differ, so renaming either one changes only its own lookup.
    ''' </summary>
    Public Function SUBSET_POOL_TARJETAS() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("POOL_TARJETAS")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("TarjetasDineroElectr")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "POOL_TARJETAS"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "POOL DE TARJETAS"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Unlike the plain get-or-create functions, a newly created TICKET subset also gets its Ticket
    ''' button. When the record already exists the whole Else branch is skipped, so no button check
    ''' is made and a missing button is not added here.
    ''' </summary>
    Public Function SUBSET_TICKET() As InternalBooks.CLS_SubsetInfo
        Try
            Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
            Dim _subSB As New InternalBooks.CLS_SubSet
            Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("TICKET")
            If _subSE IsNot Nothing Then
                Subset = _subSE
            Else
                ' The source is a report id from ReportBAL, paired with SourceType 3 below,
                ' instead of a book id.
                Dim NewSourceId As Integer = ReportBAL.GetId("Movimientos")
                If NewSourceId > 0 Then
                    _subSE = New InternalBooks.CLS_SubsetInfo
                    _subSE.AllowEdit = True
                    _subSE.AllowNew = True
                    _subSE.ReadOnly = False
                    _subSE.Code = "TICKET"
                    _subSE.DisplayEmailButton = False
                    _subSE.DisplayExcelButton = True
                    _subSE.DisplayPreviewButton = True
                    _subSE.MultiSelect = True
                    _subSE.SourceId = NewSourceId
                    _subSE.SourceType = 3
                    _subSE.Title = "TICKET"
                End If
                ' This branch runs only after the lookup found no record, so _subSE is Nothing
                ' here exactly when the Movimientos report id was 0 or less.
                If _subSE Is Nothing Then Return Nothing
                _subSE.Id = _subSB.Save(_subSE)

                ' Buttons are linked to the subset through IdConfiguracion, so they are added only
                ' when Save returned a positive id.
                If _subSE.Id > 0 Then
                    Dim _EntityBO As New InternalBooks.CLS_Button
                    Dim _EntitList As New List(Of EntityObjects.InternalBooks.CLS_ButtonInfo)
                    Dim objConfigInfo As New EntityObjects.InternalBooks.CLS_ButtonInfo
                    objConfigInfo.ProgramName = "Minetra"
                    objConfigInfo.ProgramSectionName = "Subconjunto"
                    objConfigInfo.IdConfiguracion = _subSE.Id
                    objConfigInfo.Prompt = "Ticket"
                    ' FindBy receives an object with only the program, section, subset id and
                    ' prompt set, so the check is per prompt on this subset; a match leaves the
                    ' stored button as it is.
                    Dim _mConfig As EntityObjects.InternalBooks.CLS_ButtonInfo = _EntityBO.FindBy(objConfigInfo)
                    If _mConfig Is Nothing Then
                        objConfigInfo.Code = "TICKET"
                        objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                        objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.OPTION
                        ' OPTION buttons take OptionTypeId from a report id that ReportBAL looks
                        ' up by name.
                        objConfigInfo.OptionTypeId = ReportBAL.GetId("API_Ticket")
                        objConfigInfo.MinetraParameters = "FILTER_RESP01=&FOLIOPOLIZA"
                        objConfigInfo.Enabled = True
                        objConfigInfo.UpdateAfterExecution = True
                        objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                    End If
                End If
                Subset = _subSE
            End If

            Return Subset
        Catch ex As Exception
            ' Errors are rethrown as a new Exception whose message is prefixed with the function
            ' name; only the original message is carried over.
            Throw New Exception(String.Format("SUBSET_TICKET: {0}", ex.Message))
        End Try
    End Function

    Public Function SUBSET_CLIENTES() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("TODOS LOS CLIENTES")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("eClient")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "TODOS LOS CLIENTES"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "TODOS LOS CLIENTES"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' SourceType 2 is paired with a template id, so this subset reads the AltaSocio template
    ''' rather than a book. The eClient book and its template are loaded before the template id is
    ''' checked, so an error while loading them ends the call before any record is built.
    ''' </summary>
    Public Function SUBSET_ALTA_SOCIO() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("ALTA SOCIOS")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim ObjBook As CLS_BookInfo
            ObjBook = New CLS_Book().GetBook("eClient")
            Dim _ObjBookAltaSocio As CLS_Template = New CLS_Template(ObjBook.TemplateId)
            Dim NewSourceId As Integer = New CLS_Template("AltaSocio").Id
            If NewSourceId > 0 Then
                '///  no borrar esta linea ni la siguiente, ya que se esta creando el subconjunto y esta codigo es para la creacion de los subconjuntos.

                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "ALTA SOCIOS"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 2
                _subSE.Title = "ALTA SOCIOS"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Get-or-create for GIROS from the DE_Giro book, with the same settings as PUNTOSVENTA apart
    ''' from code, title and source.
    ''' </summary>
    Public Function SUBSET_GIROS() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("GIROS")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("DE_Giro")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "GIROS"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "GIROS"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Get-or-create for USOCFDI from the DE_UsoCFDI book, with code and title both USOCFDI.
    ''' </summary>
    Public Function SUBSET_USOCFDI() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("USOCFDI")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("DE_UsoCFDI")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "USOCFDI"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "USOCFDI"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Get-or-create for REGIMEN FISCAL from the DE_RegimenFiscal book; the code includes a space,
    ''' and the lookup and the saved Code use the same string.
    ''' </summary>
    Public Function SUBSET_REGIMENFISCAL() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("REGIMEN FISCAL")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim NewSourceId As Integer = New CLS_Book().GetId("DE_RegimenFiscal")
            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "REGIMEN FISCAL"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                _subSE.SourceType = 1
                _subSE.Title = "REGIMEN FISCAL"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Unlike the get-or-create functions, REWORDS is rebuilt on every call whenever the AltaSocio
    ''' template exists. The stored Id, if any, is carried into a fresh CLS_SubsetInfo so that Save
    ''' writes to that record, and its four buttons are checked on every call, not only when it is
    ''' created.
    ''' </summary>
    Public Function SUBSET_REWORDS() As InternalBooks.CLS_SubsetInfo
        Try
            ' Both procedure records are read first, on every call, because their ids become the
            ' OptionTypeId of the Alta Cargo and Alta Credito form buttons.
            Dim ProcBD As New InternalBooks.CLS_ProceduresDbBAL
            Dim ProcMovCargos As InternalBooks.CLS_ProceduresDbInfo = ProcBD.GetEntityObjects("CargoSocio")
            Dim ProcMovCreditos As InternalBooks.CLS_ProceduresDbInfo = ProcBD.GetEntityObjects("CreditoSocio")

            Dim _subSB As New InternalBooks.CLS_SubSet
            ' When the template exists, only the Id of this stored record is kept and the object
            ' itself is replaced.
            Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("REWORDS")

            Dim ObjBook As CLS_BookInfo
            ObjBook = New CLS_Book().GetBook("eClient")
            Dim _ObjBookAltaSocio As CLS_Template = New CLS_Template(ObjBook.TemplateId)
            ' Same AltaSocio template source as ALTA SOCIOS and SOCIOS INACTIVOS. The FilterId in
            ' the initializer comes from GetorCreateFilterSociosActivos, which saves the
            ' SociosActivos filter again on each call that reaches it.
            Dim TemplateSocioId As Integer = New CLS_Template("AltaSocio").Id
            If TemplateSocioId > 0 Then
                '///  no borrar esta linea ni la siguiente, ya que se esta creando el subconjunto y esta codigo es para la creacion de los subconjuntos.

                _subSE = New InternalBooks.CLS_SubsetInfo With {
                    .Id = If(_subSE Is Nothing, 0, _subSE.Id),
                    .AllowEdit = True,
                    .AllowNew = True,
                    .AllowDelete = False,
                    .Code = "REWORDS",
                    .DisplayEmailButton = False,
                    .DisplayExcelButton = False,
                    .DisplayPreviewButton = False,
                    .MultiSelect = True,
                    .SourceId = TemplateSocioId,
                    .FilterId = GetorCreateFilterSociosActivos(ObjBook.Id),
                    .SourceType = 2,
                    .Title = " REWORDS "
                }
            End If
            ' Save runs on every call, so changes to the settings above are written at the next
            ' start-up. With no record and no template there is nothing to save.
            If _subSE Is Nothing Then Return Nothing
            ' The Id is 0 for a record that is new and the stored Id otherwise; the id returned by
            ' Save replaces it in both cases.
            _subSE.Id = _subSB.Save(_subSE)
            ' Four buttons follow, each looked up by prompt on this subset id and saved only when
            ' absent. Buttons that already exist keep their stored code, type and parameters even
            ' if the values below change.
            If _subSE.Id > 0 Then
                Dim _EntityBO As New InternalBooks.CLS_Button
                Dim _EntitList As New List(Of EntityObjects.InternalBooks.CLS_ButtonInfo)
                Dim objConfigInfo As New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Movimientos"
                Dim _mConfig As EntityObjects.InternalBooks.CLS_ButtonInfo = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    objConfigInfo.Code = "TICKET"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SUBSET
                    ' SUBSET-type buttons store the target subset's id in OptionTypeId. If TICKET
                    ' was never created, reading .Id on Nothing fails, and the error surfaces with
                    ' the SUBSET_REWORDS prefix.
                    objConfigInfo.OptionTypeId = _subSB.GetSubSetConfiguration("TICKET").Id
                    ' Buttons of type SUBSET pass FILTER_PARM01, while buttons of type OPTION and
                    ' MINETRAFORM pass FILTER_RESP01.
                    objConfigInfo.MinetraParameters = "FILTER_PARM01=&CveCtaContable"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
                ' A fresh object is needed for each prompt, because reusing the previous one would
                ' carry its Code, OptionTypeId and saved Id into the next FindBy and Save.
                objConfigInfo = New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Estado de Cuenta"
                _mConfig = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    objConfigInfo.Code = "EDOCTA2"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.OPTION
                    ' Like the Ticket button, this OPTION button points at a report id, here
                    ' EstadoCuentaMensual.
                    objConfigInfo.OptionTypeId = ReportBAL.GetId("EstadoCuentaMensual")
                    objConfigInfo.MinetraParameters = "FILTER_RESP01=&CveCtaContable"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
                objConfigInfo = New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Alta Cargo"
                _mConfig = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    ' The "Alta Cargo" and "Alta Credito" buttons open forms (MINETRAFORM) and
                    ' pass "&Tarjeta" instead of "&CveCtaContable".
                    objConfigInfo.Code = "CM03"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.MINETRAFORM
                    ' MINETRAFORM buttons use the procedure ids read at the top of the function;
                    ' this one uses the CargoSocio entry.
                    objConfigInfo.OptionTypeId = ProcMovCargos.Id
                    objConfigInfo.MinetraParameters = "FILTER_RESP01=&Tarjeta"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
                objConfigInfo = New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Alta Credito"
                _mConfig = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    objConfigInfo.Code = "CM04"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.MINETRAFORM
                    ' Mirrors the Alta Cargo button, differing only in prompt, code and the
                    ' CreditoSocio procedure id.
                    objConfigInfo.OptionTypeId = ProcMovCreditos.Id
                    objConfigInfo.MinetraParameters = "FILTER_RESP01=&Tarjeta"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
            End If
            ' Returns the saved record, also when the template was missing but an existing record
            ' was saved back as stored.
            Return _subSE
        Catch ex As Exception
            ' Wrapped like SUBSET_TICKET, so a failed TICKET lookup reaches callers as a
            ' SUBSET_REWORDS message.
            Throw New Exception(String.Format("SUBSET_REWORDS: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Get-or-create like ALTA SOCIOS, except that a new record gets a FilterId from
    ''' GetorCreateFilterSociosInactivos; an existing record is returned without touching its
    ''' filter.
    ''' </summary>
    Public Function SUBSET_SOCIOSINACTIVOS() As InternalBooks.CLS_SubsetInfo
        Dim Subset As InternalBooks.CLS_SubsetInfo = Nothing
        Dim _subSB As New InternalBooks.CLS_SubSet
        Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("SOCIOS INACTIVOS")
        If _subSE IsNot Nothing Then
            Subset = _subSE
        Else
            Dim ObjBook As CLS_BookInfo
            ObjBook = New CLS_Book().GetBook("eClient")
            Dim _ObjBookAltaSocio As CLS_Template = New CLS_Template(ObjBook.TemplateId)
            Dim NewSourceId As Integer = New CLS_Template("AltaSocio").Id
            If NewSourceId > 0 Then
                '///  no borrar esta linea ni la siguiente, ya que se esta creando el subconjunto y esta codigo es para la creacion de los subconjuntos.

                _subSE = New InternalBooks.CLS_SubsetInfo
                _subSE.AllowEdit = True
                _subSE.AllowNew = True
                _subSE.ReadOnly = False
                _subSE.Code = "SOCIOS INACTIVOS"
                _subSE.DisplayEmailButton = False
                _subSE.DisplayExcelButton = True
                _subSE.DisplayPreviewButton = True
                _subSE.MultiSelect = True
                _subSE.SourceId = NewSourceId
                ' The filter is found or saved before the subset, so its id is ready when Save
                ' runs. The argument is the eClient book id, which the filter function turns back
                ' into a template id.
                _subSE.FilterId = GetorCreateFilterSociosInactivos(ObjBook.Id)
                _subSE.SourceType = 2
                _subSE.Title = "SOCIOS INACTIVOS"
                _subSE.Id = _subSB.Save(_subSE)
                Subset = _subSE
            End If
        End If
        Return Subset
    End Function

    ''' <summary>
    ''' Manages the subset coded SALDOS. Like REWORDS, it is rebuilt and saved on every call when
    ''' the API_TarjetasDineroElectronico report exists, keeping the stored Id so the same record is
    ''' written. Editing and adding rows are switched off here, while the other subsets allow both.
    ''' </summary>
    Public Function SUBSET_SOCIOS() As InternalBooks.CLS_SubsetInfo
        Try
            Dim _subSB As New InternalBooks.CLS_SubSet
            Dim _subSE As InternalBooks.CLS_SubsetInfo = _subSB.GetSubSetConfiguration("SALDOS")
            ' Only the Id of the returned report is used; SourceType 3 below marks a report
            ' source, as in SUBSET_TICKET.
            Dim NewSourceId As Integer = ReportBAL.GetReport("API_TarjetasDineroElectronico").Id

            If NewSourceId > 0 Then
                _subSE = New InternalBooks.CLS_SubsetInfo With {
                    .Id = If(_subSE Is Nothing, 0, _subSE.Id),
                    .AllowEdit = False,
                    .AllowNew = False,
                    .AllowDelete = False,
                    .Code = "SALDOS",
                    .DisplayEmailButton = False,
                    .DisplayExcelButton = True,
                    .DisplayPreviewButton = True,
                    .MultiSelect = True,
                    .SourceId = NewSourceId,
                    .SourceType = 3,
                    .Title = "SALDOS"
                }
            End If
            ' Nothing is returned only when the report id is 0 or less and no SALDOS record exists
            ' yet; an existing record with a missing report is saved back as stored.
            If _subSE Is Nothing Then Return Nothing
            _subSE.Id = _subSB.Save(_subSE)
            ' Two buttons are added when absent. Movimientos opens the TICKET subset and Estado de
            ' Cuenta runs EstadoCuentaMensual, as in REWORDS, except that Movimientos here uses
            ' code MOV02.
            If _subSE.Id > 0 Then
                Dim _EntityBO As New InternalBooks.CLS_Button
                Dim _EntitList As New List(Of EntityObjects.InternalBooks.CLS_ButtonInfo)
                Dim objConfigInfo As New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Movimientos"
                Dim _mConfig As EntityObjects.InternalBooks.CLS_ButtonInfo = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    objConfigInfo.Code = "MOV02"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.SUBSET
                    ' Needs TICKET to exist, for the same reason as in SUBSET_REWORDS.
                    objConfigInfo.OptionTypeId = _subSB.GetSubSetConfiguration("TICKET").Id
                    objConfigInfo.MinetraParameters = "FILTER_PARM01=&CveCtaContable"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
                objConfigInfo = New EntityObjects.InternalBooks.CLS_ButtonInfo
                objConfigInfo.ProgramName = "Minetra"
                objConfigInfo.ProgramSectionName = "Subconjunto"
                objConfigInfo.IdConfiguracion = _subSE.Id
                objConfigInfo.Prompt = "Estado de Cuenta"
                _mConfig = _EntityBO.FindBy(objConfigInfo)
                If _mConfig Is Nothing Then
                    objConfigInfo.Code = "EDOCTA2"
                    objConfigInfo.ProcessType = EntityObjects.InternalBooks.CLS_ButtonInfo.eType.Minetra
                    objConfigInfo.MinetraOptionType = LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects.CLS_OptionTypeInfo.eMinetraElement.OPTION
                    objConfigInfo.OptionTypeId = ReportBAL.GetId("EstadoCuentaMensual")
                    objConfigInfo.MinetraParameters = "FILTER_RESP01=&CveCtaContable"
                    objConfigInfo.Enabled = True
                    objConfigInfo.UpdateAfterExecution = True
                    objConfigInfo.Id = _EntityBO.Save(objConfigInfo)
                End If
            End If
            Return _subSE
        Catch ex As Exception
            ' The prefix follows the SALDOS subset code rather than the function name, so search
            ' for SALDOS when tracing these messages.
            Throw New Exception(String.Format("SUBSET_SALDOS: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Finds the filter described as SociosInactivos or starts a new one, sets its template and
    ''' selection, saves it and returns its id for SOCIOS INACTIVOS. The argument is a book id, used
    ''' only to read that book's TemplateId.
    ''' </summary>
    Public Function GetorCreateFilterSociosInactivos(ByVal SourceId As Integer) As Integer
        Try
            Dim TemplateId As Integer = New CLS_Book().GetBook(SourceId).TemplateId
            Dim IdFilter As Integer = 0
            Dim Filtro As New InternalBooks.CLS_TemplateFilters
            Filtro.FilterDescription = "SociosInactivos"
            ' Only FilterDescription is set on the search object, so any filter with that
            ' description matches; when several match, the first one returned is reused.
            Dim collectfilters As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(Filtro)
            If collectfilters IsNot Nothing AndAlso collectfilters.Count > 0 Then
                Filtro = collectfilters(0)
            End If
            ' These assignments run for both found and new filters, so each call sets the template
            ' and selection again before Save.
            Filtro.TemplateId = TemplateId
            ' This filter selects Cancelado = 1; the SociosActivos filter selects 0.
            Filtro.FilterSelection = "[Cancelado] = 1"
            Dim filtro1 As New CLS_TemplateFilters_Detail
            filtro1.VariableName = "@ftro1"
            filtro1.Concatena = "Y"
            filtro1.FieldName = "Cancelado"
            filtro1.FieldDescription = "Cancelado"
            filtro1.FieldBookType = "Cancelado"
            filtro1.SectionType = "E"
            filtro1.Operator = "="
            filtro1.DefValue = "1"
            filtro1.Ask = False
            IdFilter = Filtro.Save()
            ' A found filter keeps its own FilterId, for example 12, which is returned even if
            ' Save returns something else. A new filter still has FilterId 0 here, so the id
            ' returned by Save is used instead.
            Return If(Filtro.FilterId = 0, IdFilter, Filtro.FilterId)
        Catch ex As Exception
            ' Errors go back to the caller, so a failed filter stops SUBSET_SOCIOSINACTIVOS before
            ' its subset is saved.
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Same steps as GetorCreateFilterSociosInactivos, for the SociosActivos filter that
    ''' SUBSET_REWORDS uses; it selects Cancelado = 0.
    ''' </summary>
    Public Function GetorCreateFilterSociosActivos(ByVal SourceId As Integer) As Integer
        Try
            Dim TemplateId As Integer = New CLS_Book().GetBook(SourceId).TemplateId
            Dim IdFilter As Integer = 0
            Dim Filtro As New InternalBooks.CLS_TemplateFilters
            Filtro.FilterDescription = "SociosActivos"
            Dim collectfilters As List(Of InternalBooks.CLS_TemplateFilters) = InternalBooks.CLS_TemplateFilters.FindBy(Filtro)
            If collectfilters IsNot Nothing AndAlso collectfilters.Count > 0 Then
                Filtro = collectfilters(0)
            End If
            Filtro.TemplateId = TemplateId
            Filtro.FilterSelection = "[Cancelado] = 0"
            Dim filtro1 As New CLS_TemplateFilters_Detail
            filtro1.VariableName = "@ftro1"
            filtro1.Concatena = "Y"
            filtro1.FieldName = "Cancelado"
            filtro1.FieldDescription = "Cancelado"
            filtro1.FieldBookType = "Cancelado"
            filtro1.SectionType = "E"
            filtro1.Operator = "="
            filtro1.DefValue = "0"
            filtro1.Ask = False
            ' The detail list is replaced by a new one holding only this Cancelado condition, so
            ' details already on a found filter are not in the object that gets saved.
            Filtro.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
            Filtro.FilterCollection.Add(filtro1)
            IdFilter = Filtro.Save()
            Return If(Filtro.FilterId = 0, IdFilter, Filtro.FilterId)

        Catch ex As Exception
            ' Errors go back to the caller, so a failed filter stops SUBSET_REWORDS inside its
            ' initializer, before the subset is saved.
            Throw ex
        End Try
    End Function
#End Region

End Class

End Namespace
