' Defines the form layouts of three named views and saves each one through the eBOOK view objects:
' "vista_interfaz" and "AltaSocio" on the "eClient" book, and "gConfig" on the "ConfiguracionDE"
' book. Each builder method follows the same path. It looks up the book by name, loads the book's
' template as the parent, reuses the Id of an existing template that has the view's name, places a
' fixed list of fields at fixed coordinates, and saves. CreateViewsDE runs the three builders in a
' fixed order. No state is shared between them, because each method builds its own objects.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer
''' <summary>
''' Holds no fields. Every builder creates its own view, book and template objects, so the methods
''' can be called on their own or in any order.
''' </summary>
Public Class CLS_VIEWSBAL
    ''' <summary>
    ''' Needs no setup, because nothing is stored on the instance.
    ''' </summary>
    Public Sub New()
    End Sub
   ''' <summary>
   ''' Runs the three view builders one after another and discards the Ids they return. Each builder
   ''' throws when its Save fails, and that exception leaves this method. A failure in ViewInterfaz
   ''' therefore stops AltaSocio and gConfig from being built during that call.
   ''' </summary>
   Public Sub CreateViewsDE()
        ' Updates the DevExpress wait form text only when a splash form is already showing.
        ' Without this check, the description call would run with no wait form to update.
        If DevExpress.XtraSplashScreen.SplashScreenManager.Default.IsSplashFormVisible Then
            DevExpress.XtraSplashScreen.SplashScreenManager.Default.SetWaitFormDescription("Verificando vistas...")
        End If

        '''' ---- Vistas ------------
        Call ViewInterfaz()
        ' Runs after ViewInterfaz but does not use its result; AltaSocio repeats the same lookups
        ' and layout and adds three more fields.
        Call Alta_socio()
        call General_Config()
   End Sub

   ''' <summary>
   ''' Builds the "vista_interfaz" layout on the "eClient" template and returns the Id that Save
   ''' gives back. Fields whose names are not in _Fields2 are left exactly as the template has them,
   ''' and only listed fields get ActualizaChecka set.
   ''' </summary>
   Public Function ViewInterfaz() As Integer

        ' Starts as a fresh view object. Its Id is replaced by an existing template's Id when one
        ' is found, and again by the value that Save returns.
        Dim _View As New eBOOK.BusinessLayer.CLS_View
        'Identificacion del libro
        Dim book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _
            New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eClient")
        'Identificación de la Planilla
        Dim _Template_Factura As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template(book.TemplateId)
        'Identificacion de la vista
        Dim _Template_Vista As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template("vista_interfaz")


        ' Uses the same text as the name passed to CLS_Template below, so the view is matched to
        ' that template by this string. Changing one of the two without the other breaks that
        ' link.
        _View.Description = "vista_interfaz"
        ' Starts from the full field set of the book's template. The loop below edits the field
        ' objects reached through _View.Fields, and Save then receives every field, changed or
        ' not.
        _View.Fields = _Template_Factura.Fields
        _View.BookId = book.Id
        ' Records the book's template as the parent of this view, next to the BookId taken from
        ' the same book lookup.
        _View.ParentTemplate = _Template_Factura.Id

        ' Only a positive Id counts as an existing view. In that case the view keeps the existing
        ' Id; otherwise _View.Id stays at the value a new CLS_View starts with.
        If _Template_Vista IsNot Nothing AndAlso _Template_Vista.Id > 0 Then
            _View.Id = _Template_Vista.Id
        End If
        ' Names the 24 template fields that this view lays out. The match is done with
        ' Enumerable.Contains on strings, which is exact and case-sensitive, so "rfc" would not
        ' match "RFC". The order here follows the Coord_Y order of the cases below.
        Dim _Fields2() As String = {"Tarjeta", "RFC", "RazonSocial", "NombreComercial",
            "Email", "Telefono", "CodigoPostal", "Municipio", "Estado", "Pais", "Colonia",
            "Calle", "NoExterior", "NoInterior", "ClaveHotel", "GiroSocio", "UsoCFDI",
            "RegimenFiscalReceptor", "CuentaContable", "Estatus", "Cancelado",
            "MensajeAlta", "Usuario", "Origen"
        }

        ' Runs once per template field, so fields that are missing from the template are simply
        ' skipped. A name in _Fields2 with no matching field produces no error.
        For Each _Template_Factura_Rg As eBOOK.BusinessLayer.CLS_Template_Fields In _View.Fields
            ' The filter limits all changes to listed fields. Unlisted fields keep their template
            ' position, visibility and ActualizaChecka value.
            If _Fields2.Contains(_Template_Factura_Rg.FieldName) Then
                ' Each case puts its field in a single column at X = 5, marks it as a key field,
                ' sets TabIndex 1, makes it visible and gives it a display label.
                Select Case _Template_Factura_Rg.FieldName
                    Case "Tarjeta"
                        _Template_Factura_Rg.Coord_Y = 5
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Tarjeta"
                        _Template_Factura_Rg.Description = "Tarjeta"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RFC"
                        ' Rows are 21 units apart, starting at Y = 5. For example, RFC is the
                        ' second entry, so its Y is 5 + 1 × 21 = 26. Inserting a field in the
                        ' middle means shifting every later Y by 21.
                        _Template_Factura_Rg.Coord_Y = 26
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RFC"
                        _Template_Factura_Rg.Description = "RFC"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RazonSocial"
                        _Template_Factura_Rg.Coord_Y = 47
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RazonSocial"
                        _Template_Factura_Rg.Description = "Razon Social"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NombreComercial"
                        _Template_Factura_Rg.Coord_Y = 68
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NombreComercial"
                        _Template_Factura_Rg.Description = "Nombre Comercial"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Email"
                        _Template_Factura_Rg.Coord_Y = 89
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Email"
                        _Template_Factura_Rg.Description = "Email"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Telefono"
                        _Template_Factura_Rg.Coord_Y = 110
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Telefono"
                        _Template_Factura_Rg.Description = "Telefono"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "CodigoPostal"
                        _Template_Factura_Rg.Coord_Y = 131
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "CodigoPostal"
                        _Template_Factura_Rg.Description = "Codigo Postal"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Municipio"
                        _Template_Factura_Rg.Coord_Y = 152
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Municipio"
                        _Template_Factura_Rg.Description = "Municipio"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Estado"
                        _Template_Factura_Rg.Coord_Y = 173
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Estado"
                        _Template_Factura_Rg.Description = "Estado"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Pais"
                        _Template_Factura_Rg.Coord_Y = 194
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Pais"
                        _Template_Factura_Rg.Description = "Pais"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Colonia"
                        _Template_Factura_Rg.Coord_Y = 215
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Colonia"
                        _Template_Factura_Rg.Description = "Colonia"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Calle"
                        _Template_Factura_Rg.Coord_Y = 236
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Calle"
                        _Template_Factura_Rg.Description = "Calle"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NoExterior"
                        _Template_Factura_Rg.Coord_Y = 257
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NoExterior"
                        _Template_Factura_Rg.Description = "No. Exterior"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NoInterior"
                        _Template_Factura_Rg.Coord_Y = 278
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NoInterior"
                        _Template_Factura_Rg.Description = "No. interior"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "ClaveHotel"
                        _Template_Factura_Rg.Coord_Y = 299
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "ClaveHotel"
                        _Template_Factura_Rg.Description = "Clave Hotel"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "GiroSocio"
                        ' The field named GiroSocio binds to "Giro", not to its own name. Its row
                        ' is 5 + 15 × 21 = 320.
                        _Template_Factura_Rg.Coord_Y = 320
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Giro"
                        _Template_Factura_Rg.Description = "Giro"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "UsoCFDI"
                        _Template_Factura_Rg.Coord_Y = 341
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "UsoCFDI"
                        _Template_Factura_Rg.Description = "Uso CFDI"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RegimenFiscalReceptor"
                        _Template_Factura_Rg.Coord_Y = 362
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RegimenFiscalReceptor"
                        _Template_Factura_Rg.Description = "Regimen Fiscal"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "CuentaContable"
                        _Template_Factura_Rg.Coord_Y = 383
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        ' The binding name "CveCtaContable" differs from the field name
                        ' CuentaContable, so renaming one does not follow the other.
                        _Template_Factura_Rg.BindingField = "CveCtaContable"
                        _Template_Factura_Rg.Description = "Cuenta Contable"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Estatus"
                        _Template_Factura_Rg.Coord_Y = 404
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Estatus"
                        _Template_Factura_Rg.Description = "Estatus"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Cancelado"
                        _Template_Factura_Rg.Coord_Y = 425
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Cancelado"
                        _Template_Factura_Rg.Description = "Cancelado"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "MensajeAlta"
                        _Template_Factura_Rg.Coord_Y = 446
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "MensajeAlta"
                        _Template_Factura_Rg.Description = "Mensaje Alta"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Usuario"
                        _Template_Factura_Rg.Coord_Y = 467
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        ' The field named Usuario binds to "UsrSocio" while its label stays
                        ' "Usuario".
                        _Template_Factura_Rg.BindingField = "UsrSocio"
                        _Template_Factura_Rg.Description = "Usuario"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Origen"
                        ' Origen is the 24th and last entry, so it sits lowest at 5 + 23 × 21 =
                        ' 488.
                        _Template_Factura_Rg.Coord_Y = 488
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Origen"
                        _Template_Factura_Rg.Description = "Origen"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                End Select
                ' Set for every field that passed the _Fields2 filter, after the Select Case,
                ' whatever case handled it.
                _Template_Factura_Rg.ActualizaChecka = True
            End If
        Next

        ' Only Save is inside this Try. Failures from GetBook, from reading book.TemplateId or
        ' from the template constructors leave the method unwrapped.
        Try
            _View.Id = _View.Save()
        Catch ex As Exception
            ' Rethrows with the method name in front of the original message. Only ex.Message is
            ' carried into the new exception, not the original exception object.
            Throw New Exception(String.Format("CLS_VIEWSBAL.ViewInterfaz(): {0}", ex.Message))

        End Try

        ' Returns the Id that Save produced, which is also stored on _View.
        Return _View.Id
    End Function

    ''' <summary>
    ''' Builds the "AltaSocio" layout on the same "eClient" template used by ViewInterfaz. It uses
    ''' the same 24 field positions and adds IdUserBio, ResultBio and PassBio at the bottom, and
    ''' returns the saved Id.
    ''' </summary>
    Public Function Alta_socio() As Integer

        Dim _View As New eBOOK.BusinessLayer.CLS_View
        'Identificacion del libro
        Dim book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _
            New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("eClient")
        'Identificación de la Planilla
        Dim _Template_Factura As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template(book.TemplateId)
        'Identificacion de la vista
        Dim _Template_Vista As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template("AltaSocio")


        ' This text must match the "AltaSocio" name given to CLS_Template above for the
        ' existing-view Id to be reused.
        _View.Description = "AltaSocio"
        _View.Fields = _Template_Factura.Fields
        _View.BookId = book.Id
        _View.ParentTemplate = _Template_Factura.Id

        ' As in ViewInterfaz, only a positive template Id is taken over. Otherwise the view keeps
        ' its starting Id and Save receives it that way.
        If _Template_Vista IsNot Nothing AndAlso _Template_Vista.Id > 0 Then
            _View.Id = _Template_Vista.Id
        End If
        ' Repeats the 24 names from ViewInterfaz and adds three more, for 27 in all. The Select
        ' Case below has one case for each name.
        Dim _Fields2() As String = {"Tarjeta", "RFC", "RazonSocial", "NombreComercial",
            "Email", "Telefono", "CodigoPostal", "Municipio", "Estado", "Pais", "Colonia",
            "Calle", "NoExterior", "NoInterior", "ClaveHotel", "GiroSocio", "UsoCFDI",
            "RegimenFiscalReceptor", "CuentaContable", "Estatus", "Cancelado",
            "MensajeAlta", "Usuario", "Origen", "IdUserBio", "ResultBio", "PassBio"
        }

        ' Walks the template's fields, and only names found in _Fields2 are changed. The two views
        ' share the template but are laid out one after the other, each from a freshly loaded
        ' template.
        For Each _Template_Factura_Rg As eBOOK.BusinessLayer.CLS_Template_Fields In _View.Fields
            If _Fields2.Contains(_Template_Factura_Rg.FieldName) Then
                Select Case _Template_Factura_Rg.FieldName
                    Case "Tarjeta"
                        ' The first 24 cases repeat the ViewInterfaz coordinates and bindings
                        ' exactly. A change to one view's layout has to be copied to the other by
                        ' hand to keep them the same.
                        _Template_Factura_Rg.Coord_Y = 5
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Tarjeta"
                        _Template_Factura_Rg.Description = "Tarjeta"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RFC"
                        _Template_Factura_Rg.Coord_Y = 26
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RFC"
                        _Template_Factura_Rg.Description = "RFC"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RazonSocial"
                        _Template_Factura_Rg.Coord_Y = 47
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RazonSocial"
                        _Template_Factura_Rg.Description = "Razon Social"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NombreComercial"
                        _Template_Factura_Rg.Coord_Y = 68
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NombreComercial"
                        _Template_Factura_Rg.Description = "Nombre Comercial"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Email"
                        _Template_Factura_Rg.Coord_Y = 89
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Email"
                        _Template_Factura_Rg.Description = "Email"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Telefono"
                        _Template_Factura_Rg.Coord_Y = 110
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Telefono"
                        _Template_Factura_Rg.Description = "Telefono"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "CodigoPostal"
                        _Template_Factura_Rg.Coord_Y = 131
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "CodigoPostal"
                        _Template_Factura_Rg.Description = "Codigo Postal"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Municipio"
                        _Template_Factura_Rg.Coord_Y = 152
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Municipio"
                        _Template_Factura_Rg.Description = "Municipio"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Estado"
                        _Template_Factura_Rg.Coord_Y = 173
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Estado"
                        _Template_Factura_Rg.Description = "Estado"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Pais"
                        _Template_Factura_Rg.Coord_Y = 194
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Pais"
                        _Template_Factura_Rg.Description = "Pais"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Colonia"
                        _Template_Factura_Rg.Coord_Y = 215
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Colonia"
                        _Template_Factura_Rg.Description = "Colonia"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Calle"
                        _Template_Factura_Rg.Coord_Y = 236
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Calle"
                        _Template_Factura_Rg.Description = "Calle"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NoExterior"
                        _Template_Factura_Rg.Coord_Y = 257
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NoExterior"
                        _Template_Factura_Rg.Description = "No. Exterior"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "NoInterior"
                        _Template_Factura_Rg.Coord_Y = 278
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "NoInterior"
                        _Template_Factura_Rg.Description = "No. interior"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "ClaveHotel"
                        _Template_Factura_Rg.Coord_Y = 299
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "ClaveHotel"
                        _Template_Factura_Rg.Description = "Clave Hotel"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "GiroSocio"
                        _Template_Factura_Rg.Coord_Y = 320
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Giro"
                        _Template_Factura_Rg.Description = "Giro"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "UsoCFDI"
                        _Template_Factura_Rg.Coord_Y = 341
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "UsoCFDI"
                        _Template_Factura_Rg.Description = "Uso CFDI"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "RegimenFiscalReceptor"
                        _Template_Factura_Rg.Coord_Y = 362
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "RegimenFiscalReceptor"
                        _Template_Factura_Rg.Description = "Regimen Fiscal"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "CuentaContable"
                        _Template_Factura_Rg.Coord_Y = 383
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "CveCtaContable"
                        _Template_Factura_Rg.Description = "Cuenta Contable"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Estatus"
                        _Template_Factura_Rg.Coord_Y = 404
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Estatus"
                        _Template_Factura_Rg.Description = "Estatus"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Cancelado"
                        _Template_Factura_Rg.Coord_Y = 425
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Cancelado"
                        _Template_Factura_Rg.Description = "Cancelado"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "MensajeAlta"
                        _Template_Factura_Rg.Coord_Y = 446
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "MensajeAlta"
                        _Template_Factura_Rg.Description = "Mensaje Alta"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Usuario"
                        _Template_Factura_Rg.Coord_Y = 467
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "UsrSocio"
                        _Template_Factura_Rg.Description = "Usuario"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "Origen"
                        _Template_Factura_Rg.Coord_Y = 488
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "Origen"
                        _Template_Factura_Rg.Description = "Origen"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    ' The three added fields continue the 21-unit spacing right after Origen,
                    ' which sits at 488.
                    Case "IdUserBio"
                        ' IdUserBio is entry 25, so its Y is 5 + 24 × 21 = 509.
                        _Template_Factura_Rg.Coord_Y = 509
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "IdUserBio"
                        _Template_Factura_Rg.Description = "Id usuario bione"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "ResultBio"
                        _Template_Factura_Rg.Coord_Y = 530
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "ResultBio"
                        _Template_Factura_Rg.Description = "Resultado bione"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "PassBio"
                        ' PassBio is entry 27, the last row, at 5 + 26 × 21 = 551.
                        _Template_Factura_Rg.Coord_Y = 551
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "PassBio"
                        _Template_Factura_Rg.Description = "Password bione"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                End Select
                ' Marks each listed field, including the three added ones, after its case has set
                ' the layout.
                _Template_Factura_Rg.ActualizaChecka = True
            End If
        Next

        ' As in ViewInterfaz, only Save is wrapped, and its failure stops CreateViewsDE before
        ' General_Config runs.
        Try
            _View.Id = _View.Save()
        Catch ex As Exception
            ' The prefix names this method, so the source of a Save failure can be told apart in
            ' the message text.
            Throw New Exception(String.Format("CLS_VIEWSBAL.Alta_socio(): {0}", ex.Message))

        End Try

        ' Returns the Id from Save for this view. CreateViewsDE ignores the value.
        Return _View.Id
    End Function
    ''' <summary>
    ''' Builds the "gConfig" view on the "ConfiguracionDE" book's template. It lays out three fields
    ''' with their own spacing and tab order, and returns the saved Id.
    ''' </summary>
    Public Function General_Config() As Integer

        ' Looks up a different book from the other two builders, so this view's fields come from
        ' the ConfiguracionDE template rather than eClient.
        Dim _View As New eBOOK.BusinessLayer.CLS_View
        'Identificacion del libro
        Dim book As CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo = _
            New CoreFoundation.eBOOK.BusinessLayer.CLS_Book().GetBook("ConfiguracionDE")
        'Identificación de la Planilla
        Dim _Template_Factura As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template(book.TemplateId)
        'Identificacion de la vista
        Dim _Template_Vista As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template("gConfig")


        ' Must match the "gConfig" string passed to CLS_Template for the existing Id to be picked
        ' up.
        _View.Description = "gConfig"
        _View.Fields = _Template_Factura.Fields
        _View.BookId = book.Id
        _View.ParentTemplate = _Template_Factura.Id

        If _Template_Vista IsNot Nothing AndAlso _Template_Vista.Id > 0 Then
            _View.Id = _Template_Vista.Id
        End If
        ' Only these three field names are laid out. Every other field of the ConfiguracionDE
        ' template is left as it is.
        Dim _Fields2() As String = {"IdProveedorTarjet", "UrlBIO", "ClientKeyBio"}

        For Each _Template_Factura_Rg As eBOOK.BusinessLayer.CLS_Template_Fields In _View.Fields
            If _Fields2.Contains(_Template_Factura_Rg.FieldName) Then
                Select Case _Template_Factura_Rg.FieldName
                    ' Only IdProveedorTarjet is marked as a key field in this view. It takes the
                    ' first row at Y = 5 and the first tab stop.
                    Case "IdProveedorTarjet"
                        _Template_Factura_Rg.Coord_Y = 5
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = True
                        _Template_Factura_Rg.BindingField = "IdProveedorTarjet"
                        _Template_Factura_Rg.Description = "Id Proveedor"
                        _Template_Factura_Rg.TabIndex = 1
                        _Template_Factura_Rg.Hide = False
                    Case "UrlBIO"
                        ' This view uses 20-unit rows instead of 21, so UrlBIO sits at 5 + 20 = 25
                        ' and ClientKeyBio at 45.
                        _Template_Factura_Rg.Coord_Y = 25
                        _Template_Factura_Rg.Coord_X = 5
                        ' Unlike every field in the other two views, UrlBIO and ClientKeyBio are
                        ' set as non-key fields.
                        _Template_Factura_Rg.isKeyField = False
                        _Template_Factura_Rg.BindingField = "UrlBIO"
                        _Template_Factura_Rg.Description = "Url Api Bione"
                        ' Tab indexes here run 1, 2, 3 in row order, while the other two views
                        ' give every field TabIndex 1.
                        _Template_Factura_Rg.TabIndex = 2
                        _Template_Factura_Rg.Hide = False
                    Case "ClientKeyBio"
                        _Template_Factura_Rg.Coord_Y = 45
                        _Template_Factura_Rg.Coord_X = 5
                        _Template_Factura_Rg.isKeyField = False
                        _Template_Factura_Rg.BindingField = "ClientKeyBio"
                        _Template_Factura_Rg.Description = "ClientKey Api Bione"
                        _Template_Factura_Rg.TabIndex = 3
                        _Template_Factura_Rg.Hide = False
                End Select
                ' Set for each of the three listed fields found in the template.
                _Template_Factura_Rg.ActualizaChecka = True
            End If
        Next

        ' Only this Save call is wrapped; a missing "ConfiguracionDE" book or template fails
        ' earlier without the method prefix.
        Try
            _View.Id = _View.Save()
        Catch ex As Exception
            ' The message carries this method's name and the original error text only.
            Throw New Exception(String.Format("CLS_VIEWSBAL.General_Config(): {0}", ex.Message))

        End Try

        ' Returns the Id from Save. This is the last builder that CreateViewsDE runs.
        Return _View.Id
    End Function
End Class
End Namespace
