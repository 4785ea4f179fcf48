' Holds one configuration record as four get/set properties, each a direct pass-through to its
' private field with no checks, so any value, including Nothing or an empty string, is stored and
' returned unchanged. The nested FieldNames constants give the key string paired with each
' property.
Namespace EntityLayer
    Public Class CLS_DE_ConfigInfo
        Private _Id As Int32
        Private _IdProveedorTarjet As Int32
        Private _UrlBIO As String
        Private _ClientKeyBio As String

        Public Property Id() As Int32
            Get
                Return Me._Id
            End Get
            Set(ByVal Value As Int32)
                Me._Id = Value
            End Set
        End Property
        Public Property IdProveedorTarjet() As Int32
            Get
                Return Me._IdProveedorTarjet
            End Get
            Set(ByVal Value As Int32)
                Me._IdProveedorTarjet = Value
            End Set
        End Property
        Public Property UrlBIO() As String
            Get
                Return Me._UrlBIO
            End Get
            Set(ByVal Value As String)
                Me._UrlBIO = Value
            End Set
        End Property
        Public Property ClientKeyBio() As String
            Get
                Return Me._ClientKeyBio
            End Get
            Set(ByVal Value As String)
                Me._ClientKeyBio = Value
            End Set
        End Property

        ''' <summary>
        ''' The constants are Const strings, so they can be used anywhere a compile-time string is
        ''' needed, with no instance of either class.
        ''' </summary>
        Public Class FieldNames
            ''' <summary>
            ''' The Id property is paired with the key "NUM_DOC", not "Id", so any code that finds
            ''' the Id value through this constant looks for that name.
            ''' </summary>
            Public Const Id As String = "NUM_DOC"
            Public Const IdProveedorTarjet As String = "IdProveedorTarjet"
            Public Const UrlBIO As String = "UrlBIO"
            Public Const ClientKeyBio As String = "ClientKeyBio"
        End Class
    End Class
End Namespace
