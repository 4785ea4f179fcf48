' Sets up the electronic-money module inside the host eBook framework.
' ExecuteAssemblyBookStructure runs the install in order: base setup, then stored procedures,
' views, reports and subsets, then the eClient checks, then the fiscal-regime and CFDI-use catalog
' seeding, then the menu and finally the ribbon. The ribbon step looks up menu options by caption,
' so it depends on VerifyDEMenu having created them first. GetDefaultBookStruct separately
' supplies the module's book definitions, each tagged with m_AssemblyName, which is also the
' ProgramCode under which the menu is stored and searched. Each method that catches an error
' writes it to the console and rethrows a plain Exception prefixed with the class and method name.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.DineroElectronico.BussinesLayer.CLS_eClientBAL

Namespace BussinesLayer

    ''' <summary>
    ''' Supplies the CLS_AssemblyStructure hooks for name, description, icon, URL, default books and
    ''' the install routine. Within this class, the two public Verify methods are called only from
    ''' ExecuteAssemblyBookStructure.
    ''' </summary>
    Public Class CLS_ChkDE_BAL
        Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure



        ''' <summary>
        ''' Serves both as the display name returned by GetAssemblyName and as the ProgramCode that
        ''' VerifyDEMenu writes and searches. If it changes, it no longer matches the ProgramCode of
        ''' menu items created earlier, and the existence check sees no menu.
        ''' </summary>
        Const m_AssemblyName As String = "Dinero Electrónico"
        Const m_AssemblyDescription As String = "Módulo Dinero Electrónico."
        Const mDefaultDE As String = "dineroelectronico.exe"
        Public ApplicationPath As String = ""

