' Data-access class for an interface import built on CLS_GenericSQLInterfaseDAO; each constructor
' hands the base either nothing or a SQL connection string. ImportDocuments checks gSystemConfig
' and catches every exception, so no error leaves the call.
Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess.CRUD
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces

    Public Class CLS_AlmacenInterfaseDAO
        Inherits CLS_GenericSQLInterfaseDAO

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The connection string goes unchanged to the base constructor.
        ''' </summary>
        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        Public Sub ImportDocuments()
            Dim Factura As CLS_InterfaseGenericOperationInfo = Nothing
            Try
                If gSystemConfig IsNot Nothing Then

                End If
            Catch ex As System.Exception

            End Try
        End Sub


    End Class

End Namespace
