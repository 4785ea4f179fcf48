' Manages a book of field mappings for imports: it loads, saves and deletes mappings through a
' data-access object, and rebuilds them from an embedded CSV resource. ImportarCSV passes the
' resource text to ImportarCSVsABookDeEquivalencias. That method parses the text with LeerCSVaDT
' and deletes the stored mappings of every product found. It then saves one header, with its
' detail fields, for each distinct Producto/BookOrigen/BookDestino combination. GetBookStructure
' describes the book's template, whose fields GetTemplateFieldCollection builds from
' comma-separated specs.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports System.Reflection
Imports System.Xml.Serialization

Namespace BusinessLayer
Public Class CLS_FieldsImport_BAL
    Public Const Version As String = "1.0.0.0"
    Public Const BookName As String = "gFieldsImport"
    ''' <summary>
    ''' Data-access object behind every data call here; the constructor creates it, and
    ''' ConnectionString reads and writes straight through to it.
    ''' </summary>
    Dim FieldsImportDAL As CLS_FieldsImport_DAL

    Public Property ConnectionString As String
        Get
            Return Me.FieldsImportDAL.ConnectionString
        End Get
        Set(ByVal Value As String)
            Me.FieldsImportDAL.ConnectionString = Value
        End Set
    End Property

    ''' <summary>
    ''' The connection string, empty unless given, is handed to the data-access object unchanged.
    ''' </summary>
    Public Sub New(Optional ConnectionString As String = "")
        FieldsImportDAL = New CLS_FieldsImport_DAL(ConnectionString)
    End Sub

    Public Function GetEntityObject(Id As Integer) As CLS_FieldsImport_Info
        Try
            Return FieldsImportDAL.GetEntityObject(Id)
        Catch ex As Exception
            ' Only the message is passed on; the original exception type and stack trace are not
            ' carried into the new exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' An ID of 0 marks a new record and goes to Insert; any other ID goes to Update. The data
    ''' layer's result is returned. A Nothing argument skips both calls and returns 0.
    ''' </summary>
    Public Function Save(FieldsImportInfo As CLS_FieldsImport_Info) As Integer
        Try
            If FieldsImportInfo IsNot Nothing Then
                If FieldsImportInfo.ID = 0 Then
                    Return FieldsImportDAL.Insert(FieldsImportInfo)
                Else
                    Return FieldsImportDAL.Update(FieldsImportInfo)
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Deletes the header row for a mapping ID and returns the data layer's result.
    ''' </summary>
    Public Function DeleteHeaderTable(Id As Integer) As Integer
        Return FieldsImportDAL.DeleteHeaderTable(Id)
    End Function

    ''' <summary>
    ''' Deletes the detail rows keyed by the same mapping ID as the header.
    ''' </summary>
    Public Function DeleteDetailTable(Id As Integer) As Integer
        Return FieldsImportDAL.DeleteDetailTable(Id)
    End Function

    Public Function GetFieldsByProduct(productName As String) As List(Of CLS_FieldsImport_Info)
        Return FieldsImportDAL.GetFieldsByProduct(productName)
    End Function

#Region "Importacion"

    ''' <summary>
    ''' Turns CSV text into a table of string columns named by the first line. Values are split on
    ''' every comma with no quoting, and the first seven values of each data row fill columns 0 to 6
    ''' in order. A header with fewer than seven names, or a row with fewer than seven values, fails
    ''' and is reported by row index.
    ''' </summary>
    Private Function LeerCSVaDT(ByVal FileContent As String) As DataTable
        Dim LineaMala As Integer
        Try
            Dim dtEquivalencias As New DataTable("Equivalencias")
            ' For example, "a,b,c,d,e,f,g\r\n1,2,3,4,5,6,7\n" loses its CR, then its trailing LF.
            ' It splits into two lines: a header and one data row.
            Dim ColumnasCSV() As String = FileContent.Replace(ControlChars.Cr, String.Empty).TrimEnd(ControlChars.Lf).Split(ControlChars.Lf)
            Dim Cabecera As String() = ColumnasCSV(0).Split(","c)
            For Each strColumnName As String In Cabecera
                dtEquivalencias.Columns.Add(New DataColumn() With {.ColumnName = strColumnName, .DataType = GetType(String)})
            Next
            ' Row 0 is the header. The line feeds that end the text are trimmed before the split,
            ' so the last element is the last data row, with or without a final line feed.
            For fila As Integer = 1 To ColumnasCSV.Length - 1
                LineaMala = fila
                Dim array() As String = ColumnasCSV(fila).Split(","c)
                Dim dr As DataRow = dtEquivalencias.NewRow
                dr(0) = array(0)
                dr(1) = array(1)
                dr(2) = array(2)
                dr(3) = array(3)
                dr(4) = array(4)
                dr(5) = array(5)
                dr(6) = array(6)
                dtEquivalencias.Rows.Add(dr)
            Next
            Return dtEquivalencias
        Catch ex As Exception
            ' LineaMala is still 0 when the failure happens before the first data row, for example
            ' while reading the header.
            Throw New Exception(String.Format("Error En El Indice {0}", LineaMala))
        End Try
    End Function

    ''' <summary>
    ''' File holds the CSV text itself, not a path.
    ''' </summary>
    Private Sub ImportarCSVsABookDeEquivalencias(ByVal File As String)
        Try
            Dim info As CLS_FieldsImport_Info
            Dim infoDet As CLS_FieldsImportDetail_Info
            Dim mae As New CLS_MAESTRA()
            Dim dt As DataTable = LeerCSVaDT(File)
            ' Distinct product names, used only to clear the old mappings before any new one is
            ' saved.
            Dim dtProduct As DataTable = dt.DefaultView.ToTable(True, "Producto")
            ' Distinct Producto/BookOrigen/BookDestino triples; each one becomes one saved header.
            Dim dtHead As DataTable = dt.DefaultView.ToTable(True, "Producto", "BookOrigen", "BookDestino")
            Dim liInfo As List(Of CLS_FieldsImport_Info)
            If dtProduct IsNot Nothing AndAlso dtProduct.Rows.Count > 0 Then
                For Each drG As DataRow In dtProduct.Rows
                    liInfo = GetFieldsByProduct(drG("Producto").ToString())
                    If liInfo IsNot Nothing AndAlso liInfo.Count > 0 Then
                        For Each inf As CLS_FieldsImport_Info In liInfo
                            ' Both the header and its details are removed by the header's ID, so a
                            ' re-import replaces a product's mappings instead of adding
                            ' duplicates. The results are not used.
                            Dim id = DeleteHeaderTable(inf.ID)
                            Dim id1 = DeleteDetailTable(inf.ID)
                        Next
                    End If
                Next
            End If
            For i As Integer = 0 To dtHead.Rows.Count - 1
                Dim dr As DataRow = dtHead.Rows(i)
                ' A fresh object is built for each triple, so Save takes the Insert path when its
                ' ID is 0.
                info = New CLS_FieldsImport_Info()
                info.Producto = dr("Producto").ToString
                info.BookOrigen = dr("BookOrigen").ToString
                info.BookDestino = dr("BookDestino").ToString
                ' A source book whose name contains "DET" in any letter case, such as
                ' "FacturaDet", maps to the destination's detail table name; any other name maps
                ' to its header table name.
                If dr.Item("BookOrigen").ToString.ToUpper.Contains("DET") Then
                    info.BookDestinoInterno = mae.GetDetailTableName(dr("BookDestino").ToString)
                Else
                    info.BookDestinoInterno = mae.GetHeaderTableName(dr("BookDestino").ToString)
                End If
                info.Detalle = New List(Of CLS_FieldsImportDetail_Info)
                ' Detail rows are matched on the header's Producto, BookOrigen and BookDestino, so a
                ' BookOrigen under two products or destinations gives each header only its own fields.
                Dim drs As DataRow() = dt.Select(String.Format("Producto = '{0}' AND BookOrigen = '{1}' AND BookDestino = '{2}'", dr("Producto").ToString(), dr("BookOrigen").ToString(), dr("BookDestino").ToString()))
                For Each drd As DataRow In drs
                    infoDet = New CLS_FieldsImportDetail_Info()
                    infoDet.CampoOrigen = drd.Item("CampoOrigen").ToString
                    infoDet.CampoDestino = drd.Item("CampoDestino").ToString
                    infoDet.TipoCampo = drd.Item("TipoCampo").ToString
                    infoDet.Parametro = drd.Item("Parametro").ToString
                    info.Detalle.Add(infoDet)
                Next
                ' Each header is saved together with its Detalle list; the returned value is not
                ' used.
                Save(info)
            Next
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Entry point for the import, fed from the embedded equivalences resource.
    ''' </summary>
    Public Sub ImportarCSV()
        ImportarCSVsABookDeEquivalencias(My.Resources.EquivalenciasGuardata)
    End Sub
#End Region


    ''' <summary>
    ''' Builds the module book named BookName, with a "FieldsImport" template that carries the
    ''' Version constant and the generated field list.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Try
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .Description = "Campos para importacion"
                .IsForModule = True
                .Name = BookName
            End With
            Dim Tem As New CLS_Template("FieldsImport")
            With Tem
                .Description = BookName
                .Fields = GetTemplateFieldCollection()
                .Version = Version
            End With
            Return New CLS_BookStructure(AssemblyName, BookInfo, "FieldsImport", Tem)
        Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure:  {0}", ex.Message))
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Each spec string holds 15 comma positions: X, Y, field name, description, type, width,
    ''' length, mandatory, base field, hide, multiline, read-only, email, default value and section.
    ''' The first four specs are header (E) fields and the last four are detail (D) fields.
    ''' </summary>
    Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim FieldCollection As New CLS_Template_Field_Collection
        Dim sFields As New List(Of String)
        ' This formats to "0,20,Producto,Producto,Texto,112,100,No,0,No,No,No,No,,E". That gives X
        ' 0, Y 20, width 112, length 100 and section E.
        sFields.Add(String.Format("{0},{1},{2},Producto,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 20, "Producto", 112, 100))
        sFields.Add(String.Format("{0},{1},{2},BookOrigen,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 40, "BookOrigen", 112, 100))
        sFields.Add(String.Format("{0},{1},{2},BookDestino,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 60, "BookDestino", 112, 100))
        sFields.Add(String.Format("{0},{1},{2},BookDestinoInterno,Texto,{3},{4},No,0,No,No,No,No,,E", 0, 80, "BookDestinoInterno", 112, 100))
        sFields.Add(String.Format("{0},{1},{2},CampoOrigen,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 100, "CampoOrigen", 112, 100))
        sFields.Add(String.Format("{0},{1},{2},CampoDestino,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 120, "CampoDestino", 112, 50))
        sFields.Add(String.Format("{0},{1},{2},TipoCampo,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 140, "TipoCampo", 112, 50))
        sFields.Add(String.Format("{0},{1},{2},Parametro,Texto,{3},{4},No,0,No,No,No,No,,D", 0, 160, "Parametro", 112, 50))

        Dim I As Integer = 0
        Dim Orden As Integer = 5
        For Each strFields As String In sFields
            Dim Campo As New CLS_Template_Fields
            Dim arrField() As String = strFields.Split(","c)
            ' TabIndex rises by 5 per field, giving 5, 10, … 40 for the eight specs.
            I = I + Orden
            Campo.Coord_X = Convert.ToInt32(arrField(0))
            Campo.Coord_Y = Convert.ToInt32(arrField(1))
            Campo.TabIndex = I
            Campo.FieldName = arrField(2)
            Campo.Description = arrField(3)
            ' A type outside these six leaves FieldType unset; only "Numero" also clears Letter.
            Select Case arrField(4)
                Case "Texto"
                    Campo.FieldType = "TEXTO"
                Case "Clave"
                    Campo.FieldType = "CLAVE"
                Case "Numero"
                    Campo.FieldType = "NUMERO"
                    Campo.Letter = ""
                Case "Fecha"
                    Campo.FieldType = "FECHA"
                Case "Archivo"
                    Campo.FieldType = "ARCHIVO"
                Case "SINO"
                    Campo.FieldType = "SINO"
            End Select
            Campo.Width = Convert.ToInt32(arrField(5))
            ' A length or base field of "0" leaves that property unset rather than setting it to
            ' zero.
            If arrField(6) <> "0" Then Campo.Length = Convert.ToInt32(arrField(6))
            ' "Si" gives 1 and anything else gives 0; every spec here uses "No", so all these
            ' flags end up 0.
            Campo.isMandatory = IIf(arrField(7) = "Si", 1, 0)
            If arrField(8) <> "0" Then Campo.BaseField = Convert.ToInt32(arrField(8))
            Campo.Hide = IIf(arrField(9) = "Si", 1, 0)
            Campo.MultiLine = IIf(arrField(10) = "Si", 1, 0)
            Campo.Read_Only = IIf(arrField(11) = "Si", 1, 0)
            Campo.IsEmail = IIf(arrField(12) = "Si", 1, 0)
            Campo.DefaultValue = arrField(13)
            ' Only "E" or "D" set the section and ActualizaChecka; any other letter leaves both
            ' untouched.
            If arrField(14) = "E" Then
                Campo.SectionType = "E"c
                Campo.ActualizaChecka = True
            ElseIf arrField(14) = "D" Then
                Campo.SectionType = "D"c
                Campo.ActualizaChecka = True
            End If

            FieldCollection.Add(Campo)
        Next
        Return FieldCollection

    End Function

End Class

End Namespace
