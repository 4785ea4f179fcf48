Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    '''   The library's resources: the field mappings of the Guardata product.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LORVAVEX.MINETRA.Satelites.Facturak.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        ''' <summary>The CSV of the Guardata mappings (Producto,BookOrigen,BookDestino,CampoOrigen,CampoDestino,TipoCampo,Parametro).</summary>
        Friend ReadOnly Property EquivalenciasGuardata() As String
            Get
                Return ResourceManager.GetString("EquivalenciasGuardata")
            End Get
        End Property
    End Module
End Namespace
