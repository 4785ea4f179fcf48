Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess.CRUD
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.[GLOBAL]

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Interfaces

Namespace DataLayer.Interfaces
    ''' <summary>
    ''' Read, insert, update and delete for the BitacoraInterfaseAlpha book. Every call resolves the
    ''' physical table through CLS_MAESTRA.GetHeaderTableName, and does nothing, returning 0 or
    ''' Nothing, when that name is empty.
    ''' </summary>
    Public Class CLS_BitacoraInterfaseAlphaDAL

        Public Const m_BookName As String = "BitacoraInterfaseAlpha"

        ''' <summary>
        ''' Every public method overwrites this with a fresh GetHeaderTableName lookup before using
        ''' it, so it only holds the result of the most recent call on this instance.
        ''' </summary>
        Private HeaderTableName As String = String.Empty
        ''' <summary>
        ''' Held as Object; the FieldName property casts it to
        ''' CLS_BitacoraInterfaseAlphaInfo.FieldNames on each read, and GetEntityObjects(Row) uses
        ''' those members as the column keys.
        ''' </summary>
        Private m_fieldNames As Object = New CLS_BitacoraInterfaseAlphaInfo
        Private m_ConnectionString As String

        ''' <summary>
        ''' Defaults to CONFIG.SystemConnectionString when it is not blank; otherwise
        ''' ConnectionString stays Nothing until it is set.
        ''' </summary>
        Public Sub New()
            If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub

        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property

        ''' <summary>
        ''' Every table lookup and the InsertinBook and UpdateinBook calls go through this property
        ''' rather than m_BookName, so a subclass that overrides it points all of this code at
        ''' another book.
        ''' </summary>
        Public Overridable ReadOnly Property BookName() As String
            Get
                Return m_BookName
            End Get
        End Property

        Public Overridable ReadOnly Property FieldName() As CLS_BitacoraInterfaseAlphaInfo.FieldNames
            Get
                Return CType(m_fieldNames, CLS_BitacoraInterfaseAlphaInfo.FieldNames)
            End Get
        End Property

        ''' <summary>
        ''' Copies only columns that are not DBNull, so null columns leave the entity's defaults.
        ''' Rethrown errors keep only the message.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Row As DataRow) As CLS_BitacoraInterfaseAlphaInfo
            ' The table-name lookup runs even though the row is already loaded. An empty name
            ' skips the mapping entirely, and the method returns Nothing.
            Try
                Dim MogulDAL As New CLS_MAESTRA
                MogulDAL.ConnectionString = m_ConnectionString
                HeaderTableName = MogulDAL.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    Dim BitacoraInfo As New CLS_BitacoraInterfaseAlphaInfo
                    With BitacoraInfo
                        ' Row.Item throws when a key is not a column of the row's table. That
                        ' error is caught below and rethrown with only its message.
                        If Not IsDBNull(Row.Item(FieldName.Id)) Then .Id = Row.Item(FieldName.Id)
                        If Not IsDBNull(Row.Item(FieldName.FechaDeEvento)) Then .FechaDeEvento = Row.Item(FieldName.FechaDeEvento)
                        If Not IsDBNull(Row.Item(FieldName.Origen)) Then .Origen = Row.Item(FieldName.Origen)
                        If Not IsDBNull(Row.Item(FieldName.Evento)) Then .Evento = Row.Item(FieldName.Evento)
                        If Not IsDBNull(Row.Item(FieldName.Descripcion)) Then .Descripcion = Row.Item(FieldName.Descripcion)
                        If Not IsDBNull(Row.Item(FieldName.UsuarioEvento)) Then .UsuarioEvento = Row.Item(FieldName.UsuarioEvento)
                        If Not IsDBNull(Row.Item(FieldName.Message)) Then .Message = Row.Item(FieldName.Message)
                    End With
                    Return BitacoraInfo
                End If
            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try

            ' Reached only when the table name is empty.
            Return Nothing
        End Function

        ''' <summary>
        ''' The "num_doc &gt; 0" filter hides rows removed by Delete, which negates num_doc. Only
        ''' the first matching row is returned; Nothing when there is none or the table name is
        ''' empty.
        ''' </summary>
        Public Function GetEntityObjects(ByVal Id As Integer) As CLS_BitacoraInterfaseAlphaInfo
            Try

                Dim MogulDAL As New CLS_MAESTRA
                MogulDAL.ConnectionString = m_ConnectionString
                HeaderTableName = MogulDAL.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then

                    ' The Id is formatted into the SQL text as a quoted literal. For example, Id
                    ' 15 yields "num_doc > 0 and num_doc = '15'". A zero or negative Id can never
                    ' match because of the num_doc > 0 condition.
                    Dim SQL As String = String.Format("Select * from {0} where num_doc > 0 and num_doc = '{1}' ", HeaderTableName, Id)
                    Dim dt As DataTable = SqlHelper.ExecuteDatatable(SQL, ConnectionString)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        ' Mapping goes through the DataRow overload, which repeats the
                        ' GetHeaderTableName lookup for the same book.
                        Return GetEntityObjects(dt.Rows(0))
                    End If

                End If

            Catch ex As System.Exception
                ' Unlike the other methods, this one rethrows the caught exception object itself
                ' instead of wrapping its message in a new Exception.
                Throw ex
            End Try

            ' Reached when the table name is empty or the query returns no rows.
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns the result of InsertinBook. Id is not in the value list. Returns 0 when
        ''' BitacoraInfo is Nothing or the table name is blank.
        ''' </summary>
        Public Function Insert(ByVal BitacoraInfo As CLS_BitacoraInterfaseAlphaInfo) As Integer

            Dim rValue As Integer
            Try

                Dim MogulDAL As New CLS_MAESTRA
                MogulDAL.ConnectionString = m_ConnectionString
                HeaderTableName = MogulDAL.GetHeaderTableName(BookName)

                If BitacoraInfo Is Nothing Then
                Else
                    With BitacoraInfo
                        Dim _values As New List(Of CLS_FieldValues)

                        ' The string names are handed to InsertinBook together with a
                        ' ModEnums.FieldType tag per value. The list is built before the
                        ' table-name check, so it is built even when nothing is written.
                        _values.Add(New CLS_FieldValues("FechaDeEvento", .FechaDeEvento, ModEnums.FieldType.Date))
                        _values.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Evento", .Evento, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("UsuarioEvento", .UsuarioEvento, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Message", .Message, ModEnums.FieldType.Char))

                        ' This check uses IsNullOrWhiteSpace, while GetEntityObjects and Delete
                        ' use IsNullOrEmpty. A whitespace-only table name therefore blocks Insert
                        ' and Update but passes the check in the read and delete methods.
                        If (Not String.IsNullOrWhiteSpace(HeaderTableName)) Then
                            ' InsertinBook receives BookName, not HeaderTableName. The lookup here
                            ' only decides whether the call is made.
                            Return Functions.InsertinBook(BookName, _values, Nothing, ConnectionString)
                        End If

                    End With
                End If

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try

            Return rValue
        End Function

        ''' <summary>
        ''' Sends the same six fields as Insert, keyed by .Id. Returns 0 when BitacoraInfo is
        ''' Nothing or the table name is blank.
        ''' </summary>
        Public Function Update(ByVal BitacoraInfo As CLS_BitacoraInterfaseAlphaInfo) As Integer

            Dim rValue As Integer
            Try

                Dim MogulDAL As New CLS_MAESTRA
                MogulDAL.ConnectionString = m_ConnectionString
                HeaderTableName = MogulDAL.GetHeaderTableName(BookName)

                If BitacoraInfo Is Nothing Then
                Else
                    With BitacoraInfo
                        Dim _values As New List(Of CLS_FieldValues)
                        _values.Add(New CLS_FieldValues("FechaDeEvento", .FechaDeEvento, ModEnums.FieldType.Date))
                        _values.Add(New CLS_FieldValues("Origen", .Origen, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Evento", .Evento, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Descripcion", .Descripcion, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("UsuarioEvento", .UsuarioEvento, ModEnums.FieldType.Char))
                        _values.Add(New CLS_FieldValues("Message", .Message, ModEnums.FieldType.Char))

                        If (Not String.IsNullOrWhiteSpace(HeaderTableName)) Then
                            ' The row is identified by .Id, which is not in the value list.
                            ' m_ConnectionString is read directly, holding the same value the
                            ' ConnectionString property returns.
                            Return Functions.UpdateinBook(BookName, _values, Nothing, .Id, m_ConnectionString)
                        End If

                    End With
                End If

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try

            Return rValue
        End Function

        ''' <summary>
        ''' Soft-deletes by negating NUM_DOC and returns the affected-row count, or 0 when the table
        ''' name is empty. For example, Delete(42) turns NUM_DOC 42 into -42, and
        ''' GetEntityObjects(42) then finds nothing. A second Delete(42) matches no row and returns
        ''' 0, while Delete(-42) would match the negated row and turn it back into 42.
        ''' </summary>
        Public Function Delete(ByVal Id As Integer) As Integer
            Try

                Dim MogulDAL As New CLS_MAESTRA
                MogulDAL.ConnectionString = m_ConnectionString
                HeaderTableName = MogulDAL.GetHeaderTableName(BookName)

                If Not String.IsNullOrEmpty(HeaderTableName) Then
                    ' The batch ends with SELECT @@RowCount, which reports how many rows the
                    ' UPDATE just changed. That count is what ExecuteScalar returns as the single
                    ' value.
                    Dim SQL As String = String.Format("UPDATE {0} SET NUM_DOC = (NUM_DOC * -1) WHERE NUM_DOC = {1}; SELECT @@RowCount ", HeaderTableName, Id)
                    ' The scalar is stored in an Integer, so the count is converted on assignment.
                    Dim o As Integer = SqlHelper.ExecuteScalar(SQL, ConnectionString, 0)
                    Return o
                End If

            Catch ex As System.Exception
                Throw New System.Exception(ex.Message)
            End Try

            ' Reached only when the table name is empty.
            Return 0
        End Function

    End Class

End Namespace
