' Carries one prospect record: a numeric Id plus five text properties. Each property passes
' straight through to its private field with no validation, so empty strings or Nothing come back
' exactly as set. The nested FieldNames constants give the key string paired with each property,
' and two of those keys differ from the property names.
Namespace EntityLayer
    Public Class CLS_ProspectosInfo
        Private _Id As Int32
        ''' <summary>
        ''' The field and property are spelled CorreoElectroni, while their FieldNames key is
        ''' "CorreoElectronico". Renaming either side needs the pairing kept by hand.
        ''' </summary>
        Private _CorreoElectroni As String
        Private _Empresa As String
        Private _NombreyApellido As String
        Private _Puesto As String
        Private _Telefono As String

        ''' <summary>
        ''' Id is an Int32 that starts at 0 when never set, so an unset Id cannot be told apart from
        ''' an explicit 0.
        ''' </summary>
        Public Property Id() As Int32
            Get
                Return Me._Id
            End Get
            Set(ByVal Value As Int32)
                Me._Id = Value
            End Set
        End Property
        Public Property CorreoElectroni() As String
            Get
                Return Me._CorreoElectroni
            End Get
            Set(ByVal Value As String)
                Me._CorreoElectroni = Value
            End Set
        End Property
        Public Property Empresa() As String
            Get
                Return Me._Empresa
            End Get
            Set(ByVal Value As String)
                Me._Empresa = Value
            End Set
        End Property
        Public Property NombreyApellido() As String
            Get
                Return Me._NombreyApellido
            End Get
            Set(ByVal Value As String)
                Me._NombreyApellido = Value
            End Set
        End Property
        Public Property Puesto() As String
            Get
                Return Me._Puesto
            End Get
            Set(ByVal Value As String)
                Me._Puesto = Value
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
        Public Class FieldNames
            ''' <summary>
            ''' Id is paired with "Num_Doc", which has different letter case from the "NUM_DOC" in
            ''' CLS_DE_ConfigInfo.FieldNames. The two keys match only under a case-insensitive
            ''' comparison.
            ''' </summary>
            Public Const Id As String = "Num_Doc"
            Public Const CorreoElectroni As String = "CorreoElectronico"
            Public Const Empresa As String = "Empresa"
            Public Const NombreyApellido As String = "NombreyApellido"
            Public Const Puesto As String = "Puesto"
            Public Const Telefono As String = "Telefono"

        End Class
    End Class
End Namespace
