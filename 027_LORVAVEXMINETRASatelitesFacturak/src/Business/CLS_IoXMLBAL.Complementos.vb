' Cleans the complement section of an electronic invoice XML and reads the stamp UUID from an
' invoice file. RemoveComplementosNode parses the XML held in a CLS_ComprobanteInfo, prunes
' children and grandchildren of the complement node by case-insensitive substring matches on
' element names, and writes the result back into the same object. GetUUID reads a file, strips its
' addenda and then its complements through those two removers, and returns the UUID, or Nothing on
' any failure.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Xml.Xsl
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Imports System.CodeDom.Compiler
Imports Microsoft.Win32
Imports System.Web.Services
Imports System.Data.SqlClient
Imports System.Data
Imports System.ServiceModel
Imports System.ServiceModel.Web

Imports LORVAVEX.MINETRA.Satelites.Facturak.Business.Interfaces
Imports System.Xml.Schema
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib
Imports LORVAVEX.MINETRA.Satelites.Facturak.SAT
Imports LORVAVEX.MINETRA.Satelites.Facturak.Utils
Imports ns = System.Collections.Specialized
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data.SQLEngine
Imports LORVAVEX.MINETRA.Satelites.Facturak.CFDLib.CFDInfo

Namespace Business

    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Returns True as soon as a stamp node is found, and False after pruning. A Nothing
        ''' argument returns False and leaves everything untouched. On a True return the document is
        ''' not written back, so removals already made in memory are discarded and CFDXML keeps its
        ''' original text. For example, with complement children [X, TimbreFiscalDigital], X is
        ''' removed from the DOM, the stamp then returns True, and CFDXML is unchanged.
        ''' </summary>
        Public Function RemoveComplementosNode(ByRef ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
            Try
                If Not ComprobanteInfo Is Nothing Then
                    If Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                        Dim ComprobanteNode As XmlNode
                        Dim ComprobanteXML As XmlDocument = New XmlDocument()
                        ComprobanteXML.LoadXml(ComprobanteInfo.CFDXML) 'Load XML dentro del objeto 

                        ' DocumentElement is the root, so the scan below covers only the root's
                        ' direct children.
                        Dim CompRoot As XmlElement = ComprobanteXML.DocumentElement 'Raiz del XML [cfdi:Comprobante]
                        ComprobanteNode = CType(CompRoot, XmlNode)
                        'Se busca en el nodo del comprobante

                        If Not ComprobanteNode Is Nothing Then
                            For Each ComprobanteChildNode As XmlNode In ComprobanteNode.ChildNodes

                                ' InStr on uppercased names matches any name that contains the
                                ' constant anywhere, prefix included, so more than one root child
                                ' can be treated as a complement.
                                If InStr(ComprobanteChildNode.Name.ToString.ToUpper, CFDI_ComplementoNode.ToUpper) > 0 Then
                                    'Tiene complemento entonces nos falta cual node de complemento es el que trae
                                    'el TimbreFiscalDigital

                                    If ComprobanteChildNode.HasChildNodes Then
                                        ' The children are copied to a list first because
                                        ' RemoveChild inside this loop would otherwise change the
                                        ' live ChildNodes collection while it is being enumerated.
                                        For Each ComplementoChildNode As XmlNode In ComprobanteChildNode.ChildNodes.Cast(Of XmlNode)().ToList()

                                            ' Only complement children checked before the stamp
                                            ' are removed, so the stamp node's position decides
                                            ' how much gets pruned.
                                            If InStr(ComplementoChildNode.Name.ToString.ToUpper, CFDI_TimbreFiscalNODE.ToUpper) > 0 Or InStr(ComplementoChildNode.Name.ToString.ToUpper, REP_TimbreFiscalNODE.ToUpper) > 0 Then
                                                Return True
                                            Else
                                                ' Children matching the CFDiEdM or Bancos constants
                                                ' are kept, so the second pass below can clean them.
                                                If Not (InStr(ComplementoChildNode.Name.ToString.ToUpper, CFDI_CFDiEdMNODE.ToUpper) > 0 Or InStr(ComplementoChildNode.Name.ToString.ToUpper, CFDI_BancosNode.ToUpper) > 0) Then
                                                    ComprobanteChildNode.RemoveChild(ComplementoChildNode)
                                                End If
                                            End If

                                        Next

                                        'Sacamos el Documento Relacionado del complemento
                                        If InStr(ComprobanteChildNode.Name.ToString.ToUpper, CFDI_ComplementoNode.ToUpper) > 0 Then

                                            If ComprobanteChildNode.HasChildNodes Then

                                                'SE LIMPIA EL CONTENIDO DEL DOCUEMNTO RELACIONADO
                                                For Each ChildNodo As XmlNode In ComprobanteChildNode.ChildNodes
                                                    ' This pass enumerates the live ChildNodes directly.
                                                    ' That works because it removes only grandchildren,
                                                    ' never these children.
                                                    If InStr(ChildNodo.Name.ToString.ToUpper, "CFDiEdM_DocumentoRelacionadoNODE".ToUpper) > 0 Then
                                                        For Each HIJOS As XmlNode In ChildNodo.ChildNodes.Cast(Of XmlNode)().ToList()
                                                            ' Any name containing the shorter literal also
                                                            ' contains nothing more is needed for the COLLECTION
                                                            ' form. Both forms are removed.
                                                            If InStr(HIJOS.Name.ToString.ToUpper, "CFDIEdM_CFDIsRelacionadosNode".ToUpper) > 0 Or InStr(HIJOS.Name.ToString.ToUpper, "CFDIEdM_CFDIsRelacionadosNodeCOLLECTION".ToUpper) > 0 Then
                                                                ChildNodo.RemoveChild(HIJOS)
                                                            End If
                                                        Next
                                                    End If
                                                    ' Bank nodes are cleaned of their concept nodes
                                                    ' unless the name also contains BANCOSBODY.
                                                    If InStr(ChildNodo.Name.ToString.ToUpper, Banco.ToUpper) > 0 And InStr(ChildNodo.Name.ToString.ToUpper, "BANCOSBODY".ToUpper) = 0 Then
                                                        For Each HIJOS As XmlNode In ChildNodo.ChildNodes.Cast(Of XmlNode)().ToList()
                                                            If InStr(HIJOS.Name.ToString.ToUpper, CFDI_ConceptoBancarioNODE.ToUpper) > 0 Then
                                                                ChildNodo.RemoveChild(HIJOS)
                                                            End If
                                                        Next
                                                    End If
                                                Next

                                            End If 'End if has childos a complemento tine childs documentos relacionado

                                        End If 'End Documento Relacionado

                                    End If 'End if has childos

                                End If

                            Next
                        Else

                            'No trae ese complemento ni ningun otro 
                            '<cfdi:Complemento></cfdi:Complemento>
                            Throw New Exception("El comprobante no trajo el nodo del complemento")

                        End If 'End if contien complemeno

                        'Se actualiza nuestra version del XML
                        Dim StringWriter As New System.IO.StringWriter()
                        ' The document is serialized through a StringWriter so the cleaned XML can
                        ' be stored back as a string.
                        Dim XmlTextWriter_a As New XmlTextWriter(StringWriter) 'Creamos el xmlwriter con el objeto para que trabaj
                        ComprobanteXML.WriteTo(XmlTextWriter_a) 'inyectamos el  CFD donde lo queremos guardar para que trabaje
                        ' The caller's object is updated in place. It is passed ByRef, but only
                        ' its property changes.
                        ComprobanteInfo.CFDXML = StringWriter.ToString

                    Else
                        'Exception de si no tiene cfd XML string 
                        Throw New Exception("No tine Comprobante XML Cargado")
                    End If

                End If 'Si existe la exception para no ejecutar codigo que no necestia hacer

            Catch ex As Exception
                ' Errors are wrapped with just the original message, so the inner exception and
                ' its stack trace are not carried to the caller.
                Dim strMensaje As String = String.Format("Error al Remover el Nodo del Complementos [{0}]", ex.Message)
                Console.WriteLine(strMensaje)
                Throw New Exception(strMensaje)
            End Try

        End Function

        ''' <summary>
        ''' Returns Nothing when IsValid rejects the file or when any step throws, including the
        ''' pruning or the missing Timbre table. Otherwise it returns the first row's UUID.
        ''' </summary>
        Public Overridable Function GetUUID(ByVal FilePath As String) As String
            Dim Return_UUID As String = String.Empty

            Try
                Dim ComprobanteInfo As New CLS_ComprobanteInfo
                'REG 20072
                ComprobanteInfo.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing).Replace("""", """").Replace(""";", ";")
                Dim AddendaBAL As New CLS_AddendaBAL
                AddendaBAL.RemoveAddendaNode(ComprobanteInfo)
                Dim IoXML As New CLS_IoXMLBAL 'ahora ya no debe tener addenda
                ' This runs on a new CLS_IoXMLBAL instance, so it does not touch this instance's
                ' state.
                IoXML.RemoveComplementosNode(ComprobanteInfo)

                Dim sr As New StringReader(ComprobanteInfo.CFDXML)
                'Cargamos el XML al dataset
                Dim DataSet As New DataSet
                ' ReadXml fills a local DataSet from the cleaned XML. Malformed XML throws here
                ' and ends in the Nothing return.
                DataSet.ReadXml(sr)
                If IsValid(FilePath) Then
                    Dim XdocNoNode As XDocument = XDocument.Load(FilePath)

                    If Not XdocNoNode Is Nothing Then
                        ' The UUID comes from the Timbre table of ActualDataSet, a member of this
                        ' class, and not from the local DataSet filled above.
                        If ActualDataSet.Tables.Contains("Timbre") Then
                            Return_UUID = ActualDataSet.Tables("Timbre")(0).Item("UUID")
                        Else
                            Throw New Exception("No existe la tabla de TimbreFiscalDigital")
                        End If

                    End If
                Else
                    Return Nothing
                End If
            Catch
                ' The bare Catch swallows every exception, so callers see only Nothing and cannot
                ' tell a read, parse or missing-stamp failure apart.
                Return Nothing
            End Try

            ' This is reached with String.Empty only if XdocNoNode is Nothing, because every other
            ' path either assigns the UUID or returns early.
            Return Return_UUID
        End Function


    End Class

End Namespace
