' Turns one electronic tax-receipt XML file on disk (version 2.2, 3.2, 3.3 or a withholding
' document) into a filled row for a caller-supplied table, and logs the attempt. GetXmlFileInfo
' reads the text, strips addenda and complement nodes, and loads a DataSet only to detect the
' version. It then calls IsValid, which parses the text again into the instance's ActualDataSet;
' the version branches read dates, the stamp and the payroll table from that DataSet. Each branch
' loads a typed object from the path, fills columns and asks a GetComprobanteOrigen overload for
' the origin, which throws when the document is neither issued by nor for the company. Failures
' set IsValid = 2 with ResultMessage, and Finally builds and saves a log entry through
' CLS_BitacoraBAL.
Imports System.IO
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL
        ''' <summary>
        ''' Returns a new row built from dt's schema; NewRow does not add it to dt, so the caller
        ''' must. BitacoraInfo is ByRef: a Nothing argument comes back as a new CLS_BitacoraInfo
        ''' filled by Finally. status is copied to Cancelado on success. IsValid must run before the
        ''' version branches, because they read ActualDataSet.
        ''' </summary>
        Public Overridable Function GetXmlFileInfo(ByVal TipoFecha As String, ByVal FilePath As String, ByVal ErrorPath As String, ByVal dt As DataTable, ByRef BitacoraInfo As CLS_BitacoraInfo, Optional ByVal status As Boolean = False) As DataRow

            Dim Info As DataRow = dt.NewRow()
            ' Created before the Try so Finally can save the log entry even when parsing fails.
            Dim BitacoraBAl As New CLS_BitacoraBAL With {.ConnectionString = Me.m_ConnectionString}
            Dim Fecha As Date

            Dim ComprobanteInfoFile As New CLS_ComprobanteInfo
            Try
            ' Replaces the two-character sequences with ü and Ü before any XML parsing.
            ' Info("Xml") later stores the raw file text without this repair.
            ComprobanteInfoFile.CFDXML = Me.ReadTextFile(FilePath, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
            'Borra addenda
            Me.RemoveAddendaNode(ComprobanteInfoFile)

            ' A second instance strips the complement nodes, so any state that
            ' RemoveComplementosNode sets lands on that object and not on Me. The text it edits
            ' belongs to ComprobanteInfoFile.
            Dim complmentoManager As CLS_IoXMLBAL = New CLS_IoXMLBAL
            complmentoManager.RemoveComplementosNode(ComprobanteInfoFile)

            Dim reader As StringReader = New StringReader(ComprobanteInfoFile.CFDXML)
            ' Used only to read Version from the first Comprobante row and to test for a
            ' Retenciones table. Field values come from the typed objects and from ActualDataSet.
            Dim DataSetComprobante As New DataSet
            ' A load error is ignored here. It surfaces as a missing Comprobante table further
            ' on.
            Try
                DataSetComprobante.ReadXml(reader)
            Catch ex As Exception

            End Try



                'Valida si son comprobantes de los que emite y recibe la empresa
                If IsValid(FilePath) = False Then Return Nothing

                ' The three version checks are separate Ifs. A version other than "2.2", "3.2" or
                ' "3.3" fills nothing, and the log entry in Finally falls back to its default
                ' texts. A withholding document (a Retenciones table) takes the first branch. If
                ' the stripped XML failed to load, there is neither table, and the resulting
                ' exception is logged like any other failure.
                If DataSetComprobante.Tables.Contains("Retenciones") OrElse DataSetComprobante.Tables("Comprobante").Rows(0)("Version").ToString = "2.2" Then
                    With Info
                        .BeginEdit()
                        Info("FullFileName") = FilePath
                        ' Keeps the text after the last backslash: "C:\in\a.xml" gives "a.xml". A
                        ' path with only forward slashes stays whole.
                        Info("FileName") = FilePath.Split("\"c).Last
                        'Valida que si es retenciones
                        Dim doc As XDocument = XDocument.Load(FilePath)

                        If doc IsNot Nothing Then
                            If String.Equals(doc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim ComprobanteV1 As cfdRetencionV1.Retenciones = Nothing
                                ComprobanteV1 = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                ' For a withholding document only FullFileName, FileName and Folio
                                ' are set. The other columns stay at their defaults, so Finally
                                ' logs Origen as "Desconocido" and uses its fallback XML text.
                                Info("Folio") = ComprobanteV1.FolioInt

                            Else
                                Dim Comprobante As New Facturak.EntityObjects.cfdv2_2.Comprobante
                                Try
                                    ' Any load failure becomes one generic message. The outer
                                    ' Catch stores that message, not the parser's.
                                    Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FilePath)
                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")
                                End Try
                                ' Serie is set to an empty string when absent, and Folio gets ""
                                ' through IIf, so neither column receives Nothing.
                                If Comprobante.serie Is Nothing Then Comprobante.serie = String.Empty
                                ' Loads the file a second time inside GetComprobanteOrigen2_2. Its
                                ' exception when the company is neither party fails the whole row.
                                Info("Origen") = GetComprobanteOrigen2_2(FilePath)
                                Info("TipoComprobante") = Comprobante.tipoDeComprobante
                                Info("Serie") = Comprobante.serie
                                Info("Folio") = IIf(IsNothing(Comprobante.folio), "", Comprobante.folio)
                                ' The date comes from the Comprobante row of ActualDataSet, filled
                                ' by IsValid, not from the typed object. Version 2.2 has no stamp
                                ' lookup, so FechaTimbrado copies it.
                                Info("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0)("fecha")
                                Info("FechaTimbrado") = Info("FechaFacturacion")
                                Info("RFCEmisor") = Comprobante.Emisor.rfc
                                Info("RFCReceptor") = Comprobante.Receptor.rfc
                                Info("Subtotal") = Comprobante.subTotal
                                Info("Total") = Comprobante.total

                                ' In 2.2 and 3.2 only the IVA traslados add to Iva; an empty
                                ' list gives 0.
                                Info("Iva") = 0
                                ' Info("Iva") is an Object, so the sum is late-bound. Traslados
                                ' IVA 16.00 and IEPS 8.00 leave Iva at 16.00.
                                For Each Traslado As Facturak.EntityObjects.cfdv2_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                                    If Traslado.impuesto = Facturak.EntityObjects.cfdv2_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then Info("Iva") = Info("Iva") + Traslado.importe
                                Next

                                ' Converts the stored value to Date. Text that does not convert
                                ' throws, and the row is marked failed.
                                Fecha = Info("FechaFacturacion")

                                ' Stores the untouched file text: addenda are still in place and
                                ' the ü repair is not applied.
                                Info("Xml") = Me.ReadTextFile(FilePath, Nothing)
                                Info("RazonSocialEmisor") = Comprobante.Emisor.nombre
                                Info("RazonSocialReceptor") = Comprobante.Receptor.nombre
                                Info("Anio") = Fecha.Year
                                ' Anio and Mes are derived from Fecha. For 2.2, Fecha is always
                                ' the invoice date.
                                Info("Mes") = GetMonthName(Fecha)
                                Info("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")
                                Info("TipoCambio") = Comprobante.TipoCambio
                                Info("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.formaDePago), Comprobante.formaDePago, "")

                                Info("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.metodoDePago), Comprobante.metodoDePago, "")

                                ' 1 marks success; the Catch writes 2 for failure.
                                Info("IsValid") = 1
                                ' Version is stored as a number, unlike the string compared in the
                                ' If above.
                                Info("Version") = 2.2
                                Info("Cancelado") = status
                            End If

                        End If

                    End With
                End If


                ' Contains guards the lookup, so a withholding document with no Comprobante table
                ' skips this branch instead of failing.
                If DataSetComprobante.Tables.Contains("Comprobante") AndAlso DataSetComprobante.Tables("Comprobante").Rows(0)("Version").ToString = "3.2" Then
                    With Info
                        .BeginEdit()
                        Info("FullFileName") = FilePath
                        Info("FileName") = FilePath.Split("\"c).Last


                        'Valida que si es retenciones
                        Dim doc As XDocument = XDocument.Load(FilePath)

                        If doc IsNot Nothing Then
                            If String.Equals(doc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim ComprobanteV1 As cfdRetencionV1.Retenciones = Nothing
                                ComprobanteV1 = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                Info("Folio") = ComprobanteV1.FolioInt

                            Else

                                Dim Comprobante As New Facturak.EntityObjects.cfdv3_2.Comprobante
                                Try
                                    Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FilePath)
                                    ' GetComercioExterior takes a 3.3 object, so only the 3.2
                                    ' Complemento.Any content is copied into a fresh 3.3 instance.
                                    ' Its result is kept on Me. A missing Complemento throws here
                                    ' and gives the same structure message.
                                    Dim Comprobante_3_3 As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                    Comprobante_3_3.Complemento.Any = Comprobante.Complemento.Any
                                    Dim dal As New CLS_gMaestraDAL
                                    Me.ComplementoComercioExteriorInfoFile = dal.GetComercioExterior(Comprobante_3_3)
                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")
                                End Try
                                If Comprobante.serie Is Nothing Then Comprobante.serie = String.Empty
                                ' Origin is decided after the typed load, through the 3.2
                                ' overload. A payroll table in ActualDataSet yields "Recibos de
                                ' Nómina".
                                Info("Origen") = GetComprobanteOrigen(FilePath)
                                Info("TipoComprobante") = Comprobante.tipoDeComprobante
                                Info("Serie") = Comprobante.serie
                                Info("Folio") = IIf(IsNothing(Comprobante.folio), "", Comprobante.folio)

                                ' Stamp date and UUID come from the first TimbreFiscalDigital row
                                ' of ActualDataSet. Without that table the row fails with its own
                                ' message.
                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    Info("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado")
                                    Info("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0)("UUID")
                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")

                                End If

                                Info("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0)("fecha")
                                Info("RFCEmisor") = Comprobante.Emisor.rfc
                                Info("RFCReceptor") = Comprobante.Receptor.rfc
                                Info("Subtotal") = Comprobante.subTotal
                                Info("Total") = Comprobante.total

                                Info("Iva") = 0
                                ' Same late-bound IVA sum as in 2.2. An IVA traslado of 160.00
                                ' alone gives Iva 160.00.
                                For Each Traslado As Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                                    If Traslado.impuesto = Facturak.EntityObjects.cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then Info("Iva") = Info("Iva") + Traslado.importe
                                Next

                                Try
                                    ' Any failure here is swallowed, such as a missing Retencion
                                    ' column or a missing Impuestos object, and the column keeps
                                    ' its default.
                                    Info("Retencion") = Comprobante.Impuestos.totalImpuestosRetenidos
                                Catch ex As Exception

                                End Try

                                ' TipoFecha selects the date that sets Anio and Mes. "Fecha de
                                ' Timbrado", Nothing or "" select the stamp date. Any other text,
                                ' such as "Fecha de Facturación", selects the invoice date. The
                                ' compare is exact and case-sensitive.
                                If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                    Fecha = Info("FechaTimbrado")
                                Else
                                    If String.IsNullOrEmpty(TipoFecha) Then
                                        Fecha = Info("FechaTimbrado")
                                    Else
                                        Fecha = Info("FechaFacturacion")
                                    End If
                                End If


                                Info("Xml") = Me.ReadTextFile(FilePath, Nothing)
                                Info("RazonSocialEmisor") = Comprobante.Emisor.nombre
                                Info("RazonSocialReceptor") = Comprobante.Receptor.nombre
                                Info("Anio") = Fecha.Year
                                Info("Mes") = GetMonthName(Fecha)

                                Info("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")

                                Info("TipoCambio") = Comprobante.TipoCambio
                                Info("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.formaDePago), Comprobante.formaDePago, "")

                                Info("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.metodoDePago), Comprobante.metodoDePago, "")
                                Info("IsValid") = 1
                                Info("Version") = 3.2
                                Info("Cancelado") = status
                            End If

                        End If

                    End With
                End If

                ' The 3.3 branch adds null checks around the tax lists, which 2.2 and 3.2 do not
                ' have.
                If DataSetComprobante.Tables.Contains("Comprobante") AndAlso DataSetComprobante.Tables("Comprobante").Rows(0)("Version").ToString = "3.3" Then
                    With Info
                        .BeginEdit()
                        Info("FullFileName") = FilePath
                        Info("FileName") = FilePath.Split("\"c).Last

                        'Valida que si es retenciones
                        Dim doc As XDocument = XDocument.Load(FilePath)

                        If doc IsNot Nothing Then
                            If String.Equals(doc.Root.Name.LocalName.ToUpper, "RETENCIONES") Then
                                Dim ComprobanteV1 As cfdRetencionV1.Retenciones = Nothing
                                ComprobanteV1 = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)
                                Info("Folio") = ComprobanteV1.FolioInt

                            Else
                                Dim Comprobante As New Facturak.EntityObjects.cfdv3_3.Comprobante
                                Try
                                    Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FilePath)

                                    Dim dal As New CLS_gMaestraDAL
                                    ' The loaded 3.3 object goes straight to GetComercioExterior.
                                    ' Its result is kept on Me, and a failure here also gives the
                                    ' structure message.
                                    Me.ComplementoComercioExteriorInfoFile = dal.GetComercioExterior(Comprobante)

                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")
                                End Try
                                If Comprobante.Serie Is Nothing Then Comprobante.Serie = String.Empty
                                Info("Origen") = GetComprobanteOrigen3_3(FilePath)
                                Info("TipoComprobante") = Comprobante.TipoDeComprobante
                                Info("Serie") = Comprobante.Serie
                                Info("Folio") = IIf(IsNothing(Comprobante.Folio), "", Comprobante.Folio)

                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    Info("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado")
                                    Info("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0)("UUID")

                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")

                                End If

                                Info("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0)("fecha")

                                Info("RFCEmisor") = Comprobante.Emisor.Rfc
                                Info("RFCReceptor") = Comprobante.Receptor.Rfc
                                Info("Subtotal") = Comprobante.SubTotal
                                Info("Total") = Comprobante.Total

                                Info("Iva") = 0
                                ' Each level is checked, so a file with no Impuestos or no
                                ' Traslados leaves Iva at 0 rather than throwing.
                                If Comprobante.Impuestos IsNot Nothing Then

                                    If Comprobante.Impuestos.Traslados IsNot Nothing Then
                                        If Comprobante.Impuestos.Traslados.Count > 0 Then

                                            'Se debe sumar de la lista de .Traslados
                                            'los Traslados que son Impuesto = '002'
                                            For Each Traslado As Facturak.EntityObjects.cfdv3_3.ComprobanteImpuestosTraslado In Comprobante.Impuestos.Traslados
                                                Select Case Traslado.Impuesto
                                                    Case "002"
                                                        ' Impuesto is compared as text. Traslados "002"
                                                        ' 160.00 and "003" 30.00 give Iva 160.00.
                                                        Info("Iva") = Info("Iva") + Traslado.Importe
                                                End Select
                                            Next
                                        End If
                                    End If
                                End If

                                ' Checking the column first lets dt schemas without Retencion
                                ' pass. Absent Impuestos leaves the column at its default.
                                If Info.Table.Columns.Contains("Retencion") AndAlso Comprobante.Impuestos IsNot Nothing Then
                                    Info("Retencion") = Comprobante.Impuestos.TotalImpuestosRetenidos
                                End If

                                Try
                                    ' Parses the file again into Comprobante. The identity, stamp
                                    ' and amount fields below are written again from the new
                                    ' object. Iva and Retencion are not touched by this pass and
                                    ' keep the values computed above.
                                    Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FilePath)
                                Catch ex As Exception
                                    Throw New Exception("La estructura del archivo XML no es correcta")
                                End Try
                                If Comprobante.Serie Is Nothing Then Comprobante.Serie = String.Empty
                                Info("Origen") = GetComprobanteOrigen3_3(FilePath)
                                Info("TipoComprobante") = Comprobante.TipoDeComprobante
                                Info("Serie") = Comprobante.Serie
                                Info("Folio") = IIf(IsNothing(Comprobante.Folio), "", Comprobante.Folio)

                                If ActualDataSet.Tables.Contains("TimbreFiscalDigital") Then
                                    Info("FechaTimbrado") = ActualDataSet.Tables("TimbreFiscalDigital").Rows(0)("FechaTimbrado")
                                    Info("UUID") = ActualDataSet.Tables("TimbreFiscalDigital")(0)("UUID")
                                Else
                                    Throw New Exception("El XML no tiene Timbre Fiscal Digital")
                                End If

                                Info("FechaFacturacion") = ActualDataSet.Tables("Comprobante").Rows(0)("fecha")
                                Info("RFCEmisor") = Comprobante.Emisor.Rfc
                                Info("RFCReceptor") = Comprobante.Receptor.Rfc
                                Info("Subtotal") = Comprobante.SubTotal
                                Info("Total") = Comprobante.Total


                                ' Same date choice as in 3.2: stamp date unless TipoFecha is some
                                ' other non-empty text.
                                If String.Compare(TipoFecha, "Fecha de Timbrado") = 0 Then
                                    Fecha = Info("FechaTimbrado")
                                Else
                                    If String.IsNullOrEmpty(TipoFecha) Then
                                        Fecha = Info("FechaTimbrado")
                                    Else
                                        Fecha = Info("FechaFacturacion")
                                    End If
                                End If


                                Info("Xml") = Me.ReadTextFile(FilePath, Nothing)
                                Info("RazonSocialEmisor") = Comprobante.Emisor.Nombre
                                Info("RazonSocialReceptor") = Comprobante.Receptor.Nombre
                                Info("Anio") = Fecha.Year
                                Info("Mes") = GetMonthName(Fecha)

                                Info("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, "")

                                Info("TipoCambio") = Comprobante.TipoCambio
                                ' The 3.3 properties FormaPago and MetodoPago fill the same
                                ' FormaDePago and MetodoDePago columns used by 2.2 and 3.2.
                                Info("FormaDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.FormaPago), Comprobante.FormaPago, "")

                                Info("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.MetodoPago), Comprobante.MetodoPago, "")

                                Info("IsValid") = 1
                                Info("Version") = 3.3
                                Info("Cancelado") = status
                            End If

                        End If
                    End With
                End If

            Catch ex As Exception
                ' The message shown to the caller and to the log is the one thrown, often one of
                ' the generic texts above.
                Info("ResultMessage") = ex.Message
                Info("IsValid") = 2
                If BitacoraInfo Is Nothing Then
                    BitacoraInfo = New CLS_BitacoraInfo
                End If
                BitacoraInfo.Message = ex.Message
            Finally
                ' Runs on every path. BeginEdit is only called inside the version branches.
                Info.EndEdit()
                If BitacoraInfo Is Nothing Then
                    BitacoraInfo = New CLS_BitacoraInfo
                End If
                ' Each DBNull column falls back to a fixed text, so an entry is produced even for
                ' a file that never reached a branch.
                BitacoraInfo.FileName = IIf(Not IsDBNull(Info("FileName")), Info("FileName"), "Archivo Invalido")
                ' Now.Date drops the time of day for both log dates.
                BitacoraInfo.FechaImportacion = Now.Date

                BitacoraInfo.XML = IIf(Not IsDBNull(Info("Xml")), Info("Xml"), "No se reconoce como archivo válido.")

                BitacoraInfo.FullFileName = IIf(Not IsDBNull(Info("FullFileName")), Info("FullFileName"), "Archivo Invalido")
                BitacoraInfo.Origen = IIf(Not IsDBNull(Info("Origen")), Info("Origen"), "Desconocido")
                BitacoraInfo.FechaDeEvento = Now.Date
                ' A failed web import saves the entry here because the Throw just below leaves
                ' Finally before the save at the end. The caller then gets the exception, not the
                ' row. Desktop imports get the row back with IsValid = 2.
                If Me.IsWebImporting = True Then
                    BitacoraInfo.Usuario = "Desconocido"
                    BitacoraInfo.Evento = "Importación Web"
                    ' Only a failed row with a non-empty message takes this path. A successful web
                    ' import falls through to the single save at the end.
                    If Not IsDBNull(Info("IsValid")) AndAlso Info("IsValid") = 2 AndAlso Not IsDBNull(Info("ResultMessage")) AndAlso Not String.IsNullOrEmpty(Info("ResultMessage")) Then
                        BitacoraBAl.Save(BitacoraInfo)
                        Throw New Exception(Info("ResultMessage"))
                    End If
                Else
                    ' gUsuario supplies the login for desktop imports; web imports use the fixed
                    ' user text above.
                    BitacoraInfo.Usuario = gUsuario.Login
                    BitacoraInfo.Evento = "Importación"
                End If
                ' Save's result links the row to its log entry through IdBitacora.
                Info("IdBitacora") = BitacoraBAl.Save(BitacoraInfo)

            End Try

            ' Failures on desktop also return the row, so callers must test IsValid (1 or 2)
            ' rather than expect Nothing.
            Return Info
        End Function
        ''' <summary>
        ''' Handler for DataTableCollection.CollectionChanging, attached by IsValid only on its
        ''' second ReadXml attempt. Before a table is added, it checks for an existing table of the
        ''' same name. If one exists with child relations, it appends the running counter to the
        ''' name of its first child relation. With cont at 3, a relation "A_B" becomes "A_B3".
        ''' </summary>
        Public Shared Sub Tables_CollectionChanging(ByVal sender As Object, ByVal e As EventArgs)
            Dim ccea As System.ComponentModel.CollectionChangeEventArgs = e
            Dim tables As DataTableCollection = sender
            Dim table As DataTable = ccea.Element
            ' cont counts every table change during the retry load. IsValid resets it to 0 first,
            ' so suffixes restart at 1 for each file.
            cont = cont + 1

            If tables.Contains(table.TableName) Then
                ' Inspect or fix table.
                Dim OldTable As DataTable = tables(table.TableName)
                If OldTable.ChildRelations.Count > 0 Then
                    OldTable.ChildRelations(0).RelationName = String.Concat(OldTable.ChildRelations(0).RelationName, cont.ToString)
                    ' Only the first child relation is renamed, and only when the table already
                    ' exists.
                    Return
                End If
            End If
        End Sub
        ''' <summary>
        ''' Returns True or throws; it never returns False. Besides checking, it replaces
        ''' ActualDataSet with the stripped XML and loads FacturakInfo from the company data. The
        ''' branches of GetXmlFileInfo and the GetComprobanteOrigen overloads read that state later.
        ''' </summary>
        Public Function IsValid(ByVal FullFileName As String) As Boolean
            Try
                Dim comproInfo As New Facturak.CLS_ComprobanteInfo
                comproInfo.CFDXML = Me.ReadTextFile(FullFileName, Nothing).Replace("Ã¼", "ü").Replace("Ãœ", "Ü")
                If String.IsNullOrEmpty(comproInfo.CFDXML) = False Then
                    Me.RemoveAddendaNode(comproInfo)
                    Me.RemoveComplementosNode(comproInfo)
                    Dim reader As StringReader = New StringReader(comproInfo.CFDXML)
                    Try

                        ' The first attempt is a plain load. Any exception from it triggers one
                        ' retry.
                        Me.ActualDataSet = New DataSet
                        Me.ActualDataSet.ReadXml(reader)
                    Catch ex As Exception
                        cont = 0
                        reader = New StringReader(comproInfo.CFDXML)
                        Me.ActualDataSet = New DataSet
                        ' The retry reads the same text into a fresh DataSet, with the
                        ' relation-renaming handler attached. A second failure propagates to the
                        ' outer Catch.
                        AddHandler Me.ActualDataSet.Tables.CollectionChanging, AddressOf Me.Tables_CollectionChanging
                        Me.ActualDataSet.ReadXml(reader)

                    End Try

                    ' Throws only when Receptor is present and Emisor is absent. A document with
                    ' neither table passes this test.
                    If Not Me.ActualDataSet.Tables.Contains("Emisor") AndAlso Me.ActualDataSet.Tables.Contains("Receptor") Then
                        Throw New Exception("Este documento no es valido.")
                    End If
                    Dim CompaniaBal As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL With {.ConnectionString = Me.ConnectionString}
                    Me.FacturakInfo = CompaniaBal.GetCompaniaInfo()


                Else
                    ' Empty file text is reported with its own message instead of a parse error.
                    Throw New Exception("El archivo no contiene datos.")
                End If
            Catch ex As Exception
                ' Rethrows a plain Exception carrying only the message, so callers see the text
                ' but not the original type or stack.
                Throw New Exception(ex.Message)
            End Try

            Return True
        End Function

        ''' <summary>
        ''' The path overloads parse the file into the matching typed version and delegate to the
        ''' object overload of that version.
        ''' </summary>
        Public Function GetComprobanteOrigen(ByVal fullFileName As String) As String
            Dim cfd As Facturak.EntityObjects.cfdv3_2.Comprobante = Facturak.EntityObjects.cfdv3_2.Comprobante.LoadFromFile(fullFileName)
            Return GetComprobanteOrigen(cfd)
        End Function
        Public Function GetComprobanteOrigen2_2(ByVal fullFileName As String) As String
            Dim cfd As Facturak.EntityObjects.cfdv2_2.Comprobante = Facturak.EntityObjects.cfdv2_2.Comprobante.LoadFromFile(fullFileName)
            Return GetComprobanteOrigen2_2(cfd)
        End Function

        Public Function GetComprobanteOrigen3_3(ByVal fullFileName As String) As String
            Dim cfd As Facturak.EntityObjects.cfdv3_3.Comprobante = Facturak.EntityObjects.cfdv3_3.Comprobante.LoadFromFile(fullFileName)
            Return GetComprobanteOrigen3_3(cfd)
        End Function
        ''' <summary>
        ''' Both tests run, since Or does not short-circuit. If either is true, a Nomina table in
        ''' ActualDataSet with at least one row wins with "Recibos de Nómina". Otherwise
        ''' IsFactrua3_3 gives "Clientes" and IsValidaNet3_3 alone gives "Proveedores". With neither
        ''' true, it throws. If ActualDataSet is Nothing, the payroll test is skipped.
        ''' </summary>
        Public Function GetComprobanteOrigen3_3(ByVal Comprobante As Facturak.EntityObjects.cfdv3_3.Comprobante) As String
            Try
                Dim IsFactrua As Boolean = Me.IsFactrua3_3(Comprobante)
                Dim IsValidaNet As Boolean = Me.IsValidaNet3_3(Comprobante)
                If IsFactrua = True Or IsValidaNet = True Then
                    If Me.ActualDataSet IsNot Nothing Then
                        If Me.ActualDataSet.Tables.Contains("Nomina") Then
                            If Me.ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If
                    If IsFactrua = True Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If
                Else
                    ' The caller's Catch turns this message into the row's ResultMessage.
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same order of decisions for 3.2: payroll first, then "Clientes" before "Proveedores".
        ''' When both tests are true, "Clientes" wins.
        ''' </summary>
        Public Function GetComprobanteOrigen(ByVal Comprobante As Facturak.EntityObjects.cfdv3_2.Comprobante) As String
            Try
                Dim IsFactrua As Boolean = Me.IsFactrua(Comprobante)
                Dim IsValidaNet As Boolean = Me.IsValidaNet(Comprobante)
                If IsFactrua = True Or IsValidaNet = True Then
                    If Me.ActualDataSet IsNot Nothing Then
                        If Me.ActualDataSet.Tables.Contains("Nomina") Then
                            If Me.ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If
                    If IsFactrua = True Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If
                Else
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        ''' <summary>
        ''' Same order of decisions for 2.2, using IsFactrua2_2 and IsValidaNet2_2. A company that
        ''' is neither issuer nor receiver makes it throw.
        ''' </summary>
        Public Function GetComprobanteOrigen2_2(ByVal Comprobante As Facturak.EntityObjects.cfdv2_2.Comprobante) As String
            Try
                Dim IsFactrua As Boolean = Me.IsFactrua2_2(Comprobante)
                Dim IsValidaNet As Boolean = Me.IsValidaNet2_2(Comprobante)
                If IsFactrua = True Or IsValidaNet = True Then
                    If Me.ActualDataSet IsNot Nothing Then
                        If Me.ActualDataSet.Tables.Contains("Nomina") Then
                            If Me.ActualDataSet.Tables("Nomina").Rows.Count > 0 Then
                                Return "Recibos de Nómina"
                            End If
                        End If
                    End If
                    If IsFactrua = True Then
                        Return "Clientes"
                    Else
                        Return "Proveedores"
                    End If
                Else
                    Throw New Exception("Este comprobante no fue emitido por, ni para esta empresa.")

                End If
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

    End Class

End Namespace
