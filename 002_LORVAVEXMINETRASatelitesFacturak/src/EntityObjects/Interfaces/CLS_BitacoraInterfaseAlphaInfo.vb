Namespace EntityObjects.Interfaces
    ''' <summary>An event of the interfaces' log (book BitacoraInterfaseAlpha).</summary>
    Public Class CLS_BitacoraInterfaseAlphaInfo
        ''' <summary>
        ''' SetNewMensaje leaves Id unset; it fills the date with Now, Origen with "Interfase",
        ''' Evento with "Mensaje", Descripcion with the message's first 255 characters and Message
        ''' with the whole text.
        ''' </summary>
        Public Property Id As Integer
        Public Property FechaDeEvento As Date
        Public Property Origen As String = ""
        Public Property Evento As String = ""
        Public Property Descripcion As String = ""
        Public Property UsuarioEvento As String = ""
        Public Property Message As String = ""

        ''' <summary>The columns of the log's header table.</summary>
        Public Class FieldNames
            ''' <summary>
            ''' Id is stored in the column num_doc; every other constant matches its property's
            ''' name.
            ''' </summary>
            Public Const Id As String = "num_doc"
            Public Const FechaDeEvento As String = "FechaDeEvento"
            Public Const Origen As String = "Origen"
            Public Const Evento As String = "Evento"
            Public Const Descripcion As String = "Descripcion"
            Public Const UsuarioEvento As String = "UsuarioEvento"
            Public Const Message As String = "Message"
        End Class
    End Class
End Namespace
