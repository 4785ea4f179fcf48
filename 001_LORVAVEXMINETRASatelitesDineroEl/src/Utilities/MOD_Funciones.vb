' Turns a CLS_ComprobanteInfo into XML text and back with XmlSerializer, so the two functions form
' a pair: text from SerializeConprobante can be read by DeserializeConprobante.
Imports System.Xml.Serialization
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace Utilities
Public Module MOD_Funciones
    Public Function SerializeConprobante(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As String
        ' Writing through a StringWriter makes the XML declaration state utf-16 encoding.
        Dim oStringWriter As StringWriter = New StringWriter()
        Try
            Dim oSerializer As XmlSerializer = New XmlSerializer(GetType(CLS_ComprobanteInfo))
            oSerializer.Serialize(oStringWriter, ComprobanteInfo)
            Return oStringWriter.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function DeserializeConprobante(ByVal ComprobanteXml As String) As CLS_ComprobanteInfo
        Try
            Dim oSerializer As XmlSerializer = New XmlSerializer(GetType(CLS_ComprobanteInfo))
            Dim oStringReader As StringReader = New StringReader(ComprobanteXml)
            ' If the text is not valid XML for this type, Deserialize throws an
            ' InvalidOperationException that wraps the cause.
            Return CType(oSerializer.Deserialize(oStringReader), CLS_ComprobanteInfo)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
End Module
End Namespace