#Region " Overrides "

        ''' <summary>
        ''' The steps run strictly in sequence, and any exception is wrapped and rethrown. A failure
        ''' at one step therefore leaves every later step undone, including the menu and ribbon. No
        ''' Return statement is reached, so the Integer result is the default 0.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer

            Try
                ' The base implementation runs before any module-specific objects are created.
                MyBase.ExecuteAssemblyBookStructure()

                ' Shows the DevExpress wait form over a new Form. Every later status update tests
                ' IsSplashFormVisible first, so those updates do nothing when the form is not up.
                DevExpress.XtraSplashScreen.SplashScreenManager.ShowForm(New Form, GetType(CoreFoundation.WaitForm1), True, True, False)


                Dim mProceduresDE As BusinessLayer.CLS_PROCEDURESDE = New BusinessLayer.CLS_PROCEDURESDE
                mProceduresDE.CreateProcedures()

                'Vistas
                Dim mViewDE As BusinessLayer.CLS_VIEWSBAL = New BusinessLayer.CLS_VIEWSBAL()
                mViewDE.CreateViewsDE()

                'Reportes 
                Dim mReports As BusinessLayer.CLS_REPORTSDEBAL = New BusinessLayer.CLS_REPORTSDEBAL()
                ' Reports and subsets are created here, before VerifyDEMenu runs. VerifyDEMenu
                ' resolves both by name, through CLS_ReportBAL.GetId and
                ' CLS_SubSet.GetSubSetConfiguration.
                mReports.CreateReports()

                ' Subsets
                Dim mSubSets As New BusinessLayer.CLS_SUBSETSBAL()
                mSubSets.CreateSubsetDE()

                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando funciones de eclient...")
                End If
                Dim clseclient As New CLS_eClientBAL()
                ' Runs three separate checks on the same CLS_eClientBAL instance: the trigger, the
                ' default stored procedure and the default function.
                clseclient.VerifyTrigger()
                clseclient.VerifyDefaultStored()
                clseclient.VerifyDefaultFuction()

                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando datos de incio...")
                End If

                Dim regimen As CLS_DE_RegimenFiscalBAL = New CLS_DE_RegimenFiscalBAL()
                ' The two catalog classes seeded here, CLS_DE_RegimenFiscalBAL and
                ' CLS_DE_UsoCFDIBAL, also contribute book structures in GetDefaultBookStruct.
                regimen.FillDataBase()

                Dim usoCFDi As CLS_DE_UsoCFDIBAL = New CLS_DE_UsoCFDIBAL()
                usoCFDi.FillDataBase()

                ' Menus 
                VerifyDEMenu()
                ' Ribbons
                VerifyDERibbon()

            Catch ex As Exception
                ' The nested Verify methods already prefix their own names. A menu failure
                ' therefore surfaces with both prefixes, for example
                ' "CLS_ChkDE_BAL.ExecuteAssemblyBookStructure: CLS_ChkDE_BAL.VerifyDEMenu: …". The
                ' new exception carries only that text, with no inner exception attached.
                Dim mMessage As String = String.Format("CLS_ChkDE_BAL.ExecuteAssemblyBookStructure: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New System.Exception(mMessage)
            End Try

        End Function

        Public Overrides Function GetAssemblyDescription() As String

            ' Returns a fixed constant, so the description never varies per installation.
            Return m_AssemblyDescription

        End Function

        Public Overrides Function GetAssemblyName() As String

            Return m_AssemblyName

        End Function

        ''' <summary>
        ''' Builds a new list on every call. It holds fourteen entries, one per book, in the order
        ''' added: module catalogs, prospects, points of sale, cards, tickets, eClient, config,
        ''' points sales and points usage, then two framework default books. Each entry comes from
        ''' that class's GetBookStructure, called with m_AssemblyName.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

            Try
                Dim list As List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure) = New List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)

                'tarjetas
                Dim mTarCred As New CLS_DE_CarYCredBAL
                list.Add(mTarCred.GetBookStructure(m_AssemblyName))

                'giros
                Dim mGiros As CLS_DE_GiroBAL = New CLS_DE_GiroBAL()
                list.Add(mGiros.GetBookStructure(m_AssemblyName))

                'Regimen Fiscal
                Dim regimen As CLS_DE_RegimenFiscalBAL = New CLS_DE_RegimenFiscalBAL()
                list.Add(regimen.GetBookStructure(m_AssemblyName))
                'Uso CFDI
                Dim uso As CLS_DE_UsoCFDIBAL = New CLS_DE_UsoCFDIBAL()
                list.Add(uso.GetBookStructure(m_AssemblyName))

                Dim _CLS_ProspectosBAL As CLS_ProspectosBAL = New CLS_ProspectosBAL()
                list.Add(_CLS_ProspectosBAL.GetBookStructure(m_AssemblyName))

                Dim _CLS_PuntosDeVentaBAL As CLS_PuntosDeVentaBAL = New CLS_PuntosDeVentaBAL()
                list.Add(_CLS_PuntosDeVentaBAL.GetBookStructure(m_AssemblyName))

                Dim _CLS_TarjetasDineroElectrBAL As CLS_TarjetasDineroElectrBAL = New CLS_TarjetasDineroElectrBAL()
                list.Add(_CLS_TarjetasDineroElectrBAL.GetBookStructure(m_AssemblyName))

                Dim _CLS_TicketBAL As CLS_TicketBAL = New CLS_TicketBAL()
                list.Add(_CLS_TicketBAL.GetBookStructure(m_AssemblyName))

                ' eClient
                Dim clsEClienBal As New CLS_eClientBAL()
                list.Add(clsEClienBal.GetBookStructure(m_AssemblyName))

                'DE_Config
                Dim clsDeConfigBal As New CLS_DE_ConfigBAL()
                list.Add(clsDeConfigBal.GetBookStructure(m_AssemblyName))

                ' Puntos: facturas que otorgaron puntos y consumos con puntos
                list.Add(New CLS_DE_VentasBAL().GetBookStructure(m_AssemblyName))
                list.Add(New CLS_DE_UsoPuntosBAL().GetBookStructure(m_AssemblyName))

                ' Poliza de eClient
                Dim mPolizaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_PolizaBAL("ePoliza")
                ' The framework's default policy class is constructed with the name "ePoliza". The
                ' module's own BAL classes above take no constructor arguments.
                list.Add(mPolizaBAL.GetBookStructure(m_AssemblyName))

                Dim mCtaContaBAL As New CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CuentaContableBAL
                ' The framework's chart-of-accounts default book, also registered under this
                ' module's name.
                list.Add(mCtaContaBAL.GetBookStructure(m_AssemblyName))


                Return list

            Catch ex As Exception
                ' If any single GetBookStructure call fails, the whole list is abandoned, so
                ' callers never receive a partial result.
                Dim mMessage As String = String.Format("CLS_ChkDE_BAL.GetDefaultBookStruct: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New System.Exception(mMessage)
            End Try


        End Function

#End Region


        ''' <summary>
        ''' Creates the module's menu tree only when no top-level item (ParentId 0) exists for
        ''' ProgramCode m_AssemblyName. Once such an item exists, the method changes nothing.
        ''' Options added here later are therefore never applied to installations that already have
        ''' the menu.
        ''' </summary>
        Public Sub VerifyDEMenu()

            Try
                If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                    DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Contruyendo el menu...")
                End If

                ' Verificar que el usuario pueda accesar al menu  
                Dim mMenu As New CoreFoundation.Estuder.EntityObjects.CLS_MenuInfo
                mMenu.ProgramCode = m_AssemblyName
                mMenu.ParentId = 0
                Dim menuBal As New CoreFoundation.Estuder.BusinessLayer.CLS_MENU
                Dim mResultListMenu = menuBal.FindBy(mMenu)

                Dim _CLS_Report As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

                ' A Nothing result and an empty result are both treated as "menu not yet created".
                If mResultListMenu Is Nothing OrElse mResultListMenu.Count = 0 Then

                    ' Loaded by name and used below as the VISTA target of the "Alta de Socio"
                    ' option.
                    Dim mTemplate As New CoreFoundation.eBook.BusinessLayer.CLS_Template("AltaSocio")

                    Dim mBook As New CoreFoundation.eBook.BusinessLayer.CLS_Book()
                    Dim clseClient = mBook.GetBook(CLS_MetaModel.dbTable.Utilidades)


                    Dim mTemplateClient As New CoreFoundation.eBook.BusinessLayer.CLS_Template(clseClient.TemplateId)


                    ' Crear menu item

                    Dim mTemplateParam = New CoreFoundation.eBook.BusinessLayer.CLS_Template(CLS_MetaModel.dbTable.gConfig)

                    ' Crear opciones
                    'Menu Socio

                    Dim nMenuItemIdSocio = menuBal.CreateMenuItem(0, "Socio", "", m_AssemblyName)

                    ' Each option gets a target type ("REPORTE", "SUBSET" or "VISTA") and the Id
                    ' of that target. Report Ids are resolved by report name at call time, which
                    ' relies on ExecuteAssemblyBookStructure having created the reports earlier.
                    menuBal.CreateMenuOption(nMenuItemIdSocio, "Movimientos", "", "REPORTE", _CLS_Report.GetId("MovimientosUsuario"), Nothing, "", m_AssemblyName, "N11")
                    menuBal.CreateMenuOption(nMenuItemIdSocio, "Estado de Cuenta", "", "REPORTE", _CLS_Report.GetId("EstadodeCuentaMensualUsuario"), Nothing, "", m_AssemblyName, "N12")


                    ''Menu Reward
                    Dim nMenuItemIdReward = menuBal.CreateMenuItem(0, "Reward", "", m_AssemblyName)

                    ' Each subset option constructs a new CLS_SubSet only to resolve a
                    ' configuration Id from the subset name, for example "SALDOS".
                    menuBal.CreateMenuOption(nMenuItemIdReward, "Saldos", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("SALDOS").Id, Nothing, "", m_AssemblyName, "N21")
                    menuBal.CreateMenuOption(nMenuItemIdReward, "Socios", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("REWORDS").Id, Nothing, "", m_AssemblyName, "N22")
                    menuBal.CreateMenuOption(nMenuItemIdReward, "Alta de Socio", "", "VISTA", mTemplate.Id, Nothing, "", m_AssemblyName, "N23")
                    menuBal.CreateMenuOption(nMenuItemIdReward, "Prospectos", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("PROSPECTOS").Id, Nothing, "", m_AssemblyName, "N24")

                    ''Menu Configuracion
                    Dim nMenuItemIdConfiguracion = menuBal.CreateMenuItem(0, "Configuración", "", m_AssemblyName)
                    ' This parameter template is built from CLS_MetaModel.dbTable.gConfig rather
                    ' than looked up by template name.
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Proveedor Tarjetas", "", "VISTA", mTemplateParam.Id, Nothing, "", m_AssemblyName, "N31")
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Hoteles", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("PUNTOSVENTA").Id, Nothing, "", m_AssemblyName, "N32")
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Giros", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("GIROS").Id, Nothing, "", m_AssemblyName, "N33")
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Uso CFDI", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("USOCFDI").Id, Nothing, "", m_AssemblyName, "N34")
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Regimen Fiscal", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("REGIMEN FISCAL").Id, Nothing, "", m_AssemblyName, "N35")
                    menuBal.CreateMenuOption(nMenuItemIdConfiguracion, "Pool de tarjetas", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("POOL_TARJETAS").Id, Nothing, "", m_AssemblyName, "N36")

                    ' Audidorias
                    Dim nMenuItemIdAuditorias = menuBal.CreateMenuItem(nMenuItemIdConfiguracion, "Auditorias", "", m_AssemblyName)
                    ' Auditorias is created as a sub-item of Configuración, with parent
                    ' nMenuItemIdConfiguracion. VerifyDERibbon instead places its Auditorias
                    ' section directly under the module node.
                    menuBal.CreateMenuOption(nMenuItemIdAuditorias, "Tarjetas Duplicadas", "", "REPORTE", _CLS_Report.GetId("API_TarjetasDuplicadas"), Nothing, "", m_AssemblyName, "N38")
                    menuBal.CreateMenuOption(nMenuItemIdAuditorias, "Socios Inactivos", "", "SUBSET", (New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet).GetSubSetConfiguration("SOCIOS INACTIVOS").Id, Nothing, "", m_AssemblyName, "N39")
                    menuBal.CreateMenuOption(nMenuItemIdAuditorias, "Tarjetas disponibles asignadas", "", "REPORTE", _CLS_Report.GetId("API_TarjetasDisponiblesAsignadas"), Nothing, "", m_AssemblyName, "N40")


                End If

            Catch ex As Exception
                Dim mMessage As String = String.Format("CLS_ChkDE_BAL.VerifyDEMenu: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New System.Exception(mMessage)
            End Try

        End Sub

        ''' <summary>
        ''' Adds the module's ribbon tree unless a row with Description or ProgramCode "DINERO
        ''' ELECTRÓNICO" already exists. The tree has three levels: the module node (ItemType 0),
        ''' four sections (ItemType 1) whose ParentId is the module node, and option entries
        ''' (ItemType 2) under each section that point to menu options through MenuOptionId.
        ''' </summary>
        Public Sub VerifyDERibbon()
            If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
                DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Construyendo accesos directos...")
            End If

            Dim nParentIdModulo, nParentId As Integer

            Dim mbal As New CoreFoundation.Estuder.BusinessLayer.CLS_RibbonConfiguration
            Dim _RibbonConfig As CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo

            ' GetSimpleTable runs outside the Try, so a failure here propagates as-is, without the
            ' method-name prefix.
            Dim list As DataTable = mbal.GetSimpleTable

            Try
                ' The whole tree is inserted in one pass with no cleanup on error. If it fails
                ' partway, the module node remains, and every later run sees it and skips the
                ' entire build.
                If list.Select("Description = 'DINERO ELECTRÓNICO' Or ProgramCode = 'DINERO ELECTRÓNICO'").Length <= 0 Then
                    '  *** NODO PARENT ***
                    ' 0 = nodo padre, 1 = nodo hijo
                    _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    _RibbonConfig.Descripcion = "DINERO ELECTRÓNICO"
                    _RibbonConfig.ParentId = 0
                    _RibbonConfig.Order = 0
                    _RibbonConfig.ItemType = 0

                    _RibbonConfig.ProgramCode = "DINERO ELECTRÓNICO"

                    ' The value InsertParent returns becomes the ParentId of each of the four
                    ' sections.
                    nParentIdModulo = mbal.InsertParent(_RibbonConfig)

                    ' Seccion Socio

                    _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    _RibbonConfig.Descripcion = "Socio"
                    _RibbonConfig.ParentId = nParentIdModulo
                    _RibbonConfig.Order = 0
                    _RibbonConfig.ItemType = 1
                    _RibbonConfig.ProgramCode = "Socio"
                    ' nParentId is reused for every section. It holds the id of the section
                    ' inserted last, and the loop that follows attaches its options to that
                    ' section.
                    nParentId = mbal.InsertParent(_RibbonConfig)


                    Dim listSocio As New List(Of String)
                    listSocio.Add("Movimientos")
                    listSocio.Add("Estado de Cuenta")

                    ' Fetched once, after the menu exists, and shared by all four loops. Each name
                    ' below is matched against the Opcion column; column 0 of the matching row
                    ' gives the menu option id and column 1 gives the caption. The names in these
                    ' lists are the same captions passed to CreateMenuOption in VerifyDEMenu.
                    Dim dtOpciones As DataTable = mbal.GetOptionMenu()
                    For Each opc As String In listSocio
                        _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        ' If no row matches, Select returns an empty array and GetValue(0) throws
                        ' IndexOutOfRangeException. The catch wraps that exception, and any
                        ' entries inserted before it stay in place.
                        Dim row1 As DataRow = dtOpciones.Select(String.Format("Opcion = '{0}'", opc)).GetValue(0)
                        Dim menuItemID As Integer = row1(0)
                        Dim DescripcionMenuItem As String = row1(1)
                        _RibbonConfig.Descripcion = DescripcionMenuItem
                        _RibbonConfig.ItemType = 2
                        _RibbonConfig.MenuOptionId = menuItemID
                        _RibbonConfig.Order = 0
                        _RibbonConfig.ParentId = nParentId
                        ' The option entries carry their section's name as ProgramCode, not the
                        ' module's name.
                        _RibbonConfig.ProgramCode = "Socio"

                        mbal.InsertChild(_RibbonConfig)
                    Next


                    ' Seccion Reward

                    _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    _RibbonConfig.Descripcion = "Reward"
                    _RibbonConfig.ParentId = nParentIdModulo
                    _RibbonConfig.Order = 0
                    _RibbonConfig.ItemType = 1
                    _RibbonConfig.ProgramCode = "Reward"
                    nParentId = mbal.InsertParent(_RibbonConfig)


                    Dim listReward As New List(Of String)
                    listReward.Add("Saldos")
                    listReward.Add("Socios")
                    listReward.Add("Alta de Socio")
                    listReward.Add("Prospectos")
                    For Each opc As String In listReward
                        _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim row1 As DataRow = dtOpciones.Select(String.Format("Opcion = '{0}'", opc)).GetValue(0)
                        Dim menuItemID As Integer = row1(0)
                        Dim DescripcionMenuItem As String = row1(1)
                        _RibbonConfig.Descripcion = DescripcionMenuItem
                        _RibbonConfig.ItemType = 2
                        _RibbonConfig.MenuOptionId = menuItemID
                        _RibbonConfig.Order = 0
                        _RibbonConfig.ParentId = nParentId
                        _RibbonConfig.ProgramCode = "Reward"
                        mbal.InsertChild(_RibbonConfig)
                    Next


                    ' Seccion Configuracion
                    _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    _RibbonConfig.Descripcion = "Configuración"
                    _RibbonConfig.ParentId = nParentIdModulo
                    _RibbonConfig.Order = 0
                    _RibbonConfig.ItemType = 1
                    _RibbonConfig.ProgramCode = "Configuración"
                    nParentId = mbal.InsertParent(_RibbonConfig)


                    Dim listConfig As New List(Of String)
                    ' "Proveedor Tarjetas", which exists in the menu's Configuración group, gets
                    ' no ribbon entry because it is absent from this list.
                    listConfig.Add("Hoteles")
                    listConfig.Add("Giros")
                    listConfig.Add("Uso CFDI")
                    listConfig.Add("Regimen Fiscal")
                    listConfig.Add("Pool de tarjetas")
                    For Each opc As String In listConfig
                        _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim row As DataRow = dtOpciones.Select(String.Format("Opcion = '{0}'", opc)).GetValue(0)
                        Dim menuItemID As Integer = row(0)
                        Dim DescripcionMenuItem As String = row(1)
                        _RibbonConfig.Descripcion = DescripcionMenuItem
                        _RibbonConfig.ItemType = 2
                        _RibbonConfig.MenuOptionId = menuItemID
                        _RibbonConfig.Order = 0
                        _RibbonConfig.ParentId = nParentId
                        _RibbonConfig.ProgramCode = "Configuración"
                        mbal.InsertChild(_RibbonConfig)
                    Next

                    'Auditorias
                    _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                    _RibbonConfig.Descripcion = "Auditorias"
                    _RibbonConfig.ParentId = nParentIdModulo
                    _RibbonConfig.Order = 0
                    _RibbonConfig.ItemType = 1
                    _RibbonConfig.ProgramCode = "Auditorias"
                    nParentId = mbal.InsertParent(_RibbonConfig)

                    Dim listAuditorias As New List(Of String)
                    listAuditorias.Add("Tarjetas Duplicadas")
                    listAuditorias.Add("Socios Inactivos")
                    listAuditorias.Add("Tarjetas disponibles asignadas")
                    For Each opc As String In listAuditorias
                        _RibbonConfig = New CoreFoundation.Estuder.EntityObjects.CLS_RibbonConfigurationInfo
                        Dim row As DataRow = dtOpciones.Select(String.Format("Opcion = '{0}'", opc)).GetValue(0)
                        Dim menuItemID As Integer = row(0)
                        Dim DescripcionMenuItem As String = row(1)
                        _RibbonConfig.Descripcion = DescripcionMenuItem
                        _RibbonConfig.ItemType = 2
                        _RibbonConfig.MenuOptionId = menuItemID
                        _RibbonConfig.Order = 0
                        _RibbonConfig.ParentId = nParentId
                        _RibbonConfig.ProgramCode = "Auditorias"
                        mbal.InsertChild(_RibbonConfig)
                    Next


                End If

            Catch ex As Exception
                Dim mMessage As String = String.Format("CLS_ChkDE_BAL.VerifyDERibbon: {0}", ex.Message)
                Console.WriteLine(mMessage)
                Throw New System.Exception(mMessage)
            End Try

        End Sub

        Public Overrides Function GetAssemblyIcon() As Image

            ' No icon is supplied for the module.
            Return Nothing

        End Function

        Public Overrides Function GetAssemblyUrl() As String
            ' No URL is supplied; callers receive String.Empty rather than Nothing.
            Return String.Empty
        End Function

    End Class

End Namespace
