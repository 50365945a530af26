' Strips complement nodes from a CFDI invoice XML held in a comprobante's CFDXML string and reads
' the fiscal stamp UUID from a file. RemoveComplementosNode parses the string, deletes every child
' of the cfdi:Complemento element except the TimbreFiscalDigital stamp, and removes each
' ComplementoConcepto under the cfdi:Concepto lines. It then writes the document back into CFDXML.
' GetUUID depends on this cleanup: it loads the file, calls RemoveAddendaNode and then
' RemoveComplementosNode on the text, and looks the UUID up in a TimbreFiscalDigital table.
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataAccessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.Utilities
Imports System.Web.UI
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataTransferObject
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Componentes.Procnasa.BusinessLayer
Imports LORVAVEX.MINETRA.Componentes.Procnasa.EntityObjects
Imports LORVAVEX.EFACTURAS.Core.DataTransferObject
Imports LORVAVEX.EFACTURAS.Core.DataAccessLayer
Imports LORVAVEX.EFACTURAS.Core.EntityObjects
Imports LORVAVEX.EFACTURAS.Core.BusinessLayer
Imports LORVAVEX.EFACTURAS.Core.Utilities
Namespace BusinessLayer
Partial Public Class CLS_IoXMLBAL

    ''' <summary>
    ''' ComprobanteInfo is rewritten in place. The result is True only when a payroll (Nomina)
    ''' complement is found; in that case CFDXML is left unchanged. Otherwise the result is False
    ''' after the rewrite.
    ''' </summary>
    Public Function RemoveComplementosNode(ByRef ComprobanteInfo As Facturak.CLS_ComprobanteInfo) As Boolean
        Try
            If ComprobanteInfo IsNot Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                Dim XmlDoc As New XmlDocument()
                XmlDoc.LoadXml(ComprobanteInfo.CFDXML)
                Dim Root As XmlNode = XmlDoc.DocumentElement
                Dim Writer As StringWriter
                Dim XmlWriter As XmlTextWriter
                If Root IsNot Nothing Then
                    For Each Node As XmlNode In Root.ChildNodes
                        ' Names are matched case-insensitively as substrings, so any prefixed or
                        ' longer element name containing the text also matches.
                        If InStr(Node.Name.ToString().ToUpper(), "cfdi:Complemento".ToUpper()) > 0 AndAlso Node.HasChildNodes Then
                            Dim Count As Integer = Node.ChildNodes.Count
                            ' Repeats the scan of the complement's children once for each child it
                            ' had at the start.
                            For Index As Integer = 1 To Count
                                For Each Child As XmlNode In Node.ChildNodes
                                    If InStr(Child.Name.ToString().ToUpper(), "nomina:Nomina".ToUpper()) Or InStr(Child.Name.ToString().ToUpper(), "nomina12:Nomina".ToUpper()) > 0 Then
                                        ' Returns at once, so a document containing payroll keeps
                                        ' all its complements, including any already removed in
                                        ' earlier passes of this in-memory copy, since CFDXML is
                                        ' never reassigned.
                                        Return True
                                    End If
                                    ' Both the prefixed and the bare stamp name are kept, so the
                                    ' UUID remains readable after the cleanup.
                                    If InStr(Child.Name.ToString().ToUpper(), "tfd:TimbreFiscalDigital".ToUpper()) > 0 Or InStr(Child.Name.ToString().ToUpper(), "TimbreFiscalDigital".ToUpper()) > 0 Then
                                    Else
                                        Node.RemoveChild(Child)
                                    End If
                                Next
                            Next
                        End If
                        If InStr(Node.Name.ToString().ToUpper(), "cfdi:Conceptos".ToUpper()) > 0 AndAlso Node.HasChildNodes Then
                            For Each Concepto As XmlNode In Node.ChildNodes
                                If InStr(Concepto.Name.ToString().ToUpper(), "cfdi:Concepto".ToUpper()) > 0 Then
                                    For Each ConceptoChild As XmlNode In Concepto.ChildNodes
                                        If InStr(ConceptoChild.Name.ToString().ToUpper(), "cfdi:ComplementoConcepto".ToUpper()) > 0 Or InStr(ConceptoChild.Name.ToString().ToUpper(), "ComplementoConcepto".ToUpper()) > 0 Then Concepto.RemoveChild(ConceptoChild)
                                    Next
                                End If
                            Next
                        End If
                    Next
                Else
                    ' The catch below wraps this exception like any other failure.
                    Throw New Exception("El XML no es válido.")
                End If
                Writer = New StringWriter()
                XmlWriter = New XmlTextWriter(Writer)
                XmlDoc.WriteTo(XmlWriter)
                ComprobanteInfo.CFDXML = Writer.ToString()
            Else
                Throw New Exception("No recibí todos los parámetros para ejecutar esta función.")
            End If
        Catch ex As Exception
            ' Every error is re-thrown as a plain Exception carrying this prefixed message, and
            ' the message is also written to the console.
            Dim Message As String = String.Format("CLS_AddendaBAL.DeleteAddendaNodeFromCFD: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
        Return False
    End Function

    Public Overridable Function GetUUID(ByVal FilePath As String) As String
        Dim UUID As String = String.Empty
        Try
            Dim Comprobante As New Facturak.CLS_ComprobanteInfo()
            ' Replaces UTF-8 byte pairs that were read as single characters with the intended ü
            ' and Ü before parsing.
            Comprobante.CFDXML = ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            RemoveAddendaNode(Comprobante)
            RemoveComplementosNode(Comprobante)
            Dim Reader As New StringReader(Comprobante.CFDXML)
            Dim Data As New DataSet()
            Data.ReadXml(Reader)
            ' IsValid is checked against the file on disk, not against the cleaned text.
            If Not IsValid(FilePath) Then
                Return Nothing
            End If
            Dim Doc As XDocument = XDocument.Load(FilePath)
            If Doc IsNot Nothing Then
                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                    ' The UUID comes from the first row of the TimbreFiscalDigital table in
                    ' ActualDataSet.
                    UUID = CStr(ActualDataSet.Tables("TimbreFiscalDigital").AsEnumerable().ElementAtOrDefault(0)("UUID"))
                Else
                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                End If
            End If
        Catch ex As Exception
            ' Any failure, including a missing stamp table, gives Nothing instead of an exception.
            Return Nothing
        End Try
        Return UUID
    End Function

End Class
End Namespace
