' Data holder that links a card number to a ClientId, with FieldNames giving the column for each
' property.
Namespace EntityLayer
Public Class CLS_TarjetasDineroElectrInfo
    Private _Id As Integer
    Private _TarjetaDineroEl As String
    Private _ClientId As String
    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(value As Integer)
            _Id = value
        End Set
    End Property
    Public Property TarjetaDineroEl As String
        Get
            Return _TarjetaDineroEl
        End Get
        Set(value As String)
            _TarjetaDineroEl = value
        End Set
    End Property
    Public Property ClientId As String
        Get
            Return _ClientId
        End Get
        Set(value As String)
            _ClientId = value
        End Set
    End Property

    Public Class FieldNames
        ''' <summary>
        ''' As in the other entity classes, Id maps to the column Num_Doc rather than to its own
        ''' name.
        ''' </summary>
        Public Const Id As String = "Num_Doc"
        Public Const TarjetaDineroEl As String = "TarjetaDineroEl"
        Public Const ClientId As String = "ClientId"
    End Class
End Class
End Namespace
