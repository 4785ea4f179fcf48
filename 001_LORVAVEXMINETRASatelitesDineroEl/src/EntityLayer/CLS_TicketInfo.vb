' Data holder for one ticket record: hotel, reference, policy folio, card number, charging user,
' and the amounts Cargo and Credito. Properties store whatever they are given without checks, and
' the nested FieldNames class gives the column name that fills each one.
Namespace EntityLayer
Public Class CLS_TicketInfo

    ''' <summary>
    ''' Until set, Id is 0 and every String field is Nothing, so an unfilled ticket cannot be told
    ''' apart from one whose Id is 0.
    ''' </summary>
    Private _Id As Integer
    Private _Hotel As String
    Private _Referencia As String
    Private _FolioPoliza As String
    Private _NoTarjeta As String
    Private _UsuarioCargo As String
    ''' <summary>
    ''' Cargo and Credito default to 0, so a missing amount reads the same as a zero amount.
    ''' </summary>
    Private _Cargo As Double
    Private _Credito As Double
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property Hotel As String
        Get
            Return _Hotel
        End Get
        Set(value As String)
            _Hotel = value
        End Set
    End Property
    Public Property Referencia As String
        Get
            Return _Referencia
        End Get
        Set(value As String)
            _Referencia = value
        End Set
    End Property
    Public Property FolioPoliza As String
        Get
            Return _FolioPoliza
        End Get
        Set(value As String)
            _FolioPoliza = value
        End Set
    End Property
    Public Property NoTarjeta As String
        Get
            Return _NoTarjeta
        End Get
        Set(value As String)
            _NoTarjeta = value
        End Set
    End Property
    Public Property UsuarioCargo As String
        Get
            Return _UsuarioCargo
        End Get
        Set(value As String)
            _UsuarioCargo = value
        End Set
    End Property
    Public Property Cargo As Double
        Get
            Return _Cargo
        End Get
        Set(value As Double)
            _Cargo = value
        End Set
    End Property
    Public Property Credito As Double
        Get
            Return _Credito
        End Get
        Set(value As Double)
            _Credito = value
        End Set
    End Property

    ''' <summary>
    ''' One constant per property; every name equals its property name except Id.
    ''' </summary>
    Public Class FieldNames
        ''' <summary>
        ''' Id maps to the column Num_Doc, the same column name used by the other entity classes.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const Hotel As String = "Hotel"
        Public Const Referencia As String = "Referencia"
        Public Const FolioPoliza As String = "FolioPoliza"
        Public Const NoTarjeta As String = "NoTarjeta"
        Public Const UsuarioCargo As String = "UsuarioCargo"
        Public Const Cargo As String = "Cargo"
        Public Const Credito As String = "Credito"
    End Class
End Class
End Namespace
