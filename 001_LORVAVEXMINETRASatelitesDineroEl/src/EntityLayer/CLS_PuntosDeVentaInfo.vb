' Plain data holder for one point-of-sale record. It has five fields behind get/set properties
' with no checks, plus a nested FieldNames class that gives the column name for each property.
Namespace EntityLayer
Public Class CLS_PuntosDeVentaInfo
    Private _Id As Integer
    Private _DescripcionPOS As String
    Private _ClavePOS As String
    Private _CveCtaContable As String
    ''' <summary>
    ''' IdPropiedad is a String even though Id is an Integer, so any values copied between the two
    ''' must be converted.
    ''' </summary>
    Private _IdPropiedad As String
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property DescripcionPOS As String
        Get
            Return _DescripcionPOS
        End Get
        Set(value As String)
            _DescripcionPOS = value
        End Set
    End Property
    Public Property ClavePOS As String
        Get
            Return _ClavePOS
        End Get
        Set(value As String)
            _ClavePOS = value
        End Set
    End Property
    Public Property CveCtaContable As String
        Get
            Return _CveCtaContable
        End Get
        Set(value As String)
            _CveCtaContable = value
        End Set
    End Property
    Public Property IdPropiedad As String
        Get
            Return _IdPropiedad
        End Get
        Set(value As String)
            _IdPropiedad = value
        End Set
    End Property

    ''' <summary>
    ''' Column names are kept as constants so that callers reading records avoid string literals.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id maps to the column Num_Doc, not to Id, so code that looks up columns by property name
        ''' would miss it.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const DescripcionPOS As String = "DescripcionPOS"
        Public Const ClavePOS As String = "ClavePOS"
        Public Const CveCtaContable As String = "CveCtaContable"
        Public Const IdPropiedad As String = "IdPropiedad"
    End Class


End Class

End Namespace
