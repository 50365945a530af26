' Turns one electronic invoice XML file on disk into a DataRow of summary columns, and records the
' import in a log through CLS_BitacoraBAL. GetXmlFileInfo reads the file text, strips nodes from
' it and loads the rest into a DataSet only to learn the "version" attribute. It then parses the
' file again with the typed Comprobante classes for that version, or with Retenciones when the
' root element is the retention type. Dates and the Addenda amount come from the ActualDataSet
' field, so the caller must fill that field before each call. Errors raised inside the main Try
' turn into a row with status 2 plus a logged message. The shared Tables_CollectionChanging
' handler renames table relations using a running counter.
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv2_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_2
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdv3_3
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.cfdRetencionV1
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.IO

Namespace Business
#Region "Imports"

#End Region

    Partial Public Class CLS_IoXMLBAL
        '#Region "Fields"
        Public ActualDataSet As DataSet = Nothing
        Public dtRegimen As DataTable = New DataTable
        ''' <summary>
        ''' Each 3.2 or 3.3 import that is not a retention overwrites this field with what
        ''' CLS_gMaestraDAL.GetComercioExterior returns for that file. After a batch it holds the
        ''' last such file's data, while 2.x and retention files leave it unchanged.
        ''' </summary>
        Public ComplementoComercioExteriorInfoFile As List(Of CLS_ComercioExteriorInfo)
        '#End Region

        ' #Region "Constructors"

        Public Sub New()
            ' Only a non-blank configured connection string is copied. Otherwise ConnectionString
            ' stays Nothing, and the CLS_BitacoraBAL built in GetXmlFileInfo receives that same
            ' value.
            If Not String.IsNullOrWhiteSpace(CONFIG.SystemConnectionString) Then
                ConnectionString = CONFIG.SystemConnectionString
            End If
        End Sub

        '#End Region

        '#Region "Properties"
        Public Property ConnectionString As String

        ''' <summary>
        ''' Indica si se está importando XML desde la Web 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsWebImporting As Boolean

        Public Property FacturakInfo As CLS_CompaniaInfo = New CLS_CompaniaInfo

        Public Property CompanyList As List(Of CLS_CompConInfo) = New List(Of CLS_CompConInfo)

        ' #End Region

        ' #Region "Methods"

        Public Overridable Function GetXmlFileInfo(ByVal TipoFecha As String, ByVal FilePath As String, ByVal ErrorPath As String, ByVal dt As DataTable, ByRef BitacoraInfo As CLS_BitacoraInfo) As DataRow
            ' dt supplies only the schema: NewRow gives a row with dt's columns, but the row is
            ' never added to dt, so the caller must add it. dt must hold every column written
            ' below, including Message, _Status, Id_Bitacora, _CfdiXml and Origen, because a
            ' missing column throws. Message and _Status are also written inside the Catch.
            ' BitacoraInfo is ByRef and is created here when Nothing, so the caller gets back the
            ' filled log entry.
            Dim xmlDR As DataRow = Nothing
            Dim comprobante2_2 As cfdv2_2.Comprobante = Nothing
            Dim doc As XDocument = Nothing
            Dim TipoRetencion As Retenciones = Nothing
            Dim actRow As DataRow = dt.NewRow()

            Dim Comprobante As cfdv3_3.Comprobante = Nothing
            Dim Comprobante3_2 As cfdv3_2.Comprobante = Nothing

            Dim fechaCFD As DateTime
            Dim xmlDataSet As DataSet
            ' The log writer takes this instance's ConnectionString, so whatever the constructor
            ' set decides which database receives the entries.
            Dim BitacoraBAL As New CLS_BitacoraBAL() With {.ConnectionString = ConnectionString}

            Dim vCFDIXML As New CLS_ComprobanteInfo()
            Try
            ' The nomina12 prefix and schema location are rewritten to the nomina 1.1 names before
            ' ReadXml sees the text. Only this in-memory copy changes. The typed objects below
            ' load straight from FilePath, and _CfdiXml stores a fresh, unmodified read of the
            ' file.
            vCFDIXML.CFDXML = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing).Replace("xmlns:nomina12", "xmlns:nomina").Replace("http://www.sat.gob.mx/nomina12 http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina12.xsd", "http://www.sat.gob.mx/nomina http://www.sat.gob.mx/sitio_internet/cfd/nomina/nomina11.xsd")

            'Consulta de addenda de comprobante
            Dim _AddendaBAL As New BusinessLayer.CLS_AddendaBAL
            ' Both removals are handed the same vCFDIXML, so the text read into xmlDataSet is
            ' whatever remains after them. A separate CLS_IoXMLBAL is created for the second call,
            ' which runs its constructor again.
            _AddendaBAL.RemoveAddendaNode(vCFDIXML)

            Dim _IoXMLBAL As New CLS_IoXMLBAL
            _IoXMLBAL.RemoveComplementosNode(vCFDIXML)

            'Lee archivo de texto, cargando a memoria
            Dim strReader As New StringReader(vCFDIXML.CFDXML)

            ' xmlDataSet serves only to read the version of row 0 of its "cfd" table; every other
            ' value comes from the typed objects or from ActualDataSet. Without a "cfd" table or
            ' "version" column the lookup throws, and the Catch marks the row as failed.
            xmlDataSet = New DataSet()
            '--Lectura desde Dataset 
            xmlDataSet.ReadXml(strReader)

                ' Returning inside the Try still runs the Finally, so the file is logged and
                ' Id_Bitacora is set on a row the caller never receives. Columns still DBNull
                ' there fall back to "Archivo" and "Origen". _Status is unset, so web mode does
                ' not rethrow.
                If Not IsValid(FilePath) Then
                    Return Nothing
                End If

                ' The three version checks are separate Ifs, but they compare the same value, so
                ' at most one body runs. Any other version leaves the row empty with _Status
                ' unset, yet it is still logged and returned. A declared "2.0" is parsed with the
                ' cfdv2_2 classes.
                If xmlDataSet.Tables("cfd").Rows(0)("version").ToString() = "2.0" Then

                    actRow.BeginEdit()
                    actRow("_Archivo") = FilePath
                    ' The file name is the text after the last backslash: "C:\in\a.xml" gives
                    ' "a.xml". A path that uses only forward slashes is kept whole.
                    actRow("FileName") = FilePath.Split("\"c).Last()

                    ' The file is parsed once more only so its root element name can be inspected.
                    doc = System.Xml.Linq.XDocument.Load(FilePath)
                    If Not doc Is Nothing Then
                        ' Root names are compared case-insensitively by uppercasing both sides. A
                        ' retention document fills only Folio from FolioInt; its other columns and
                        ' _Status stay unset.
                        If System.String.Equals(doc.Root.Name.LocalName.ToUpper(), MINETRA.Satelites.Facturak.EntityObjects.cfdRetencionV1.CFDIRetencion.Comprobante.ToUpper()) Then
                            TipoRetencion = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)

                            actRow("Folio") = TipoRetencion.FolioInt
                        Else
                            comprobante2_2 = New cfdv2_2.Comprobante
                            Try
                                ' Any deserialization failure is replaced by the generic "No es un
                                ' archivo válido" text, which is what reaches Message and the log.
                                ' The original exception detail is dropped.
                                comprobante2_2 = cfdv2_2.Comprobante.LoadFromFile(FilePath)
                            Catch ex As Exception

                                Throw New Exception("No es un archivo válido")
                            End Try

                            ' An absent serie becomes an empty string, so the Serie column gets
                            ' text rather than Nothing.
                            If comprobante2_2.serie Is Nothing Then
                                comprobante2_2.serie = String.Empty
                            End If

                            'MUESTRA EL CAMPO ORIGEN
                            actRow("Origen") = Me.GetComprobanteOrigen2_2(FilePath)
                            actRow("TipoComprobante") = comprobante2_2.tipoDeComprobante

                            actRow("Serie") = comprobante2_2.serie

                            actRow("Folio") = IIf(IsNothing(comprobante2_2.folio), String.Empty, comprobante2_2.folio)

                            'NOTE: Ajustado con respecto al 2.2
                            actRow("FechaActual") = ActualDataSet.Tables("cfd").Rows(0).Item("fecha")
                            ' Version 2.x does no Addenda lookup. The "fecha" of row 0 of
                            ' ActualDataSet's "cfd" table fills both date columns, and fechaCFD
                            ' below always takes it, whatever TipoFecha says.
                            actRow("FechaDeComprobante") = actRow("FechaActual")

                            'Cedulas
                            'NOTE: Ajustado con respecto al 2.2
                            actRow("EmisorRFC") = comprobante2_2.Emisor.rfc
                            actRow("ReceptorRFC") = comprobante2_2.Receptor.rfc
                            actRow("Subtotal") = comprobante2_2.subTotal
                            actRow("Total") = comprobante2_2.total

                            'Recorremos a la información de los renglones de los impuestos trasladados
                            ' As in 3.3, only the IVA traslados are summed. Example: IEPS 3.00
                            ' then IVA 16.00 store 16.00.
                            actRow("Impuesto") = 0
                            For Each traslados As cfdv2_2.ComprobanteImpuestosTraslado In comprobante2_2.Impuestos.Traslados
                                If traslados.impuesto = cfdv2_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then actRow("Impuesto") += traslados.importe
                            Next

                            '============================================IMPORTAR A PARTIR DE FECHA CFDI
                            fechaCFD = actRow("FechaActual")

                            ' Stores the complete original file text, read again from disk, not
                            ' the copy altered for the DataSet.
                            actRow("_CfdiXml") = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            actRow("EmisorNombre") = comprobante2_2.Emisor.nombre
                            actRow("ReceptorNombre") = comprobante2_2.Receptor.nombre
                            ' Año and Mes both derive from fechaCFD; Mes is whatever GetMonthName
                            ' returns for that date.
                            actRow("Año") = fechaCFD.Year
                            actRow("Mes") = GetMonthName(fechaCFD)

                            'NOTE: Validacion extra requerida cuando la moneda anterior no existe
                            '==========================================================

                            actRow("Moneda") = IIf(Not String.IsNullOrEmpty(comprobante2_2.Moneda), comprobante2_2.Moneda, String.Empty)
                            actRow("TipoCambio") = comprobante2_2.TipoCambio
                            ' Factor takes formaDePago. Moneda, Factor and MetodoDePago store an
                            ' empty string when the source is null or empty, while TipoCambio is
                            ' copied as it is.
                            actRow("Factor") = IIf(Not String.IsNullOrEmpty(comprobante2_2.formaDePago), comprobante2_2.formaDePago, String.Empty)
                            actRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(comprobante2_2.metodoDePago), comprobante2_2.metodoDePago, String.Empty)

                            'Version
                            actRow("_Status") = 1
                            ' _Status 1 marks a fully mapped row; the Catch sets 2 instead. The
                            ' version column receives the number 2.2 even though the file declared
                            ' "2.0".
                            actRow("version") = 2.2
                        End If

                    End If
                End If

                If xmlDataSet.Tables("cfd").Rows(0)("version").ToString() = "3.2" Then

                    actRow.BeginEdit()
                    actRow("_Archivo") = FilePath
                    actRow("FileName") = FilePath.Split("\"c).Last()
                    Dim xDoc As XDocument = System.Xml.Linq.XDocument.Load(FilePath)
                    If xDoc IsNot Nothing Then
                        If System.String.Equals(xDoc.Root.Name.LocalName.ToUpper(), MINETRA.Satelites.Facturak.EntityObjects.cfdRetencionV1.CFDIRetencion.Comprobante.ToUpper()) Then
                            Dim tipoRetencionV1 As cfdRetencionV1.Retenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)

                            actRow("Folio") = tipoRetencionV1.FolioInt
                        Else

                            Comprobante3_2 = New cfdv3_2.Comprobante
                            Try
                                Comprobante3_2 = cfdv3_2.Comprobante.LoadFromFile(FilePath)
                                '=====================================================================================
                                Dim comprobante3_3 As cfdv3_3.Comprobante = New cfdv3_3.Comprobante
                                ' GetComercioExterior takes a 3.3 Comprobante, so a new 3.3 object
                                ' is given the 3.2 Complemento's Any nodes and passed in instead.
                                ' Because this sits inside the Try, any failure here is also
                                ' reported as "No es un archivo válido".
                                comprobante3_3.Complemento.Any = Comprobante3_2.Complemento.Any
                                Dim gMaestraDAL As New CLS_gMaestraDAL
                                ComplementoComercioExteriorInfoFile = gMaestraDAL.GetComercioExterior(comprobante3_3)
                                '=====================================================================================
                            Catch ex As Exception
                                Throw New Exception("No es un archivo válido")
                            End Try
                            If Comprobante3_2.serie Is Nothing Then
                                Comprobante3_2.serie = String.Empty
                            End If

                            'MUESTRA EL CAMPO ORIGEN
                            actRow("Origen") = Me.GetComprobanteOrigen(FilePath)
                            'NOTE: Se cambia a TipoDeComprobante
                            actRow("TipoComprobante") = Comprobante3_2.tipoDeComprobante

                            actRow("Serie") = Comprobante3_2.serie

                            actRow("Folio") = IIf(IsNothing(Comprobante3_2.folio), String.Empty, Comprobante3_2.folio)

                            'NOTE: Ajustado para cuando tenga el valor de Fecha que se pide como el extendido                            

                            If ActualDataSet.Tables.Contains("Addenda") = True Then
                                ' FechaDeComprobante and Importe come from row 0 of
                                ' ActualDataSet's "Addenda" table, not from this file's parsed
                                ' data. Without that table the row fails with "No existe tabla
                                ' Addenda", and an empty table makes Rows(0) throw.
                                actRow("FechaDeComprobante") = ActualDataSet.Tables("Addenda").Rows(0)("FechaDeComprobante")
                                actRow("Importe") = ActualDataSet.Tables("Addenda").AsEnumerable().ElementAtOrDefault(0)("Importe")
                            Else
                                Throw New Exception("No existe tabla Addenda")
                            End If

                            'NOTE: Ajustado con respecto al 2.2
                            actRow("FechaActual") = ActualDataSet.Tables("cfd").Rows(0).Item("fecha")

                            'Cedulas
                            'NOTE: Ajustado con respecto al 2.2
                            actRow("EmisorRFC") = Comprobante3_2.Emisor.rfc
                            actRow("ReceptorRFC") = Comprobante3_2.Receptor.rfc
                            actRow("Subtotal") = Comprobante3_2.subTotal
                            actRow("Total") = Comprobante3_2.total

                            'Recorremos a la información de los renglones de los impuestos trasladados
                            actRow("Impuesto") = 0
                            For Each traslados As cfdv3_2.ComprobanteImpuestosTraslado In Comprobante3_2.Impuestos.Traslados
                                ' Only IVA traslados are added: IVA 16.00 plus IEPS 8.00 gives
                                ' Impuesto 16.00. If Traslados is Nothing, the For Each throws and
                                ' the row fails.
                                If traslados.impuesto = cfdv3_2.ComprobanteImpuestosTrasladoImpuesto.IVA Then actRow("Impuesto") += traslados.importe
                            Next

                            'NOTE: Existe en ese nodo Total de impuestos retenidos que se requiere guardar
                            Try
                                'NOTE: Ajustado para versión 3.2.2
                                actRow("TotalImpuestosRetenidos") = Comprobante3_2.Impuestos.totalImpuestosRetenidos
                            Catch
                            End Try

                            '============================================IMPORTAR A PARTIR DE FECHA CFDI
                            '----------------------------->
                            If String.Compare(TipoFecha, "Fecha comprobante") = 0 Then
                                ' An exact, case-sensitive "Fecha comprobante" uses the Addenda
                                ' date. Below it, a null or empty TipoFecha does the same, and any
                                ' other text such as "Fecha actual" uses FechaActual. A stored
                                ' value that cannot convert to DateTime throws and fails the row.
                                fechaCFD = actRow("FechaDeComprobante")
                            Else
                                If String.IsNullOrEmpty(TipoFecha) Then
                                    fechaCFD = actRow("FechaDeComprobante")
                                Else
                                    fechaCFD = actRow("FechaActual")
                                End If
                            End If
                            '----------------------------->
                            actRow("_CfdiXml") = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            actRow("EmisorNombre") = Comprobante3_2.Emisor.nombre
                            actRow("ReceptorNombre") = Comprobante3_2.Receptor.nombre
                            actRow("Año") = fechaCFD.Year
                            actRow("Mes") = GetMonthName(fechaCFD)

                            'NOTE: Validacion extra requerida cuando la moneda anterior no existe
                            '==========================================================

                            actRow("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante3_2.Moneda), Comprobante3_2.Moneda, String.Empty)
                            actRow("TipoCambio") = Comprobante3_2.TipoCambio
                            actRow("Factor") = IIf(Not String.IsNullOrEmpty(Comprobante3_2.formaDePago), Comprobante3_2.formaDePago, String.Empty)
                            actRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante3_2.metodoDePago), Comprobante3_2.metodoDePago, String.Empty)
                            'Version
                            actRow("_Status") = 1
                            ' Marks the row as complete and records the number 3.2 as its version.
                            actRow("version") = 3.2
                        End If
                    End If
                End If

                'Este es el comprobante 3.3
                If xmlDataSet.Tables("cfd").Rows(0)("version").ToString() = "3.3" Then

                    ' Each version block starts its own edit; the single EndEdit in the Finally
                    ' closes it on every path.
                    actRow.BeginEdit()
                    actRow("_Archivo") = FilePath
                    actRow("FileName") = FilePath.Split("\"c).Last()

                    'Validacion para el formato de retenciones
                    Dim xDoc As XDocument = System.Xml.Linq.XDocument.Load(FilePath)

                    If Not xDoc Is Nothing Then
                        If System.String.Equals(xDoc.Root.Name.LocalName.ToUpper(), MINETRA.Satelites.Facturak.EntityObjects.cfdRetencionV1.CFDIRetencion.Comprobante.ToUpper()) Then
                            Dim tipoRetencionV1 As cfdRetencionV1.Retenciones = cfdRetencionV1.Retenciones.LoadFromFile(FilePath)

                            actRow("Folio") = tipoRetencionV1.FolioInt
                        Else

                            Comprobante = New cfdv3_3.Comprobante
                            Try
                                Comprobante = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                                Dim gMaestraDAL As New CLS_gMaestraDAL
                                ' The parsed 3.3 Comprobante goes straight to GetComercioExterior.
                                ' A load or lookup failure surfaces only as the generic
                                ' invalid-file message.
                                ComplementoComercioExteriorInfoFile = gMaestraDAL.GetComercioExterior(Comprobante)
                            Catch ex As Exception
                                Throw New Exception("No es un archivo válido")
                            End Try
                            If Comprobante.Serie Is Nothing Then
                                Comprobante.Serie = String.Empty
                            End If

                            'MUESTRA EL CAMPO ORIGEN
                            actRow("Origen") = Me.GetComprobanteOrigen3_3(FilePath)

                            'NOTE: Se cambia a TipoDeComprobante
                            actRow("TipoComprobante") = Comprobante.TipoDeComprobante

                            actRow("Serie") = Comprobante.Serie

                            actRow("Folio") = IIf(IsNothing(Comprobante.Folio), String.Empty, Comprobante.Folio)

                            'NOTE: Ajustado para cuando tenga el valor de Fecha que se pide como el extendido                            

                            If ActualDataSet.Tables.Contains("Addenda") = True Then
                                actRow("FechaDeComprobante") = ActualDataSet.Tables("Addenda").Rows(0)("FechaDeComprobante")
                                actRow("Importe") = ActualDataSet.Tables("Addenda").AsEnumerable().ElementAtOrDefault(0)("Importe")
                            Else
                                Throw New Exception("No existe tabla Addenda")
                            End If

                            'NOTE: Ajustado con respecto al 2.2
                            actRow("FechaActual") = ActualDataSet.Tables("cfd").Rows(0).Item("fecha")

                            'Cedulas
                            'NOTE: Ajustado con respecto al 1.0 y 2.2
                            actRow("EmisorRFC") = Comprobante.Emisor.Rfc
                            actRow("ReceptorRFC") = Comprobante.Receptor.Rfc
                            actRow("Subtotal") = Comprobante.SubTotal
                            actRow("Total") = Comprobante.Total

                            'Recorremos a la información de los renglones de los impuestos trasladados
                            'NOTE: Probando traer siempre el dato del IVA
                            actRow("Impuesto") = 0
                            If Comprobante.Impuestos IsNot Nothing Then
                                If Comprobante.Impuestos.Traslados IsNot Nothing Then
                                    ' Here IVA is matched by the tax code "002" rather than by an
                                    ' enum. Traslados 002 with 160.00 and 003 with 30.00 give
                                    ' Impuesto 160.00. Each null level is checked, so a 3.3 file
                                    ' with no taxes keeps Impuesto at 0.
                                    If Comprobante.Impuestos.Traslados.Count > 0 Then
                                        For Each traslados In Comprobante.Impuestos.Traslados
                                            Select Case traslados.Impuesto
                                                Case "002" 'IVA
                                                    actRow("Impuesto") += traslados.Importe
                                            End Select
                                        Next
                                    End If
                                End If
                            End If

                            'IMPUESTOS RETENIDOS - CFDI 3.3
                            If actRow.Table.Columns.Contains("TotalImpuestosRetenidos") AndAlso Comprobante.Impuestos IsNot Nothing Then
                                ' The column and Impuestos are checked first, so a dt without
                                ' TotalImpuestosRetenidos skips this value instead of failing.
                                actRow("TotalImpuestosRetenidos") = Comprobante.Impuestos.TotalImpuestosRetenidos
                            End If

                            Try
                                ' The file is loaded a second time, and Origen through Total are
                                ' written again from the new instance. Impuesto and
                                ' TotalImpuestosRetenidos keep the values computed above, and
                                ' every later column comes from this second load.
                                Comprobante = cfdv3_3.Comprobante.LoadFromFile(FilePath)
                            Catch ex As Exception
                                Throw New Exception("No es un archivo válido")
                            End Try

                            If Comprobante.Serie Is Nothing Then
                                Comprobante.Serie = String.Empty
                            End If

                            'MUESTRA EL CAMPO ORIGEN
                            actRow("Origen") = Me.GetComprobanteOrigen3_3(FilePath)

                            'NOTE: Se cambia a TipoDeComprobante
                            actRow("TipoComprobante") = Comprobante.TipoDeComprobante

                            actRow("Serie") = Comprobante.Serie

                            actRow("Folio") = IIf(IsNothing(Comprobante.Folio), String.Empty, Comprobante.Folio)

                            'NOTE: Ajustado para cuando tenga el valor de Fecha que se pide como el extendido                            

                            If ActualDataSet.Tables.Contains("Addenda") = True Then
                                actRow("FechaDeComprobante") = ActualDataSet.Tables("Addenda").Rows(0)("FechaDeComprobante")
                                actRow("Importe") = ActualDataSet.Tables("Addenda").AsEnumerable().ElementAtOrDefault(0)("Importe")
                            Else
                                Throw New Exception("No existe tabla Addenda")
                            End If

                            'NOTE: Ajustado con respecto al 2.2
                            actRow("FechaActual") = ActualDataSet.Tables("cfd").Rows(0).Item("fecha")

                            'Cedulas
                            'NOTE: Ajustado con respecto al 1.0 y 2.2
                            actRow("EmisorRFC") = Comprobante.Emisor.Rfc
                            actRow("ReceptorRFC") = Comprobante.Receptor.Rfc
                            actRow("Subtotal") = Comprobante.SubTotal
                            actRow("Total") = Comprobante.Total

                            '============================================IMPORTAR A PARTIR DE FECHA CFDI
                            '----------------------------->
                            If String.Compare(TipoFecha, "Fecha comprobante") = 0 Then
                                ' Same date choice as in the 3.2 block: "Fecha comprobante" or an
                                ' empty TipoFecha means the Addenda date, and anything else means
                                ' the cfd fecha.
                                fechaCFD = actRow("FechaDeComprobante")
                            Else
                                If String.IsNullOrEmpty(TipoFecha) Then
                                    fechaCFD = actRow("FechaDeComprobante")
                                Else
                                    fechaCFD = actRow("FechaActual")

                                End If
                            End If
                            '----------------------------->
                            actRow("_CfdiXml") = CLS_ImportCFDBAL.ReadTextFile(FilePath, Nothing)
                            actRow("EmisorNombre") = Comprobante.Emisor.Nombre
                            actRow("ReceptorNombre") = Comprobante.Receptor.Nombre
                            actRow("Año") = fechaCFD.Year
                            actRow("Mes") = GetMonthName(fechaCFD)

                            'NOTE: Validacion extra requerida cuando la moneda anterior no existe
                            '==========================================================

                            actRow("Moneda") = IIf(Not String.IsNullOrEmpty(Comprobante.Moneda), Comprobante.Moneda, String.Empty)
                            actRow("TipoCambio") = Comprobante.TipoCambio
                            actRow("Factor") = IIf(Not String.IsNullOrEmpty(Comprobante.FormaPago), Comprobante.FormaPago, String.Empty)
                            actRow("MetodoDePago") = IIf(Not String.IsNullOrEmpty(Comprobante.MetodoPago), Comprobante.MetodoPago, String.Empty)
                            'Version
                            actRow("_Status") = 1
                            ' Marks the row as complete and records the number 3.3 as its version.
                            actRow("version") = 3.3

                        End If
                    End If

                End If

            Catch ex As Exception
                ' Every exception from the Try lands here, including parse, Addenda and conversion
                ' failures. Its message goes to the row and to the log entry, and status 2 marks
                ' the row as failed. Nothing is rethrown at this point.
                actRow("Message") = ex.Message
                actRow("_Status") = 2

                If BitacoraInfo Is Nothing Then BitacoraInfo = New CLS_BitacoraInfo
                BitacoraInfo.Message = ex.Message
            Finally
                ' EndEdit runs on every path, including the early Return and unknown versions
                ' where BeginEdit was never called.
                actRow.EndEdit()

                ' On success or early return BitacoraInfo may still be Nothing, so it is created
                ' here as well.
                If BitacoraInfo Is Nothing Then BitacoraInfo = New CLS_BitacoraInfo

                ' Each log field falls back to a fixed placeholder while its row column is DBNull,
                ' so a file that failed before FileName was set is logged as "Archivo". Both dates
                ' are today's date with no time part.
                BitacoraInfo.FileName = IIf(Not IsDBNull(actRow("FileName")), actRow("FileName"), "Archivo")
                BitacoraInfo.FechaImportacion = Now.Date
                BitacoraInfo.XML = IIf(Not IsDBNull(actRow("_CfdiXml")), actRow("_CfdiXml"), String.Empty)
                BitacoraInfo.FullFileName = IIf(Not IsDBNull(actRow("_Archivo")), actRow("_Archivo"), "Archivo")
                BitacoraInfo.Origen = IIf(Not IsDBNull(actRow("Origen")), actRow("Origen"), "Origen")
                BitacoraInfo.FechaDeEvento = Now.Date

                'NOTE: si tiene el valor de TRUE indica que está siendo importado desde la web
                'NOTE: de lo contrario se referencia al programa
                If Me.IsWebImporting Then
                    ' Web imports record the fixed text "Origen" as the user, while desktop
                    ' imports record gUsuario.Login.
                    BitacoraInfo.Usuario = "Origen"
                    BitacoraInfo.Evento = "Importado Web"

                    ' For web imports a failed row is raised again as an exception carrying the
                    ' stored message, once it is logged. The Save at the end of the block is
                    ' then skipped, Id_Bitacora stays unset and no row is returned.
                    If Not IsDBNull(actRow("_Status")) AndAlso actRow("_Status") = 2 Then
                        If Not IsDBNull(actRow("Message")) AndAlso Not String.IsNullOrEmpty(actRow("Message")) Then
                            'Agrega a la bitácora
                            BitacoraBAL.Save(BitacoraInfo)
                            Throw New Exception(actRow("Message"))
                        End If
                    End If

                Else
                    BitacoraInfo.Usuario = gUsuario.Login
                    BitacoraInfo.Evento = "Importado"
                End If

                'Agrega a la bitácora
                actRow("Id_Bitacora") = BitacoraBAL.Save(BitacoraInfo)
            End Try

            ' The row is returned even when it failed. Callers must check _Status (1 mapped, 2
            ' failed, DBNull for retentions or unknown versions) and Message.
            xmlDR = actRow

            Return xmlDR


        End Function

        ''' <summary>
        ''' Shared by all instances and never reset, so the suffix keeps growing for the life of the
        ''' process.
        ''' </summary>
        Public Shared cont As Integer = 0

        ''' <summary>
        ''' Has the signature of a DataTableCollection CollectionChanging handler. sender and e are
        ''' cast without checks, so the handler works only when sender is the collection and e is a
        ''' CollectionChangeEventArgs carrying a DataTable.
        ''' </summary>
        Public Shared Sub Tables_CollectionChanging(ByVal sender As Object, ByVal e As EventArgs)
            Dim collection As System.Data.DataTableCollection = CType(sender, System.Data.DataTableCollection)
            Dim changeArgs As CollectionChangeEventArgs = CType(e, CollectionChangeEventArgs)
            Dim currentTable As DataTable = CType(changeArgs.Element, DataTable)
            cont += 1

            ' When a table with the changing table's name is already in the collection, its first
            ' child relation gets the counter appended, so "R" becomes "R4" on the fourth call.
            ' This happens for any change action, removal included. Only the first child relation
            ' is renamed.
            If collection.Contains(currentTable.TableName) Then
                Dim dt As DataTable = collection(currentTable.TableName)
                If dt.ChildRelations.Count > 0 Then
                    dt.ChildRelations(0).RelationName = dt.ChildRelations(0).RelationName & cont.ToString
                End If
            End If
        End Sub

        '#End Region
    End Class
End Namespace
