' Checks an imported CFDI XML file, classifies it as a sale, purchase or return, and pulls ISH
' local-tax data out of its complement. IsValid reads the file text and removes the addenda and
' complement nodes. It loads what remains into ActualDataSet and stores the company record in
' FacturakInfo. The GetComprobanteOrigen overloads read both of those members, so calling IsValid
' first on the same instance gives them the data they compare against. They match the issuer and
' receiver RFCs against the company list and FacturakInfo, and check ActualDataSet for addenda
' rows. SetImpuestoISH and GetRetencionesLocales33 work only on the already parsed Comprobante's
' complement elements.
Imports CFDLib3_3.Services
Imports CFDLib3_3.Util
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Functions.Common

Namespace Business

    Partial Public Class CLS_IoXMLBAL
        'Propiedades y atributos'

        Public Function IsValid(ByVal FullFileName As String) As Boolean
            ' Every exception raised here, including this method's own validation messages, is
            ' rethrown as a plain Exception carrying only the message, so callers see neither the
            ' original exception type nor its stack trace.
            Try
                Dim Comprobante As New CLS_ComprobanteInfo()
                With Comprobante
                    ' Every "utf-8" in the text becomes "utf-16", not only the declaration's. The
                    ' declared encoding then matches the in-memory string that StringReader reads.
                    .CFDXML = CLS_ImportCFDBAL.ReadTextFile(FullFileName, Nothing).Replace("utf-8", "utf-16")


                    ' Empty text after reading ends in the "no contiene los datos de un CFDI
                    ' Válido" exception instead of an attempt to parse it.
                    If Not String.IsNullOrEmpty(.CFDXML) Then

                        Dim addendaBal As New CLS_AddendaBAL()

                        ' Both helpers receive the same Comprobante object whose CFDXML is read
                        ' just below, so whatever they change in it is exactly what the DataSet
                        ' parses.
                        addendaBal.RemoveAddendaNode(Comprobante)
                        RemoveComplementosNode(Comprobante)
                        Dim xmlstring As New StringReader(.CFDXML)


                        ' The first attempt is a plain ReadXml. On any failure the XML is parsed
                        ' again with a fresh reader and DataSet, after resetting cont and
                        ' subscribing Tables_CollectionChanging to the table collection so the
                        ' handler sees each table as it is added.
                        Try
                            ActualDataSet = New DataSet()
                            ActualDataSet.ReadXml(xmlstring)
                        Catch
                            cont = 0
                            ' A new StringReader is needed because the first read already advanced
                            ' the previous reader.
                            xmlstring = New StringReader(.CFDXML)
                            ActualDataSet = New DataSet()
                            AddHandler ActualDataSet.Tables.CollectionChanging, AddressOf Tables_CollectionChanging
                            ActualDataSet.ReadXml(xmlstring)
                        End Try

                        ' Rejection happens only when there is no Comprobante table and a Factura
                        ' table exists; a document with neither table continues on.
                        If Not ActualDataSet.Tables.Contains("Comprobante") Then
                            If ActualDataSet.Tables.Contains("Factura") Then

                                Throw New Exception("Este componente sólo integrará documentos CFDI 3.2 o 3.3.")
                            End If
                        End If

                        ' The company record is read with this instance's ConnectionString and
                        ' kept in FacturakInfo, which the RFC checks use as their last comparison.
                        Dim cbal As New CLS_CompaniaBAL()
                        cbal.ConnectionString = ConnectionString
                        Me.FacturakInfo = cbal.GetCompaniaInfo()

                    Else
                        Throw New Exception("El archivo no contiene los datos de un CFDI Válido")
                    End If
                End With

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
            ' Failure is reported only by exception, so a caller never receives False from this
            ' method.
            Return True
        End Function

        ''' <summary>
        ''' Obtiene de la información del comprobante, si este es un Comprobante ó una devolución.
        ''' </summary>
        ''' <param name="fullFileName">Ruta del archivo y nombre de archivo.</param>
        ''' <returns>Cadena negativa, si es una devolucion</returns>
        ''' <remarks>Se agrego esta funcion, es muy especifica asi que se recomienda que la refinen o den una mera validacion manulmente
        ''' para este tipo de Comprobanten.</remarks>
        Public Function GetComprobanteOrigen(ByVal fullFileName As String) As String
            ' Parses the file with the 3.2 schema and passes the object to the matching overload;
            ' the 2.2 and 3.3 wrappers below do the same with their own schema.
            Return GetComprobanteOrigen(cfdv3_2.Comprobante.LoadFromFile(fullFileName))
        End Function

        Public Function GetComprobanteOrigen2_2(fullFileName As String) As String
            Return GetComprobanteOrigen2_2(cfdv2_2.Comprobante.LoadFromFile(fullFileName))
        End Function

        Public Function GetComprobanteOrigen3_3(fullFileName As String) As String
            Return GetComprobanteOrigen3_3(cfdv3_3.Comprobante.LoadFromFile(fullFileName))
        End Function


        ''' <summary>
        ''' The result is "Devolución", "Venta" or "Compra". Addenda rows outrank the RFC checks,
        ''' and when both RFCs belong to the company, "Venta" wins because it is tested first.
        ''' </summary>
        Public Function GetComprobanteOrigen3_3(ByVal Comprobante As cfdv3_3.Comprobante) As String
            Try
                Dim esSaliente = ValidaComprobantePropio(Comprobante)
                Dim esEntrante = ValidaReceptorPropio(Comprobante)
                ' Example: the issuer RFC matches a listed company, the receiver RFC does not, and
                ' FacturaAddenda has no rows, so esSaliente is True and the method returns
                ' "Venta".
                If esSaliente Or esEntrante Then
                    If Me.ActualDataSet IsNot Nothing Then
                        ' ActualDataSet comes from the last IsValid call on this instance and not
                        ' from the Comprobante argument, so the "Devolución" answer reflects
                        ' whichever file was validated most recently.
                        If Me.ActualDataSet.Tables.Contains("FacturaAddenda") Then
                            If Me.ActualDataSet.Tables.Item("FacturaAddenda").Rows.Count > 0 Then
                                Return "Devolución"
                            End If
                        End If
                    End If

                    If esSaliente Then Return "Venta"
                    If esEntrante Then Return "Compra"
                Else
                    ' Neither RFC matched, so the document cannot be classified; the catch below
                    ' rethrows this message as a new Exception.
                    Throw New Exception("No se pudo definir si este CFDI es saliente o entrante.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same classification as the 3.3 overload, applied to a 3.2 document.
        ''' </summary>
        Public Function GetComprobanteOrigen(ByVal Comprobante As cfdv3_2.Comprobante) As String
            Try
                Dim esSaliente = ValidaComprobantePropio(Comprobante)
                Dim esEntrante = ValidaReceptorPropio(Comprobante)
                If esSaliente Or esEntrante Then
                    If Me.ActualDataSet IsNot Nothing Then
                        If Me.ActualDataSet.Tables.Contains("FacturaAddenda") Then
                            If Me.ActualDataSet.Tables.Item("FacturaAddenda").Rows.Count > 0 Then
                                Return "Devolución"
                            End If
                        End If
                    End If

                    If esSaliente Then Return "Venta"
                    If esEntrante Then Return "Compra"
                Else
                    Throw New Exception("No se pudo definir si este CFDI es saliente o entrante.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Same classification for a 2.2 document, but its RFC helpers always query CLS_ComConBAL
        ''' and ignore CompanyList.
        ''' </summary>
        Public Function GetComprobanteOrigen2_2(Comprobante As cfdv2_2.Comprobante) As String
            Try
                Dim esSaliente = ValidaComprobantePropio(Comprobante)
                Dim esEntrante = ValidaReceptorPropio(Comprobante)
                If esSaliente Or esEntrante Then
                    If Me.ActualDataSet IsNot Nothing Then
                        If Me.ActualDataSet.Tables.Contains("FacturaAddenda") Then
                            If Me.ActualDataSet.Tables.Item("FacturaAddenda").Rows.Count > 0 Then
                                Return "Devolución"
                            End If
                        End If
                    End If

                    If esSaliente Then Return "Venta"
                    If esEntrante Then Return "Compra"
                Else
                    Throw New Exception("No se pudo definir si este CFDI es saliente o entrante.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' The issuer counts as the company's own when its trimmed RFC exactly matches an entry in
        ''' CompanyList, or in the CLS_ComConBAL entity objects when CompanyList is Nothing.
        ''' String.Compare here is case-sensitive, so " ABC " matches "ABC" but "abc" does not.
        ''' </summary>
        Private Function ValidaComprobantePropio(ByVal cfdi As cfdv3_2.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _emisores = New List(Of CLS_CompConInfo)
            _emisores = If(Me.CompanyList IsNot Nothing, Me.CompanyList, comConBAL.GetEntityObjects)
            If _emisores IsNot Nothing Then
                For Each emisor In _emisores
                    If String.Compare(emisor.RFC.Trim(), cfdi.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            ' This fallback is reached when the list is Nothing or has no match, and it compares
            ' against the RFC loaded into FacturakInfo.
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Emisor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Unlike the 3.2 and 3.3 versions, this one always fetches the entity objects, so
        ''' CompanyList has no effect on 2.2 documents.
        ''' </summary>
        Private Function ValidaComprobantePropio(ByVal cfdi As cfdv2_2.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _emisores = New List(Of CLS_CompConInfo)
            _emisores = comConBAL.GetEntityObjects()
            If _emisores IsNot Nothing Then
                For Each emisor In _emisores
                    If String.Compare(emisor.RFC.Trim(), cfdi.Emisor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Emisor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' 3.3 version of the issuer check, with the same CompanyList fallback and trimmed,
        ''' case-sensitive comparison.
        ''' </summary>
        Private Function ValidaComprobantePropio(ByVal cfdi As cfdv3_3.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _emisores = New List(Of CLS_CompConInfo)
            _emisores = If(Me.CompanyList IsNot Nothing, Me.CompanyList, comConBAL.GetEntityObjects)
            If _emisores IsNot Nothing Then
                For Each emisor In _emisores
                    If String.Compare(emisor.RFC.Trim(), cfdi.Emisor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Emisor.Rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Mirrors the issuer check, but for the receiver RFC; a match here marks the document as
        ''' incoming.
        ''' </summary>
        Private Function ValidaReceptorPropio(ByVal cfdi As cfdv3_2.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _empresas = New List(Of CLS_CompConInfo)
            _empresas = If(Me.CompanyList IsNot Nothing, Me.CompanyList, comConBAL.GetEntityObjects)
            If _empresas IsNot Nothing Then
                For Each item In _empresas
                    If String.Compare(item.RFC.Trim(), cfdi.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Receptor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' 2.2 receiver check, which also always queries CLS_ComConBAL regardless of CompanyList.
        ''' </summary>
        Private Function ValidaReceptorPropio(ByVal cfdi As cfdv2_2.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _empresas = New List(Of CLS_CompConInfo)
            _empresas = comConBAL.GetEntityObjects()
            If _empresas IsNot Nothing Then
                For Each item In _empresas
                    If String.Compare(item.RFC.Trim(), cfdi.Receptor.rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Receptor.rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' 3.3 receiver check using CompanyList when it is set.
        ''' </summary>
        Private Function ValidaReceptorPropio(ByVal cfdi As cfdv3_3.Comprobante) As Boolean
            Dim comConBAL As New CLS_ComConBAL()
            Dim _empresas = New List(Of CLS_CompConInfo)
            _empresas = If(Me.CompanyList IsNot Nothing, Me.CompanyList, comConBAL.GetEntityObjects)
            If _empresas IsNot Nothing Then
                For Each item In _empresas
                    If String.Compare(item.RFC.Trim(), cfdi.Receptor.Rfc.Trim()) = 0 Then
                        Return True
                    End If
                Next

            End If
            If String.Compare(Me.FacturakInfo.Rfc.Trim(), cfdi.Receptor.Rfc.Trim()) = 0 Then
                Return True
            Else
                Return False
            End If

        End Function


        ''' <summary>
        ''' Esta funcion lee el comprobante y setea la información de ISH
        ''' </summary>
        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_2.Comprobante)
            For Counter As Integer = 0 To Comprobante.Complemento.Any.Count
                For Each xmlElemento As System.Xml.XmlElement In Comprobante.Complemento.Any

                    ' The match is on the exact prefixed name, so an ImpuestosLocales element
                    ' written with a different namespace prefix is skipped.
                    If xmlElemento.Name = "implocal:ImpuestosLocales" Then

                        If xmlElemento.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then
                            ' Only the first TrasladosLocales node is read in the 3.2 version; the
                            ' 3.3 version below reads every one.
                            Dim nodo As System.Xml.XmlNode = xmlElemento.GetElementsByTagName("implocal:TrasladosLocales").Item(0)

                            ' The node's OuterXml is parsed as an element fragment into its own
                            ' DataSet, and the first inferred table holds the node's values as
                            ' columns.
                            Dim xmlTextReader As New System.Xml.XmlTextReader(nodo.OuterXml, System.Xml.XmlNodeType.Element, Nothing)

                            Dim DataSetComplemento As New DataSet
                            DataSetComplemento.ReadXml(xmlTextReader)

                            Dim oTablaDatosCompSN As DataTable = DataSetComplemento.Tables(0)
                            Dim oRegistroDatosCompSN As System.Data.DataRow = Nothing
                            For Each oRegistroDatosCompSN In oTablaDatosCompSN.Rows
                                ' A row qualifies when its upper-cased TasadeTraslado equals "ISH"
                                ' or "5.00". Each qualifying row overwrites both ISH fields, so
                                ' the last match wins, and a value that cannot convert to Double
                                ' throws.
                                If oRegistroDatosCompSN("TasadeTraslado").ToString().ToUpper() = "ISH" OrElse oRegistroDatosCompSN("TasadeTraslado").ToString().ToUpper() = "5.00" Then
                                    'Nombre Impuesto
                                    gMaestraInfo.ISHPorcentaje = CType(oRegistroDatosCompSN("Impuesto"), Double)
                                    'Importe
                                    gMaestraInfo.ISHImporte = CType(oRegistroDatosCompSN("Importe"), Double)
                                End If
                            Next
                        End If
                    End If
                Next
            Next
        End Sub

        Public Sub SetImpuestoISH(ByRef gMaestraInfo As CLS_gMaestraInfo, ByVal Comprobante As cfdv3_3.Comprobante)
            ' 3.3 counterpart of the 3.2 ISH reader, differing only in visiting every
            ' TrasladosLocales node.
            For Counter As Integer = 0 To Comprobante.Complemento.Any.Count
                For Each xmlElemento As System.Xml.XmlElement In Comprobante.Complemento.Any

                    If xmlElemento.Name = "implocal:ImpuestosLocales" Then

                        If xmlElemento.GetElementsByTagName("implocal:TrasladosLocales").Count > 0 Then

                            ' Every TrasladosLocales node is visited in document order. With two
                            ' nodes each holding one qualifying row, the second node's Impuesto
                            ' and Importe are the values left in gMaestraInfo.
                            For i As Integer = 0 To xmlElemento.GetElementsByTagName("implocal:TrasladosLocales").Count - 1

                                Dim nodo As System.Xml.XmlNode = xmlElemento.GetElementsByTagName("implocal:TrasladosLocales").Item(i)

                                Dim xmlTextReader As New System.Xml.XmlTextReader(nodo.OuterXml, System.Xml.XmlNodeType.Element, Nothing)

                                Dim DataSetComplemento As New DataSet
                                DataSetComplemento.ReadXml(xmlTextReader)

                                Dim oTablaDatosCompSN As DataTable = DataSetComplemento.Tables(0)
                                Dim oRegistroDatosCompSN As System.Data.DataRow = Nothing
                                For Each oRegistroDatosCompSN In oTablaDatosCompSN.Rows
                                    ' Same qualifying test and last-match-wins overwrite as the
                                    ' 3.2 version.
                                    If oRegistroDatosCompSN("TasadeTraslado").ToString().ToUpper() = "ISH" OrElse oRegistroDatosCompSN("TasadeTraslado").ToString().ToUpper() = "5.00" Then
                                        'Nombre Impuesto
                                        gMaestraInfo.ISHPorcentaje = CType(oRegistroDatosCompSN("Impuesto"), Double)
                                        'Importe
                                        gMaestraInfo.ISHImporte = CType(oRegistroDatosCompSN("Importe"), Double)
                                    End If
                                Next

                            Next

                        End If
                    End If
                Next
            Next

        End Sub
        ''' <summary>
        ''' Builds one CLS_gRetencionesInfo per ISH retention row and returns an empty list when no
        ''' ImpuestosLocales element carries RetencionesLocales.
        ''' </summary>
        Public Function GetRetencionesLocales33(ByVal IdComprobante As Integer, ByVal Comprobante As cfdv3_3.Comprobante) As List(Of CLS_gRetencionesInfo)
            Try
                Dim gComplemento_RetencionesLocales_Collection As New List(Of CLS_gRetencionesInfo)

                For Each xmlElemento As Xml.XmlElement In Comprobante.Complemento.Any
                    If xmlElemento.Name = "implocal:ImpuestosLocales" Then
                        If xmlElemento.GetElementsByTagName("implocal:RetencionesLocales").Count > 0 Then
                            ' Only the first RetencionesLocales node inside each ImpuestosLocales
                            ' element is read.
                            Dim nodo As System.Xml.XmlNode = xmlElemento.GetElementsByTagName("implocal:RetencionesLocales").Item(0)

                            Dim xmlTextReader As New XmlTextReader(nodo.OuterXml, XmlNodeType.Element, Nothing)

                            Dim DataSetComplemento As New DataSet
                            DataSetComplemento.ReadXml(xmlTextReader)

                            Dim oTablaDatosCompSN As DataTable = DataSetComplemento.Tables(0)
                            Dim oRegistroDatosCompSN As DataRow = Nothing
                            For Each oRegistroDatosCompSN In oTablaDatosCompSN.Rows
                                Dim impuesto As String = oRegistroDatosCompSN("ImpLocRetenido").ToString()
                                ' Unlike the traslado check, this comparison does not upper-case,
                                ' so only the exact text "ISH" in ImpLocRetenido qualifies.
                                If impuesto = "ISH" Then
                                    Dim oGComplementoRetencionesLocales As New CLS_gRetencionesInfo
                                    ' Id stays 0 and only IdComprobante links the entry to its
                                    ' document. Importe is converted to Decimal, and a value that
                                    ' does not convert throws into the catch below.
                                    oGComplementoRetencionesLocales.Id = 0
                                    oGComplementoRetencionesLocales.IdComprobante = IdComprobante
                                    oGComplementoRetencionesLocales.impuesto = "ISH" 'RETENCIONES LOCALES'
                                    oGComplementoRetencionesLocales.importe = CType(oRegistroDatosCompSN("Importe"), Decimal)
                                    gComplemento_RetencionesLocales_Collection.Add(oGComplementoRetencionesLocales)
                                End If
                            Next
                        End If
                    End If
                Next

                Return gComplemento_RetencionesLocales_Collection
            Catch ex As Exception
                ' Any failure, including a conversion error, is rethrown with a prefix naming the
                ' complement step and only the original message.
                Throw New Exception(String.Format("Error en los complementos del Addendas a insertar: {0}", ex.Message))
            End Try

        End Function
    End Class


End Namespace
