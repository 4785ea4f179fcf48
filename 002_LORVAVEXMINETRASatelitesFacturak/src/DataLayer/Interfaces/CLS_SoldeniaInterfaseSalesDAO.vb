' Imports sales invoices from text files. ImportDocuments lists the .txt files in
' gSystemConfig.InputDirectory and hands each open reader to ReadDataFromFile, which fills a
' header table keyed "section.FIELD" and a list of detail rows. ImportDocuments then maps both
' onto a CLS_InterfaseGenericOperationInfo. Each parsed file is closed, moved into a monthly
' archive folder derived from the input directory, and then passed to the inherited Insert. A
' failure inside one file is reported through CoreException and SetNewMensaje and the loop moves
' on, while missing configuration ends the whole call with an exception.
Imports System.Data.SqlClient
Imports System.Text

Imports LORVAVEX.MINETRA.CoreFoundation.DataAccess.CRUD
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Imports LORVAVEX.PROCNASA.DataAccess

Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces
    Public Class CLS_SoldeniaInterfaseSalesDAO
        Inherits CLS_GenericSQLInterfaseDAO

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal SQLConnString As String)
            MyBase.New(SQLConnString)
        End Sub

        ''' <summary>
        ''' Processes one file at a time, and the inner Try keeps one bad file from stopping the
        ''' rest; only the configuration checks reach the outer Catch.
        ''' </summary>
        Public Sub ImportDocuments()
            Try
                If gSystemConfig IsNot Nothing Then
                    If Not String.IsNullOrEmpty(gSystemConfig.InputDirectory) Then
                        ' The "*.txt" pattern can also match longer extensions such as ".txt1",
                        ' which the case-insensitive check below filters out.
                        Dim PathsList As String() = System.IO.Directory.GetFiles(gSystemConfig.InputDirectory, "*.txt")
                        If PathsList IsNot Nothing AndAlso PathsList.Length > 0 Then
                            For Each sFileName As String In PathsList
                                Dim fileInfo As New System.IO.FileInfo(sFileName)
                                Dim file As System.IO.StreamReader = Nothing
                                ' Each file starts with no invoice of its own, and until it is moved
                                ' the error handler takes it from the input folder.
                                Dim Factura As CLS_InterfaseGenericOperationInfo = Nothing
                                Dim InputPath As String = gSystemConfig.InputDirectory
                                Try
                                    ' String.Compare with ignoreCase True returns 0 for ".TXT" as
                                    ' well as ".txt".
                                    If String.Compare(fileInfo.Extension, ".txt", True) = 0 Then
                                        Dim FullPathFileName As String = fileInfo.FullName
                                        If System.IO.File.Exists(FullPathFileName) Then
                                            ' The reader is opened here and has to be closed
                                            ' before the file can be moved; both the success path
                                            ' and the Catch close it.
                                            file = New System.IO.StreamReader(FullPathFileName, System.Text.Encoding.UTF8)
                                            If file IsNot Nothing Then
                                                Dim HeaderHash As New Hashtable
                                                Dim DetailsList As New List(Of Satelites.Facturak.EntityObjects.CLS_OperacionDetalleInfo)
                                                ' HeaderHash and DetailsList are filled in place;
                                                ' the Integer result is not used.
                                                ReadDataFromFile(file, HeaderHash, DetailsList)
                                                ' A Hashtable indexer returns Nothing for a missing
                                                ' key, so header fields absent from the file reach
                                                ' the properties below as Nothing rather than
                                                ' raising an error.
                                                If HeaderHash IsNot Nothing AndAlso HeaderHash.Count > 0 Then
                                                    Factura = New Facturak.EntityObjects.CLS_InterfaseGenericOperationInfo
                                                    With Factura
                                                        .TipoComprobante.Descripcion = HeaderHash("cfd.TIPODECOMPROBANTE")
                                                        .FolioSerie = HeaderHash("cfd.SERIE")
                                                        ' Branch, currency and exchange rate are fixed here,
                                                        ' not read from the file: every invoice gets branch
                                                        ' 1, "MXN" and a parity of "1".
                                                        .Sucursal.Id = 1
                                                        .FormaPago = HeaderHash("cfd.FORMADEPAGO")
                                                        .CondicionesPago = HeaderHash("cfd.CONDICIONESDEPAGO")
                                                        .MetodoPago = HeaderHash("cfd.METODODEPAGO")
                                                        .MotivoDescuento = ""
                                                        .Moneda = "MXN"
                                                        .Paridad = "1"
                                                        .NumeroControl = HeaderHash("cfd.MENSAJEPDF")
                                                        .Receptor.ClaveCliente = HeaderHash("cfd.NUMCLIENTE")
                                                        .Receptor.Rfc = HeaderHash("receptor.RFC")
                                                        ' The same value feeds more than one property:
                                                        ' RAZONSOCIAL fills both names, DELEG fills both
                                                        ' Localidad and Municipio, and NUMCLIENTE also goes
                                                        ' to Observaciones1.
                                                        .Receptor.NombreComercial = HeaderHash("receptor.RAZONSOCIAL")
                                                        .Receptor.RazonSocial = HeaderHash("receptor.RAZONSOCIAL")
                                                        .Receptor.DomicilioFical.Calle = HeaderHash("receptor.CALLE")
                                                        .Receptor.DomicilioFical.noExterior = HeaderHash("receptor.NUMEXT")
                                                        .Receptor.DomicilioFical.noInterior = HeaderHash("receptor.NUMINT")
                                                        .Receptor.DomicilioFical.Referencia = ""
                                                        .Receptor.DomicilioFical.Colonia = HeaderHash("receptor.COLONIA")
                                                        .Receptor.DomicilioFical.Localidad = HeaderHash("receptor.DELEG")
                                                        .Receptor.DomicilioFical.Municipio = HeaderHash("receptor.DELEG")
                                                        .Receptor.DomicilioFical.Estado = HeaderHash("receptor.ESTADO")
                                                        .Receptor.DomicilioFical.Pais = HeaderHash("receptor.PAIS")
                                                        .Receptor.DomicilioFical.CodigoPostal = HeaderHash("receptor.CP")
                                                        .Receptor.Email = HeaderHash("receptor.EMAIL1")
                                                        .EntregarA.NombreComercial = ""
                                                        .EntregarA.RazonSocial = ""
                                                        .EntregarA.DomicilioFical.Calle = ""
                                                        .EntregarA.DomicilioFical.Estado = ""
                                                        .Subtotal = HeaderHash("cfd.SUBTOTAL")
                                                        .DescuentoPorciento = 0D
                                                        .DescuentoImporte = HeaderHash("cfd.DESCUENTO")
                                                        .IvaRetenido = 0D
                                                        .IsrRetenido = 0D
                                                        .TasaIva = HeaderHash("impuesto_trasladado.TASA")
                                                        .TotalIva = HeaderHash("impuesto_trasladado.IMPORTE")
                                                        .ISHPorciento = 0D
                                                        .ISHImporte = 0D
                                                        .TotalImporte = HeaderHash("cfd.TOTAL")
                                                        .Estatus = ""
                                                        .Observaciones1 = HeaderHash("cfd.NUMCLIENTE")
                                                        .Observaciones2 = HeaderHash("cfd.RUTA")
                                                        .Observaciones3 = ""
                                                        .Observaciones4 = ""
                                                        .Observaciones5 = ""
                                                        .ExtraNumerico1 = 0D
                                                        .ExtraNumerico2 = 0D
                                                        .ExtraNumerico3 = 0D
                                                        .ExtraNumerico4 = 0D
                                                        .ExtraNumerico5 = 0D
                                                        .esEditable = False
                                                        .IepsPorciento = 0.0
                                                        .IepsImporte = 0.0
                                                        .ISHPorciento = 0.0
                                                        .ISHImporte = 0.0

                                                        ' Keeps the source file name on the invoice so the
                                                        ' stored record can be traced back to its text file.
                                                        .FacturakFileNameTXT = fileInfo.Name
                                                        .Observaciones6 = ""
                                                        .Observaciones7 = ""
                                                        .Observaciones8 = ""
                                                        .Observaciones9 = ""
                                                        .Observaciones10 = ""
                                                        .ExtraNumerico6 = 0D
                                                        .ExtraNumerico7 = 0D
                                                        .ExtraNumerico8 = 0D
                                                        .ExtraNumerico9 = 0D
                                                        .ExtraNumerico10 = 0D
                                                    End With
                                                    ' The list object filled by ReadDataFromFile is
                                                    ' attached as is, with the detail rows in the order
                                                    ' their bracket lines appeared.
                                                    Factura.Detalle = DetailsList
                                                End If
                                                ' Closing before File.Move matters, because an open
                                                ' read handle keeps Windows from moving the file.
                                                file.Close()
                                                file.Dispose()
                                                ' The archive folder is the result of mod_path_ on
                                                ' the input directory, followed by "_" and the
                                                ' current year and month as yyyyMM, then the
                                                ' subfolder "A". After the move below, InputPath
                                                ' names the folder the file really lies in, so a
                                                ' failure in Insert gives the error handler the
                                                ' right place.
                                                InputPath = String.Format("{0}{1}\{2}",
                                                                                      PROCNASA.Funciones.mod_path_(gSystemConfig.InputDirectory),
                                                                                      Format(Now, "_yyyyMM"),
                                                                                      "A")
                                                If Not System.IO.Directory.Exists(InputPath) Then System.IO.Directory.CreateDirectory(InputPath)
                                                Dim MyFileName As String = System.IO.Path.Combine(InputPath, fileInfo.Name)
                                                ' File.Move throws when the target exists, so a file
                                                ' of the same name archived earlier in the same
                                                ' month is deleted and replaced.
                                                If System.IO.File.Exists(MyFileName) Then
                                                    System.IO.File.Delete(MyFileName)
                                                End If
                                                System.IO.File.Move(FullPathFileName, MyFileName)
                                                ' The insert runs only after the file has left the
                                                ' input folder, so a run that fails here does not
                                                ' read the same file again on the next pass.
                                                Insert(Factura)
                                            End If
                                        Else
                                            ' This is raised when a listed file is gone by the
                                            ' time it is opened; the Catch below handles it like
                                            ' any other per-file error.
                                            Throw New System.Exception("No encontré la tabla de detalle.")
                                        End If
                                    End If
                                Catch ex As System.Exception
                                    ' The reader may still be open if parsing threw, and it must
                                    ' be closed before CoreException can move the file.
                                    If file IsNot Nothing Then
                                        file.Close()
                                        file.Dispose()
                                    End If
                                    Dim MsgParamError As String = "ErrorImportacion:" & fileInfo.Name & ":" & ex.Message
                                    ex = New CoreException(ex.Message, MsgParamError)
                                    CoreException.CoreException_MoverArchivosImportacion_AError(fileInfo.Name, InputPath)
                                    CoreException.CoreException_EnviarCorreoError("ErrorImportacion:" & fileInfo.Name, "")
                                    ' Nothing is rethrown here, so the For Each continues with the
                                    ' next file.
                                    SetNewMensaje(MsgParamError)
                                End Try
                            Next
                        End If
                    Else
                        Throw New System.Exception("Debe indicar el directorio de entrada de la interface.")
                    End If
                Else
                    Throw New System.Exception("Debe completar la configuración de la interface.")
                End If
            Catch ex As System.Exception
                ' The fixed text "CLS_FilesGenericDAO.ImportDocuments: " is put before the
                ' message, which is written to the console and rethrown; only the message text
                ' carries over to the new exception.
                Dim strMsgTrace As String = String.Format("CLS_FilesGenericDAO.ImportDocuments: {0}", ex.Message)
                Console.WriteLine(strMsgTrace)
                Throw New System.Exception(strMsgTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Reads the rest of the stream and splits it on "|", so "a|b|c" becomes three strings. It
        ''' returns Nothing when the reader is Nothing, and afterwards the reader is at its end.
        ''' </summary>
        Private Function SplitDataIntoStrings(ByVal mFile As IO.StreamReader) As String()

            Dim StreamData As String = Nothing
            Dim DataRows As String() = Nothing
            If mFile Is Nothing Then
            Else
                StreamData = mFile.ReadToEnd
                If StreamData Is Nothing Then
                Else
                    DataRows = StreamData.Split(New Char() {"|"c})
                End If
            End If

            Return DataRows

        End Function

        ''' <summary>
        ''' Parses one file in two passes over the same reader. First, header lines become entries
        ''' of HeaderHash until the "[concepto]" section is reached. Then every following bracket
        ''' line starts a new detail row. Always returns 0.
        ''' </summary>
        Private Function ReadDataFromFile(ByVal HeaderFileStream As IO.StreamReader, ByRef HeaderHash As Hashtable, ByRef DetailsList As List(Of CLS_OperacionDetalleInfo)) As Integer

            Dim FileRow As String = ""
            Dim Campos As String(), Key, Value As String
            Dim TipoRegistro As String = "data"
            Dim DetailRow As CLS_OperacionDetalleInfo = Nothing

            ' The loop stops right after the "[concepto]" line is read, leaving that line in
            ' FileRow for the second loop.
            While Not HeaderFileStream.EndOfStream AndAlso TipoRegistro <> "concepto"
                FileRow = HeaderFileStream.ReadLine()
                ' A line counts as a section line when its second character is "[" or its last
                ' character is "]". Lines shorter than two characters make Substring throw, and
                ' ImportDocuments treats that as a failed file.
                If Not FileRow.Substring(1, 1) = "[" And Not FileRow.Substring(FileRow.Length - 1, 1) = "]" Then
                    Campos = FileRow.Split(";")
                    ' The section name is lowercased and the field name is uppercased: under
                    ' "[cfd]", the line "total;116.00" is stored as key "cfd.TOTAL" with value
                    ' "116.00". A line without ";" makes Campos(1) throw, and a repeated key makes
                    ' Hashtable.Add throw.
                    Key = String.Format("{0}.{1}", TipoRegistro.ToLower(), Campos(0).ToString.ToUpper)
                    Value = Campos(1).ToString()
                    HeaderHash.Add(Key, Value)
                Else
                    ' Mid drops the first and last characters, so "[Receptor]" sets TipoRegistro
                    ' to "receptor"; before any section line the prefix is "data".
                    TipoRegistro = Mid(FileRow, 2, Len(FileRow) - 2).ToLower()
                End If
            End While
            ' Each pass handles the line already held in FileRow and then reads the next one, until
            ' ReadLine returns Nothing past the file's last line.
            While FileRow IsNot Nothing
                ' The first pass through this loop sees the "[concepto]" line itself, which
                ' creates the first detail row before any field line can reach the Select.
                If Not FileRow.Substring(1, 1) = "[" And Not FileRow.Substring(FileRow.Length - 1, 1) = "]" Then
                    Campos = FileRow.Split(";")
                    ' Field names outside these cases are ignored. Each case writes to the most
                    ' recently created DetailRow, so all fields between two bracket lines belong
                    ' to one row.
                    Select Case Campos(0).ToString.ToUpper
                        Case "CODIGO"
                            DetailRow.Codigo = GetStringValue(Campos, 1)
                        Case "CANTIDAD"
                            DetailRow.Cantidad = GetDecimalValue(Campos, 1)
                        Case "UNIDAD"
                            DetailRow.Unidades = GetStringValue(Campos, 1)
                        Case "DESCRIPCION"
                            DetailRow.Descripcion = GetStringValue(Campos, 1)
                        Case "PRECIO"
                            DetailRow.ValorUnitario = GetDecimalValue(Campos, 1)
                        Case "IMPORTE"
                            DetailRow.Importe = GetDecimalValue(Campos, 1)
                        Case "PRECPUB"
                            DetailRow.ExtraNumerico1 = GetDecimalValue(Campos, 1)
                        Case "CVTA"
                            DetailRow.Observaciones = GetStringValue(Campos, 1)
                    End Select
                Else
                    ' The row is added to DetailsList before its fields are set; because the list
                    ' holds the same object, the later assignments still show up in the list.
                    DetailRow = New CLS_OperacionDetalleInfo
                    If DetailRow IsNot Nothing Then
                        DetailsList.Add(DetailRow)
                    End If
                End If
                FileRow = HeaderFileStream.ReadLine
            End While

            Return 0
        End Function

    End Class
End Namespace
