Namespace EntityLayer
    ''' <summary>
    ''' Client record with one field per column. Setters copy values in unchanged; nothing is
    ''' trimmed, validated or cross-checked, so rules such as RFC length or e-mail format must be
    ''' enforced by callers. Unset strings are Nothing, unset numbers 0 and unset flags False.
    ''' </summary>
    Public Class CLS_eClientInfo
        ''' <summary>
        ''' Id is the only identifier typed Int32; ParentId and the other IDs are Double. A
        ''' comparison such as Id = ParentId widens Id to Double first, so Id 5 and ParentId 5.0
        ''' compare equal, and a fractional ParentId such as 5.5 never matches any Id.
        ''' </summary>
        Private _Id As Int32
        ''' <summary>
        ''' Holds Nothing until assigned. A caller that reads RFC.Length or calls RFC.ToUpper() on a
        ''' new instance gets a NullReferenceException, so test for Nothing or use
        ''' String.IsNullOrEmpty first.
        ''' </summary>
        Private _RFC As String
        ''' <summary>
        ''' NombreComercial and RazonSocial are filled separately. Setting one never copies into the
        ''' other, so a record can carry either one, both or neither.
        ''' </summary>
        Private _NombreComercial As String
        Private _RazonSocial As String
        ''' <summary>
        ''' Calle, NoExterior, NoInterior and Referencia are kept apart, and no member here joins
        ''' them. A caller that builds one address line with &amp; gets an empty string for any part
        ''' that is Nothing: Calle "Juarez" &amp; " " &amp; NoExterior Nothing yields "Juarez " with
        ''' the trailing space left in.
        ''' </summary>
        Private _Calle As String
        Private _NoExterior As String
        Private _NoInterior As String
        Private _Referencia As String
        ''' <summary>
        ''' Colonia, Localidad, Municipio, Estado and Pais are free text with no link among them. A
        ''' Municipio value is never checked against the Estado it sits in.
        ''' </summary>
        Private _Colonia As String
        Private _Localidad As String
        Private _Municipio As String
        Private _Estado As String
        Private _Pais As String
        ''' <summary>
        ''' Kept as a string so leading zeros survive; a postal code such as 01000 would read 1000
        ''' as a number.
        ''' </summary>
        Private _CodigoPostal As String
        ''' <summary>
        ''' A string so a leading plus sign, zeros and separators are kept exactly as entered.
        ''' </summary>
        Private _Telefono As String
        Private _Fax As String
        Private _Email As String
        Private _Web As String
        Private _Observaciones As String
        ''' <summary>
        ''' ClaveCliente, ClaveProveedor and Clave are three independent keys. None is derived from
        ''' another, and the same string may appear in more than one of them.
        ''' </summary>
        Private _ClaveCliente As String
        Private _ClaveProveedor As String
        Private _Clave As String
        ''' <summary>
        ''' Telefono2 is not a fallback for Telefono. Reading Telefono on a record that only has
        ''' Telefono2 set still returns Nothing.
        ''' </summary>
        Private _Telefono2 As String
        ''' <summary>
        ''' DescDepartamento is not looked up from Departamento. Changing the key leaves the old
        ''' description in place unless the caller sets both.
        ''' </summary>
        Private _DescDepartamento As String
        Private _Departamento As String
        ''' <summary>
        ''' DescCtaContable describes an account, but the account key sits in the separate
        ''' CveCtaContable field. The two are never synchronised.
        ''' </summary>
        Private _DescCtaContable As String
        ''' <summary>
        ''' CtaDestSAT, BancoDestNalSAT and BancoDestExtranjeroSAT are separate strings. A record
        ''' may hold both the national and the foreign value at once, because no setter clears the
        ''' other.
        ''' </summary>
        Private _CtaDestSAT As String
        Private _BancoDestNalSAT As String
        Private _BancoDestExtranjeroSAT As String
        Private _NumRegIdTrib As String
        ''' <summary>
        ''' Boolean fields default to False, so a record that was never filled reads False for
        ''' ValidaCtaContable, Estatus and Cancelado alike.
        ''' </summary>
        Private _ValidaCtaContable As Boolean
        ''' <summary>
        ''' Grupo, ValInterna, RegimenFiscalReceptor and Tarjeta are plain strings stored exactly as
        ''' assigned.
        ''' </summary>
        Private _Grupo As String
        Private _ValInterna As String
        Private _RegimenFiscalReceptor As String
        Private _Tarjeta As String
        ''' <summary>
        ''' Estatus, Cancelado, IsActive and StatusId are separate fields. Setting one never changes
        ''' another, so code that changes a client's state must set every one it relies on.
        ''' </summary>
        Private _Estatus As Boolean
        ''' <summary>
        ''' MensajeAlta has no link to Estatus. Setting a message never changes the flag, and the
        ''' flag never clears the message.
        ''' </summary>
        Private _MensajeAlta As String
        Private _UsrSocio As String
        ''' <summary>
        ''' Cancelado and Estatus can both be True at the same time; no setter rejects that pair.
        ''' Code that decides a client's state must read both fields rather than assume one implies
        ''' the other.
        ''' </summary>
        Private _Cancelado As Boolean
        ''' <summary>
        ''' CveCtaContable, CveCtaContableExtra and CveDeptoContableExtra are independent. The extra
        ''' account key is not required to differ from the main one.
        ''' </summary>
        Private _CveCtaContable As String
        Private _cxpFormaPago As String
        Private _CveCtaContableExtra As String
        Private _CveDeptoContableExtra As String
        ''' <summary>
        ''' ResidenciaFiscal and UsoCFDI are strings with no list of allowed values here. Any code
        ''' string, empty string or Nothing is accepted.
        ''' </summary>
        Private _ResidenciaFiscal As String
        Private _UsoCFDI As String
        Private _RefCliente As String
        ''' <summary>
        ''' Account numbers are strings so leading zeros stay; 0012 would read 12 as a number.
        ''' </summary>
        Private _NumCtaPago As String
        ''' <summary>
        ''' CveCtaImpDerech, AgrupadorSAT and CtaMonedaExtran are separate keys stored as strings,
        ''' so any leading zeros stay exactly as entered.
        ''' </summary>
        Private _CveCtaImpDerech As String
        Private _AgrupadorSAT As String
        Private _CtaMonedaExtran As String
        ''' <summary>
        ''' CveFlujoPagosClientes and CveFlujoPagosProv are kept apart, so a record that is both
        ''' client and supplier can carry a different value in each.
        ''' </summary>
        Private _CveFlujoPagosClientes As String
        Private _CveFlujoPagosProv As String
        ''' <summary>
        ''' cveEjecutivo is a string key and ExecutiveId is a Double. The two are independent, and
        ''' setting one leaves the other at its previous value.
        ''' </summary>
        Private _cveEjecutivo As String
        Private _ClaveHotel As String
        Private _GiroSocio As String
        ''' <summary>
        ''' These identifiers and flags are Double, not integer types. Whole numbers stay exact up
        ''' to 2^53 (9,007,199,254,740,992), so equality tests on IDs hold in that range. Converting
        ''' back with CInt rounds half to even: 2.5 becomes 2 and 3.5 becomes 4.
        ''' </summary>
        Private _ParentId As Double
        ''' <summary>
        ''' A Double rather than a Boolean; if converted with CBool, any non-zero value, 1 or 2
        ''' alike, becomes True.
        ''' </summary>
        Private _IsActive As Double
        Private _RFCType As Double
        ''' <summary>
        ''' CoreBusinessId, ExecutiveId and MarketSegmentId start at 0.0 on a new instance. A reader
        ''' cannot tell an unassigned value from an assigned 0.
        ''' </summary>
        Private _CoreBusinessId As Double
        Private _ExecutiveId As Double
        Private _MarketSegmentId As Double
        ''' <summary>
        ''' The Pais and Estado text and the IdPais and IdEstado numbers are independent; changing
        ''' one never updates the other.
        ''' </summary>
        Private _IdPais As Double
        Private _IdEstado As Double
        ''' <summary>
        ''' StatusId is a Double, so an equality test against a whole number such as StatusId = 2 is
        ''' exact. A value produced by arithmetic may not be exact: 0.1 + 0.2 = 0.3 is False in
        ''' Double.
        ''' </summary>
        Private _StatusId As Double
        ''' <summary>
        ''' No range check: negative or fractional day counts such as 1.5 are stored as given.
        ''' </summary>
        Private _DiasCredito As Double
        ''' <summary>
        ''' Origen is another Double code with no range check; any value, including negative or
        ''' fractional ones, is stored.
        ''' </summary>
        Private _Origen As Double
        ''' <summary>
        ''' An unset record holds 0 here, which cannot be told apart from a stored ID of 0.
        ''' </summary>
        Private _IdUserBio As Double

        ''' <summary>
        ''' Declared apart from the main field list, but mapped in FieldNames like every other
        ''' field.
        ''' </summary>
        Private _ResultBio As String
        ''' <summary>
        ''' ResultBio, PassBio and IdUserBio are related only by their names. No member here sets
        ''' one of them from another.
        ''' </summary>
        Private _PassBio As String

        ''' <summary>
        ''' Int32 tops out at 2,147,483,647; a larger NUM_DOC value cannot be held here.
        ''' </summary>
        Public Property Id() As Int32
            Get
                ' Returns the stored value directly. Nothing is loaded or computed on read, so the
                ' result is whatever was last assigned, or 0 on a new instance.
                Return Me._Id
            End Get
            Set(ByVal Value As Int32)
                ' Zero and negative numbers are accepted as given.
                Me._Id = Value
            End Set
        End Property
        Public Property RFC() As String
            Get
                Return Me._RFC
            End Get
            Set(ByVal Value As String)
                ' Assigning Nothing is allowed and is kept as Nothing, not turned into an empty
                ' string. Callers may therefore see either Nothing or "" as "no RFC".
                Me._RFC = Value
            End Set
        End Property
        Public Property NombreComercial() As String
            Get
                Return Me._NombreComercial
            End Get
            Set(ByVal Value As String)
                ' Stores the caller's string reference. Strings are immutable in .NET, so later
                ' changes elsewhere cannot alter the value held here.
                Me._NombreComercial = Value
            End Set
        End Property
        Public Property RazonSocial() As String
            Get
                Return Me._RazonSocial
            End Get
            Set(ByVal Value As String)
                Me._RazonSocial = Value
            End Set
        End Property
        Public Property Calle() As String
            Get
                Return Me._Calle
            End Get
            Set(ByVal Value As String)
                Me._Calle = Value
            End Set
        End Property
        Public Property NoExterior() As String
            Get
                Return Me._NoExterior
            End Get
            Set(ByVal Value As String)
                Me._NoExterior = Value
            End Set
        End Property
        Public Property NoInterior() As String
            Get
                Return Me._NoInterior
            End Get
            Set(ByVal Value As String)
                Me._NoInterior = Value
            End Set
        End Property
        Public Property Referencia() As String
            Get
                Return Me._Referencia
            End Get
            Set(ByVal Value As String)
                Me._Referencia = Value
            End Set
        End Property
        Public Property Colonia() As String
            Get
                Return Me._Colonia
            End Get
            Set(ByVal Value As String)
                Me._Colonia = Value
            End Set
        End Property
        Public Property Localidad() As String
            Get
                Return Me._Localidad
            End Get
            Set(ByVal Value As String)
                Me._Localidad = Value
            End Set
        End Property
        Public Property Municipio() As String
            Get
                Return Me._Municipio
            End Get
            Set(ByVal Value As String)
                Me._Municipio = Value
            End Set
        End Property
        Public Property Estado() As String
            Get
                Return Me._Estado
            End Get
            Set(ByVal Value As String)
                Me._Estado = Value
            End Set
        End Property
        Public Property Pais() As String
            Get
                Return Me._Pais
            End Get
            Set(ByVal Value As String)
                Me._Pais = Value
            End Set
        End Property
        Public Property CodigoPostal() As String
            Get
                Return Me._CodigoPostal
            End Get
            Set(ByVal Value As String)
                ' Comparison is string comparison, so "01000" = "1000" is False. Callers comparing
                ' postal codes must format both sides the same way.
                Me._CodigoPostal = Value
            End Set
        End Property
        Public Property Telefono() As String
            Get
                Return Me._Telefono
            End Get
            Set(ByVal Value As String)
                Me._Telefono = Value
            End Set
        End Property
        Public Property Fax() As String
            Get
                Return Me._Fax
            End Get
            Set(ByVal Value As String)
                Me._Fax = Value
            End Set
        End Property
        Public Property Email() As String
            Get
                Return Me._Email
            End Get
            Set(ByVal Value As String)
                ' Accepts any string, including one with several addresses or surrounding spaces.
                ' Splitting or trimming is left to the caller.
                Me._Email = Value
            End Set
        End Property
        Public Property Web() As String
            Get
                Return Me._Web
            End Get
            Set(ByVal Value As String)
                Me._Web = Value
            End Set
        End Property
        Public Property Observaciones() As String
            Get
                Return Me._Observaciones
            End Get
            Set(ByVal Value As String)
                Me._Observaciones = Value
            End Set
        End Property
        Public Property ClaveCliente() As String
            Get
                Return Me._ClaveCliente
            End Get
            Set(ByVal Value As String)
                Me._ClaveCliente = Value
            End Set
        End Property
        Public Property ClaveProveedor() As String
            Get
                Return Me._ClaveProveedor
            End Get
            Set(ByVal Value As String)
                Me._ClaveProveedor = Value
            End Set
        End Property
        Public Property Clave() As String
            Get
                Return Me._Clave
            End Get
            Set(ByVal Value As String)
                Me._Clave = Value
            End Set
        End Property
        Public Property Telefono2() As String
            Get
                Return Me._Telefono2
            End Get
            Set(ByVal Value As String)
                Me._Telefono2 = Value
            End Set
        End Property
        Public Property DescDepartamento() As String
            Get
                Return Me._DescDepartamento
            End Get
            Set(ByVal Value As String)
                Me._DescDepartamento = Value
            End Set
        End Property
        Public Property Departamento() As String
            Get
                Return Me._Departamento
            End Get
            Set(ByVal Value As String)
                Me._Departamento = Value
            End Set
        End Property
        Public Property DescCtaContable() As String
            Get
                Return Me._DescCtaContable
            End Get
            Set(ByVal Value As String)
                Me._DescCtaContable = Value
            End Set
        End Property
        Public Property CtaDestSAT() As String
            Get
                Return Me._CtaDestSAT
            End Get
            Set(ByVal Value As String)
                Me._CtaDestSAT = Value
            End Set
        End Property
        Public Property BancoDestNalSAT() As String
            Get
                Return Me._BancoDestNalSAT
            End Get
            Set(ByVal Value As String)
                Me._BancoDestNalSAT = Value
            End Set
        End Property
        Public Property BancoDestExtranjeroSAT() As String
            Get
                Return Me._BancoDestExtranjeroSAT
            End Get
            Set(ByVal Value As String)
                Me._BancoDestExtranjeroSAT = Value
            End Set
        End Property
        Public Property NumRegIdTrib() As String
            Get
                Return Me._NumRegIdTrib
            End Get
            Set(ByVal Value As String)
                Me._NumRegIdTrib = Value
            End Set
        End Property
        Public Property ValidaCtaContable() As Boolean
            Get
                ' False both when the flag was stored as False and when it was never set; the
                ' property cannot tell the two apart.
                Return Me._ValidaCtaContable
            End Get
            Set(ByVal Value As Boolean)
                Me._ValidaCtaContable = Value
            End Set
        End Property
        Public Property Grupo() As String
            Get
                Return Me._Grupo
            End Get
            Set(ByVal Value As String)
                Me._Grupo = Value
            End Set
        End Property
        Public Property ValInterna() As String
            Get
                Return Me._ValInterna
            End Get
            Set(ByVal Value As String)
                Me._ValInterna = Value
            End Set
        End Property
        Public Property RegimenFiscalReceptor() As String
            Get
                Return Me._RegimenFiscalReceptor
            End Get
            Set(ByVal Value As String)
                Me._RegimenFiscalReceptor = Value
            End Set
        End Property
        Public Property Tarjeta() As String
            Get
                Return Me._Tarjeta
            End Get
            Set(ByVal Value As String)
                Me._Tarjeta = Value
            End Set
        End Property
        Public Property Estatus() As Boolean
            Get
                Return Me._Estatus
            End Get
            Set(ByVal Value As Boolean)
                ' Writing Estatus leaves Cancelado, IsActive and StatusId as they were.
                Me._Estatus = Value
            End Set
        End Property
        Public Property MensajeAlta() As String
            Get
                Return Me._MensajeAlta
            End Get
            Set(ByVal Value As String)
                Me._MensajeAlta = Value
            End Set
        End Property
        Public Property UsrSocio() As String
            Get
                Return Me._UsrSocio
            End Get
            Set(ByVal Value As String)
                Me._UsrSocio = Value
            End Set
        End Property
        Public Property Cancelado() As Boolean
            Get
                Return Me._Cancelado
            End Get
            Set(ByVal Value As Boolean)
                ' The setter accepts True even when Estatus is also True.
                Me._Cancelado = Value
            End Set
        End Property
        Public Property CveCtaContable() As String
            Get
                Return Me._CveCtaContable
            End Get
            Set(ByVal Value As String)
                Me._CveCtaContable = Value
            End Set
        End Property
        ''' <summary>
        ''' Starts with a lowercase letter, as does cveEjecutivo. Visual Basic names are
        ''' case-insensitive, so a new member spelled CxpFormaPago or CveEjecutivo in this class
        ''' would clash with these.
        ''' </summary>
        Public Property cxpFormaPago() As String
            Get
                Return Me._cxpFormaPago
            End Get
            Set(ByVal Value As String)
                ' The field and property keep the lowercase spelling. Because Visual Basic is
                ' case-insensitive, callers may write CxpFormaPago and still reach this property.
                Me._cxpFormaPago = Value
            End Set
        End Property
        Public Property CveCtaContableExtra() As String
            Get
                Return Me._CveCtaContableExtra
            End Get
            Set(ByVal Value As String)
                Me._CveCtaContableExtra = Value
            End Set
        End Property
        Public Property CveDeptoContableExtra() As String
            Get
                Return Me._CveDeptoContableExtra
            End Get
            Set(ByVal Value As String)
                Me._CveDeptoContableExtra = Value
            End Set
        End Property
        Public Property ResidenciaFiscal() As String
            Get
                Return Me._ResidenciaFiscal
            End Get
            Set(ByVal Value As String)
                Me._ResidenciaFiscal = Value
            End Set
        End Property
        Public Property UsoCFDI() As String
            Get
                Return Me._UsoCFDI
            End Get
            Set(ByVal Value As String)
                Me._UsoCFDI = Value
            End Set
        End Property
        Public Property RefCliente() As String
            Get
                Return Me._RefCliente
            End Get
            Set(ByVal Value As String)
                Me._RefCliente = Value
            End Set
        End Property
        Public Property NumCtaPago() As String
            Get
                Return Me._NumCtaPago
            End Get
            Set(ByVal Value As String)
                Me._NumCtaPago = Value
            End Set
        End Property
        Public Property CveCtaImpDerech() As String
            Get
                Return Me._CveCtaImpDerech
            End Get
            Set(ByVal Value As String)
                Me._CveCtaImpDerech = Value
            End Set
        End Property
        Public Property AgrupadorSAT() As String
            Get
                Return Me._AgrupadorSAT
            End Get
            Set(ByVal Value As String)
                Me._AgrupadorSAT = Value
            End Set
        End Property
        Public Property CtaMonedaExtran() As String
            Get
                Return Me._CtaMonedaExtran
            End Get
            Set(ByVal Value As String)
                Me._CtaMonedaExtran = Value
            End Set
        End Property
        Public Property CveFlujoPagosClientes() As String
            Get
                Return Me._CveFlujoPagosClientes
            End Get
            Set(ByVal Value As String)
                Me._CveFlujoPagosClientes = Value
            End Set
        End Property
        Public Property CveFlujoPagosProv() As String
            Get
                Return Me._CveFlujoPagosProv
            End Get
            Set(ByVal Value As String)
                Me._CveFlujoPagosProv = Value
            End Set
        End Property
        Public Property cveEjecutivo() As String
            Get
                Return Me._cveEjecutivo
            End Get
            Set(ByVal Value As String)
                Me._cveEjecutivo = Value
            End Set
        End Property
        Public Property ClaveHotel() As String
            Get
                Return Me._ClaveHotel
            End Get
            Set(ByVal Value As String)
                Me._ClaveHotel = Value
            End Set
        End Property
        ''' <summary>
        ''' Property is GiroSocio but its column is Giro; see FieldNames.
        ''' </summary>
        Public Property GiroSocio() As String
            Get
                Return Me._GiroSocio
            End Get
            Set(ByVal Value As String)
                Me._GiroSocio = Value
            End Set
        End Property
        ''' <summary>
        ''' ParentId is a Double while Id is Int32, so linking a record to its parent means
        ''' converting between them. Values are exact across the whole Int32 range.
        ''' </summary>
        Public Property ParentId() As Double
            Get
                ' A value from Id assigned here converts implicitly from Int32 to Double without
                ' loss. Going back needs CInt, which throws OverflowException for values above
                ' 2,147,483,647.
                Return Me._ParentId
            End Get
            Set(ByVal Value As Double)
                Me._ParentId = Value
            End Set
        End Property
        Public Property IsActive() As Double
            Get
                ' The test chosen matters for values other than 0 and 1: with IsActive 2, IsActive
                ' = 1 is False while IsActive <> 0 is True.
                Return Me._IsActive
            End Get
            Set(ByVal Value As Double)
                Me._IsActive = Value
            End Set
        End Property
        ''' <summary>
        ''' Independent of the RFC string; nothing here derives the type from the RFC text or checks
        ''' that the two agree.
        ''' </summary>
        Public Property RFCType() As Double
            Get
                Return Me._RFCType
            End Get
            Set(ByVal Value As Double)
                Me._RFCType = Value
            End Set
        End Property
        Public Property CoreBusinessId() As Double
            Get
                Return Me._CoreBusinessId
            End Get
            Set(ByVal Value As Double)
                Me._CoreBusinessId = Value
            End Set
        End Property
        Public Property ExecutiveId() As Double
            Get
                Return Me._ExecutiveId
            End Get
            Set(ByVal Value As Double)
                ' Independent of cveEjecutivo; assigning an ExecutiveId does not look up or fill
                ' the string key.
                Me._ExecutiveId = Value
            End Set
        End Property
        Public Property MarketSegmentId() As Double
            Get
                Return Me._MarketSegmentId
            End Get
            Set(ByVal Value As Double)
                Me._MarketSegmentId = Value
            End Set
        End Property
        Public Property IdPais() As Double
            Get
                Return Me._IdPais
            End Get
            Set(ByVal Value As Double)
                ' No check that IdPais and IdEstado belong together; any pair of numbers is
                ' stored.
                Me._IdPais = Value
            End Set
        End Property
        Public Property IdEstado() As Double
            Get
                Return Me._IdEstado
            End Get
            Set(ByVal Value As Double)
                Me._IdEstado = Value
            End Set
        End Property
        Public Property StatusId() As Double
            Get
                Return Me._StatusId
            End Get
            Set(ByVal Value As Double)
                Me._StatusId = Value
            End Set
        End Property
        Public Property DiasCredito() As Double
            Get
                Return Me._DiasCredito
            End Get
            Set(ByVal Value As Double)
                ' If added to a date with DateTime.AddDays, the fraction counts: AddDays(1.5)
                ' moves the date forward 36 hours, and a negative value moves it backward.
                Me._DiasCredito = Value
            End Set
        End Property
        Public Property Origen() As Double
            Get
                Return Me._Origen
            End Get
            Set(ByVal Value As Double)
                Me._Origen = Value
            End Set
        End Property
        Public Property IdUserBio() As Double
            Get
                Return Me._IdUserBio
            End Get
            Set(ByVal Value As Double)
                ' A fractional value such as 3.5 is stored as given. Converting it with CInt gives
                ' 4 under round-half-to-even.
                Me._IdUserBio = Value
            End Set
        End Property
        Public Property ResultBio() As String
            Get
                Return Me._ResultBio
            End Get
            Set(ByVal Value As String)
                ' Stored and returned exactly as assigned; the getter and setter do no conversion.
                Me._ResultBio = Value
            End Set
        End Property
        Public Property PassBio() As String
            Get
                Return Me._PassBio
            End Get
            Set(ByVal Value As String)
                ' Stored and returned exactly as assigned, like every other string property in
                ' this class.
                Me._PassBio = Value
            End Set
        End Property

        ''' <summary>
        ''' Column names, each named after its property so callers can pair them. Two differ from
        ''' their property: Id reads NUM_DOC and GiroSocio reads Giro. These are Const, so their
        ''' values are compiled into every assembly that uses them; a renamed column takes effect
        ''' there only after that assembly is rebuilt.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' Uppercase here, unlike Num_Doc in the prospect record; keep the casing as written.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            ''' <summary>
            ''' Apart from NUM_DOC and Giro, each value here is spelled exactly like its constant's
            ''' name, so NameOf(RFC) and FieldNames.RFC give the same string.
            ''' </summary>
            Public Const RFC As String = "RFC"
            Public Const NombreComercial As String = "NombreComercial"
            Public Const RazonSocial As String = "RazonSocial"
            Public Const Calle As String = "Calle"
            Public Const NoExterior As String = "NoExterior"
            Public Const NoInterior As String = "NoInterior"
            Public Const Referencia As String = "Referencia"
            Public Const Colonia As String = "Colonia"
            Public Const Localidad As String = "Localidad"
            Public Const Municipio As String = "Municipio"
            Public Const Estado As String = "Estado"
            Public Const Pais As String = "Pais"
            Public Const CodigoPostal As String = "CodigoPostal"
            Public Const Telefono As String = "Telefono"
            Public Const Fax As String = "Fax"
            Public Const Email As String = "Email"
            Public Const Web As String = "Web"
            Public Const Observaciones As String = "Observaciones"
            ''' <summary>
            ''' The three key columns ClaveCliente, ClaveProveedor and Clave are separate names, so
            ''' each property reads and writes its own column.
            ''' </summary>
            Public Const ClaveCliente As String = "ClaveCliente"
            Public Const ClaveProveedor As String = "ClaveProveedor"
            Public Const Clave As String = "Clave"
            Public Const Telefono2 As String = "Telefono2"
            Public Const DescDepartamento As String = "DescDepartamento"
            Public Const Departamento As String = "Departamento"
            Public Const DescCtaContable As String = "DescCtaContable"
            Public Const CtaDestSAT As String = "CtaDestSAT"
            Public Const BancoDestNalSAT As String = "BancoDestNalSAT"
            Public Const BancoDestExtranjeroSAT As String = "BancoDestExtranjeroSAT"
            Public Const NumRegIdTrib As String = "NumRegIdTrib"
            ''' <summary>
            ''' ValidaCtaContable, Estatus and Cancelado name the three Boolean fields. Whatever
            ''' reads these columns must supply values the Boolean properties accept.
            ''' </summary>
            Public Const ValidaCtaContable As String = "ValidaCtaContable"
            Public Const Grupo As String = "Grupo"
            Public Const ValInterna As String = "ValInterna"
            Public Const RegimenFiscalReceptor As String = "RegimenFiscalReceptor"
            Public Const Tarjeta As String = "Tarjeta"
            Public Const Estatus As String = "Estatus"
            Public Const MensajeAlta As String = "MensajeAlta"
            Public Const UsrSocio As String = "UsrSocio"
            Public Const Cancelado As String = "Cancelado"
            Public Const CveCtaContable As String = "CveCtaContable"
            ''' <summary>
            ''' The lowercase first letter matches the property spelling. A consumer that matches
            ''' column names case-sensitively must use the string exactly as written here.
            ''' </summary>
            Public Const cxpFormaPago As String = "cxpFormaPago"
            Public Const CveCtaContableExtra As String = "CveCtaContableExtra"
            Public Const CveDeptoContableExtra As String = "CveDeptoContableExtra"
            Public Const ResidenciaFiscal As String = "ResidenciaFiscal"
            Public Const UsoCFDI As String = "UsoCFDI"
            Public Const RefCliente As String = "RefCliente"
            Public Const NumCtaPago As String = "NumCtaPago"
            Public Const CveCtaImpDerech As String = "CveCtaImpDerech"
            Public Const AgrupadorSAT As String = "AgrupadorSAT"
            Public Const CtaMonedaExtran As String = "CtaMonedaExtran"
            Public Const CveFlujoPagosClientes As String = "CveFlujoPagosClientes"
            Public Const CveFlujoPagosProv As String = "CveFlujoPagosProv"
            ''' <summary>
            ''' Lowercase like cxpFormaPago; keep this casing when the column name is compared
            ''' case-sensitively.
            ''' </summary>
            Public Const cveEjecutivo As String = "cveEjecutivo"
            Public Const ClaveHotel As String = "ClaveHotel"
            ''' <summary>
            ''' Column is Giro, not GiroSocio; a lookup built from the property name would miss it.
            ''' </summary>
            Public Const GiroSocio As String = "Giro"
            ''' <summary>
            ''' The constants from here down name the Double properties.
            ''' </summary>
            Public Const ParentId As String = "ParentId"
            Public Const IsActive As String = "IsActive"
            Public Const RFCType As String = "RFCType"
            Public Const CoreBusinessId As String = "CoreBusinessId"
            Public Const ExecutiveId As String = "ExecutiveId"
            Public Const MarketSegmentId As String = "MarketSegmentId"
            Public Const IdPais As String = "IdPais"
            Public Const IdEstado As String = "IdEstado"
            Public Const StatusId As String = "StatusId"
            Public Const DiasCredito As String = "DiasCredito"
            Public Const Origen As String = "Origen"
            ''' <summary>
            ''' As a Double column, an absent or unset value reaches the property as 0, which
            ''' matches the property's own default.
            ''' </summary>
            Public Const IdUserBio As String = "IdUserBio"

            ''' <summary>
            ''' Placed after a blank line apart from the rest, but this value equals its constant's
            ''' name just like the others.
            ''' </summary>
            Public Const ResultBio As String = "ResultBio"
            ''' <summary>
            ''' The last constant. A new property added to the class needs its own constant here for
            ''' callers to pair it with a column.
            ''' </summary>
            Public Const PassBio As String = "PassBio"

        End Class
    End Class
End Namespace
