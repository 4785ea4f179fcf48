Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The module's resources: the T-SQL scripts of the database objects and the report layouts.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.DineroElectronico.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property TR_SOCIO() As String
            Get
                Return ResourceManager.GetString("TR_SOCIO")
            End Get
        End Property

        Friend ReadOnly Property SP_AltaSocio() As String
            Get
                Return ResourceManager.GetString("SP_AltaSocio")
            End Get
        End Property

        Friend ReadOnly Property sp_CargoCreditoSocio() As String
            Get
                Return ResourceManager.GetString("sp_CargoCreditoSocio")
            End Get
        End Property

        Friend ReadOnly Property usp_CARGOSOCIO() As String
            Get
                Return ResourceManager.GetString("usp_CARGOSOCIO")
            End Get
        End Property

        Friend ReadOnly Property usp_CREDITOSOCIO() As String
            Get
                Return ResourceManager.GetString("usp_CREDITOSOCIO")
            End Get
        End Property

        Friend ReadOnly Property fnt_SALDO_DineroElectronico() As String
            Get
                Return ResourceManager.GetString("fnt_SALDO_DineroElectronico")
            End Get
        End Property

        Friend ReadOnly Property EDO_MENSUAL() As Byte()
            Get
                Return CType(ResourceManager.GetObject("EDO_MENSUAL"), Byte())
            End Get
        End Property

        Friend ReadOnly Property Ticket_Movimiento() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Ticket_Movimiento"), Byte())
            End Get
        End Property
    End Module
End Namespace
