' Manages addenda catalog records and turns an addenda XML template into text that is attached to
' a CFD. Save, the lookups and the schema change pass through to the data-access object in dg,
' whose connection string the ConnectionString property exposes; GetPdfIn64Base and
' GetDataForAddenda hand that same string to the helpers they create. ParseAddendaXml builds a
' DataSet with GetDataForAddenda, fills {Table.Field} placeholders through PaserXmlChilds,
' ParseXmlTable and PaserStringData, prunes nodes in ValidateAddendaXml and writes the result into
' AddendaInfo.Addenda. MergeCfdAndAddenda appends that text to the CFD XML and rewrites tokens,
' and GetAddendaNode and RemoveAddendaNode find and strip an addenda again.
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace BusinessLayer
''' <summary>
''' Apart from the DAO in dg and the folder in mTempPath, the instance keeps no state.
''' PaserXmlChilds, ParseXmlTable and PaserStringData work only on the DataSet and XML passed to
''' them, so one instance can process several addendas one after another.
''' </summary>
Public Class CLS_AddendaBAL

#Region " Constantes "

    ''' <summary>
    ''' Book name of the addenda catalog. GetPdfIn64Base, VerifyClientHelpInFieldAddenda,
    ''' VerifyHelpInFieldAddendaType and GetBookStructure spell the same text as literals, so a
    ''' rename has to reach those places too.
    ''' </summary>
    Public Const BookName As String = "eFact_Addendas"
    ''' <summary>
    ''' Matches the Template.Version set in GetBookStructure; the book structure itself is stamped
    ''' with a separate version string there.
    ''' </summary>
    Public Const TemplateVersion As String = "4.2.0.6"

#End Region

#Region " Miembros "

    ''' <summary>
    ''' Created once in the constructor and never replaced, so the ConnectionString property and
    ''' every pass-through method share this one data-access object.
    ''' </summary>
    Private dg As CLS_AddendaDAO

#End Region

#Region " Propiedades "

    ''' <summary>
    ''' Nothing is stored locally: reads and writes go straight to the DAO, and GetPdfIn64Base and
    ''' GetDataForAddenda copy this value into each helper object they create.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return Me.dg.ConnectionString
        End Get
        Set(ByVal value As String)
            Me.dg.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the Windows Forms startup folder. GetPdfIn64Base writes the extracted PDF
    ''' beneath it and creates the folder first when it does not exist.
    ''' </summary>
    Private mTempPath As String = Windows.Forms.Application.StartupPath
    Public Property TempPath As String
        Get
            Return Me.mTempPath
        End Get
        Set(value As String)
            Me.mTempPath = value
        End Set
    End Property

#End Region

#Region " Constructores "

    Public Sub New()
        Me.dg = New CLS_AddendaDAO
    End Sub

#End Region

#Region " Funciones y Metodos de la instancia "

    ''' <summary>
    ''' An Id of 0 marks a record that has not been stored yet: it is inserted, and the DAO's return
    ''' value comes back as the new key. Any other Id is updated in place and returned unchanged, so
    ''' Id 12 updates the record and returns 12. A Nothing argument raises an error that the Catch
    ''' below rewraps.
    ''' </summary>
    Public Function Save(ByVal AddendaInfo As CLS_AddendaInfo) As Integer
        Try
            If AddendaInfo IsNot Nothing Then
                If AddendaInfo.Id = 0 Then
                    Return Me.dg.Insert(AddendaInfo)
                Else
                    Me.dg.Update(AddendaInfo)
                    Return AddendaInfo.Id
                End If
            Else
                Throw New Exception("El Documento no es valido.")
            End If
        Catch ex As Exception
            ' Every failure, including the Nothing check above, is written to the console and
            ' rethrown as a plain Exception whose message starts with Problemas. Callers therefore
            ' get only the message text, not the original exception type.
            Dim msg As String = String.Format("Problemas, {0}.", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    Public Function GetAddenda(ByVal AddendaInfo As CLS_AddendaInfo) As CLS_AddendaInfo
        Return Me.dg.GetAddenda(AddendaInfo)
    End Function

    Public Function GetAddendasTable() As DataTable
        Return Me.dg.GetAddendasTable()
    End Function

    ''' <summary>
    ''' Resolves the catalog book and the stored document whose number is AddendaInfo.Id, then looks
    ''' up the file attached to that document's PDF field. When a file name exists, the bytes are
    ''' written under TempPath and GetFileContents turns the written file into the returned string.
    ''' The result is empty when there is no attachment or no data, and also when writing or reading
    ''' fails, because those errors are shown in a message box instead of being thrown.
    ''' </summary>
    Friend Function GetPdfIn64Base(ByVal AddendaInfo As CLS_AddendaInfo) As String

        Try

            Dim PdfInBase64 As String = String.Empty

            Dim DocRef As String = New CLS_MAESTRA().GetHeaderTableName("eFact_Addendas")
            Dim bk As New CoreFoundation.eBook.BusinessLayer.CLS_Book With {.ConnectionString = Me.ConnectionString}

            Dim BookId As Integer = bk.GetBookId(DocRef)

            Dim Documento As New CLS_Book_Document(bk.GetBook(BookId))
            Documento.SetNumDocto(AddendaInfo.Id)
            ' Takes the internal id from the first header row loaded for that document number. If
            ' the number matches no document, Rows(0) throws and the outer Catch rethrows the
            ' error.
            Dim DocumentoId As Integer = CInt(Documento.dtEnc.Rows(0).Item("id"))

            Dim fileFieldAttachBL As New CLS_FileFieldAttachmentBAL With {.ConnectionString = Me.ConnectionString}

            Dim FileName As String = fileFieldAttachBL.GetFileName(BookId, "eFact_Addendas", DocumentoId, "PDF")

            ' An empty or missing attachment name skips the whole file step, so PdfInBase64 stays
            ' empty.
            If Not String.IsNullOrEmpty(FileName) Then

                Dim FilesPath As String = String.Format("{0}\\", Me.TempPath)
                Dim dirInfo As New IO.DirectoryInfo(FilesPath)
                If Not dirInfo.Exists Then
                    dirInfo.Create()
                End If
                ' The 14-digit yyyyMMddHHmmss prefix gives exports made in different seconds
                ' different file names, even when the stored name is the same. Two calls within
                ' the same second write to the same path.
                Dim ValueString As String = Format(Now, "yyyyMMddHHmmss")
                Dim FullFileName As String = FilesPath & ValueString & FileName

                Try

                    Dim FileBytes() As Byte = fileFieldAttachBL.GetFileData(BookId, "eFact_Addendas", DocumentoId, "PDF")

                    ' GetFileData may return Nothing; in that case nothing is written and the
                    ' result stays empty.
                    If FileBytes IsNot Nothing Then
                        CLS_FileAccess.WriteFile(FullFileName, FileBytes)

                        PdfInBase64 = GetFileContents(FullFileName, String.Empty)
                    End If

                Catch ex As Exception
                    ' Errors while fetching, writing or reading the file are shown to the user and
                    ' swallowed. The method still returns whatever PdfInBase64 held, normally the
                    ' empty string.
                    MessageBox.Show(ex.Message)
                End Try

            End If

            Return PdfInBase64

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Function FindBy(ByVal AddendaInfo As CLS_AddendaInfo) As List(Of CLS_AddendaInfo)
        Return Me.dg.FindBy(AddendaInfo)
    End Function

    ''' <summary>
    ''' GetDataForAddenda calls this on a new instance to find the addenda document linked to an
    ''' operation. A result of 0 or less there means no addenda tables are loaded.
    ''' </summary>
    Public Function GetAddendaDocumentId(ByVal BookId As Integer, ByVal OperationId As Integer, ByVal OperationBookId As Integer) As Integer
        Return Me.dg.GetAddendaDocumentId(BookId, OperationId, OperationBookId)
    End Function
    Public Function GetAddendaDocumentIdTable(ByVal BookId As Integer, ByVal OperationId As Integer, ByVal OperationBookId As Integer) As DataTable
        Return Me.dg.GetAddendaDocumentIdTable(BookId, OperationId, OperationBookId)
    End Function

    Public Function GetAddendaTemplates() As List(Of CLS_AddendaInfo)
        Return Me.dg.GetAddendaTemplates()
    End Function

    Public Sub AlterTableFieldAddenda()
        Me.dg.AlterTableFieldAddenda()
    End Sub

    ''' <summary>
    ''' Obtains the RFC help id through GetOrCreateRFCHelp and attaches it to the header field RFC
    ''' of the addenda template, then saves that field. When the template has no such field nothing
    ''' changes; when several fields match, only the first one is updated.
    ''' </summary>
    Public Sub VerifyClientHelpInFieldAddenda()

        Try

            Dim HelpCliente As Integer = DefaultBooks.Client.GetOrCreateRFCHelp()

            Dim AddendaInfo As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("eFact_Addendas")

            ' Header fields carry SectionType E, as set in GetFieldCollectionStructure, so this
            ' lookup finds the RFC field that method defines.
            Dim AddendaClienteField As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields() With {.FieldName = "RFC", .SectionType = "E"c, .TemplateId = AddendaInfo.TemplateId})

            If AddendaClienteField IsNot Nothing Then
                If AddendaClienteField.Count > 0 Then
                    With AddendaClienteField(0)
                        .HelpId = HelpCliente
                        .Save()
                    End With
                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try

    End Sub

#Region "Parseo"
    ''' <summary>
    ''' Parsea la Addenda e introduce los valores capturados en el documento
    ''' </summary>
    ''' <param name="CfdInfo"></param>
    ''' <param name="OperacionInfo"></param>
    ''' <remarks></remarks>
    Public Overridable Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo)

        ' The order matters. The DataSet must exist before any placeholder is filled, and the
        ' scalar pass over the root must run before the repeated blocks are expanded.
        ' ValidateAddendaXml must see the finished tree. Both AddendaXml and the Addenda text on
        ' the caller's object are replaced by the filled result.
        Try

            Dim ds As DataSet = GetDataForAddenda(CfdInfo, OperacionInfo, AddendaInfo)

            Dim xDoc As New Xml.XmlDocument()

            Try
                xDoc.LoadXml(AddendaInfo.Addenda)
            Catch ex As Exception
                ' A template that is not well-formed XML fails here. The message carries the
                ' parser error and the full template text, so the faulty addenda can be
                ' identified.
                Throw New Exception(String.Format("{0}: {1}" & vbCrLf & "{2}", "Ocurrió un problema al tratar de procesar la Addenda seleccionada", ex.Message, AddendaInfo.Addenda))
            End Try

            Dim xRoot As Xml.XmlNode = xDoc.DocumentElement

            ' Fills placeholders everywhere except inside DETALLE, CODIGOS, TOTALES, CONCEPTOS and
            ' PARRAFOS elements. PaserXmlChilds skips those so the row-by-row expansion below can
            ' still use them as templates.
            PaserXmlChilds(xRoot, ds)

            ' Each call repeats the first child of the named element once per row of the named
            ' table, then drops the element itself. It does nothing when the table is absent from
            ' the DataSet. For example, three Conceptos rows turn one CONCEPTOS block into three
            ' copies of its first child, each filled from its own row.
            ParseXmlTable(xRoot, ds, "CODIGOS", "Codigos")

            ParseXmlTable(xRoot, ds, "CONCEPTOS", "Conceptos")

            ParseXmlTable(xRoot, ds, "DETALLE", "Detalle")

            ParseXmlTable(xRoot, ds, "DetalleAddenda", "DetalleAddenda")

            ParseXmlTable(xRoot, ds, "TOTALES", "FieldsTotal")

            ' Runs on the expanded tree, so the ImporteConLetra nodes it may remove are already
            ' filled with data.
            ValidateAddendaXml(xRoot)

            AddendaInfo.AddendaXml = xDoc

            ' From here on the addenda is plain text, so the RFC-specific token removal below and
            ' the rewrites in MergeCfdAndAddenda act on this serialized string rather than on the
            ' DOM.
            Dim strXml As New System.IO.StringWriter()
            Dim xmlTextWriter As Xml.XmlWriter = New Xml.XmlTextWriter(strXml)
            xDoc.WriteTo(xmlTextWriter)
            AddendaInfo.Addenda = strXml.ToString()

            ' Reads the eFact_Addendas table, which exists only when AddendaBookId > 0 and an
            ' addenda document was found; without it the text is left as filled. For the RFC
            ' compared here, the receptor's Formato_Factura decides which NODO_ADDENDA_ tokens are
            ' blanked out of the text. This also needs the Receptor table with at least one row.
            If ds.Tables.Contains("eFact_Addendas") AndAlso ds.Tables("eFact_Addendas").Rows(0).Item("RFC").ToString().ToUpper() = "IUSA780429JN0" Then

                ' Worked case: FORMATO_05 is in this list, so NODO_ADDENDA_01 and 02 are removed,
                ' and because it is 01 or 05 it also loses 03 and 04. FORMATO_03 loses only 01 and
                ' 02. The comparison is exact and case-sensitive, and any value outside this list
                ' and the 09/10 pair below leaves every token in place.
                Dim FormatosAddenda As New List(Of String) From {"FORMATO_01", "FORMATO_02", "FORMATO_03", "FORMATO_04", "FORMATO_05", "FORMATO_06", "FORMATO_07", "FORMATO_08"}

                If FormatosAddenda.Contains(ds.Tables("Receptor").Rows(0).Item("Formato_Factura").ToString()) Then
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("NODO_ADDENDA_01", String.Empty)
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("NODO_ADDENDA_02", String.Empty)

                    If ds.Tables("Receptor").Rows(0).Item("Formato_Factura").ToString() = "FORMATO_01" Or ds.Tables("Receptor").Rows(0).Item("Formato_Factura").ToString() = "FORMATO_05" Then
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("NODO_ADDENDA_03", String.Empty)
                        AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("NODO_ADDENDA_04", String.Empty)
                    End If
                End If

                ' FORMATO_09 and FORMATO_10 are not in the list above, so for them only
                ' NODO_ADDENDA_02 is blanked.
                If ds.Tables("Receptor").Rows(0).Item("Formato_Factura").ToString() = "FORMATO_09" Or ds.Tables("Receptor").Rows(0).Item("Formato_Factura").ToString() = "FORMATO_10" Then
                    AddendaInfo.Addenda = AddendaInfo.Addenda.Replace("NODO_ADDENDA_02", String.Empty)
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Looks only at direct children of the root, because SelectSingleNode receives bare names. A
    ''' numeric ImporteConLetra greater than zero removes the FieldImporteConLetra and
    ''' ValueImporteConLetra children; text that is zero or not numeric keeps them. Errors are
    ''' logged to the console and rethrown with a prefixed message.
    ''' </summary>
    Private Sub ValidateAddendaXml(ByVal xRoot As Xml.XmlNode)
        Try

            If xRoot IsNot Nothing Then

                Dim xNodeImporteConLetra As Xml.XmlNode = Nothing
                Dim xFieldImporteConLetra As Xml.XmlNode = Nothing
                Dim xValueImporteConLetra As Xml.XmlNode = Nothing

                xNodeImporteConLetra = xRoot.SelectSingleNode("ImporteConLetra")

                xFieldImporteConLetra = xRoot.SelectSingleNode("FieldImporteConLetra")

                If xNodeImporteConLetra IsNot Nothing Then
                    ' CInt rounds a fractional value. Text 0.4 counts as 0 and keeps the nodes,
                    ' while 1 or 2.7 removes them. A value beyond the Integer range throws and is
                    ' reported by the Catch.
                    If Not String.IsNullOrEmpty(xNodeImporteConLetra.InnerText) AndAlso IsNumeric(xNodeImporteConLetra.InnerText) Then
                        If CInt(xNodeImporteConLetra.InnerText) > 0 Then
                            xFieldImporteConLetra = xRoot.SelectSingleNode("FieldImporteConLetra")
                            xValueImporteConLetra = xRoot.SelectSingleNode("ValueImporteConLetra")

                            If xFieldImporteConLetra IsNot Nothing Then
                                xFieldImporteConLetra.ParentNode.RemoveChild(xFieldImporteConLetra)
                            End If
                            If xValueImporteConLetra IsNot Nothing Then
                                xValueImporteConLetra.ParentNode.RemoveChild(xValueImporteConLetra)
                            End If
                        End If
                    End If
                End If

                ' When FieldImporteConLetra was found with non-empty text, the ImporteConLetra
                ' child is removed from the root.
                If xFieldImporteConLetra IsNot Nothing Then
                    If Not String.IsNullOrEmpty(xFieldImporteConLetra.InnerText) Then
                        xNodeImporteConLetra = xRoot.SelectSingleNode("ImporteConLetra")
                        If xNodeImporteConLetra IsNot Nothing Then
                            xNodeImporteConLetra.ParentNode.RemoveChild(xNodeImporteConLetra)
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            Dim msg As String = String.Format("Problemas al validar Addenda, {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Sub

    ''' <summary>
    ''' Recupera los datos necesarios para el parseo de la Addenda
    ''' </summary>
    ''' <param name="CfdInfo"></param>
    ''' <param name="OperacionInfo"></param>
    ''' <param name="AddendaInfo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataForAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                                      ByVal OperacionInfo As CLS_OperacionInfo, ByVal AddendaInfo As CLS_AddendaInfo) As DataSet

        'Este asunto es a futuro Mtransitoria
        Dim wClase As New CLS_BaseDataObject

        ' Requires a non-Nothing OperacionInfo whose operation has at least one ResumenDetalle
        ' row. The code after the optional block indexes ResumenDetalle and Detalle directly and
        ' reads Rows(0), so without them it throws. Tables are added under fixed names, which are
        ' the names that {Table.Field} placeholders and ParseXmlTable refer to.
        Try

            Dim ds As New DataSet
            Dim dt As DataTable
            Dim DocRef As String

            Dim dr As DataRow

            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim ii As Integer
            Dim q As Integer

            Dim col0 As DataColumn
            Dim col As DataColumn

            Dim StrValueString As String
            Dim Detalle As String

            Dim drs() As DataRow
            Dim drs2() As DataRow

            ' Maps logical book names or ids to physical header and detail table names. Every
            ' query below goes through it, using this instance's connection string.
            Dim Maestra As New CLS_MAESTRA With {.ConnectionString = Me.ConnectionString}

            DocRef = Maestra.GetHeaderTableName("eFact_Documento")

            ' viene el detalle  Producto
            dt = SqlHelper.ExecuteDatatable(String.Format("Select * From {0}", DocRef), Me.ConnectionString)
            ' Producto holds every row of the document header table, with no filter.
            dt.TableName = "Producto"
            ds.Tables.Add(dt)

            If OperacionInfo IsNot Nothing Then

                DocRef = Maestra.GetHeaderTableName("eFact_Pedimento")
                ' Pedimento holds the rows whose RFC equals the receptor's RFC, with single quotes
                ' doubled for the SQL literal.
                dt = SqlHelper.ExecuteDatatable(
                    String.Format(
                        "Select * From {0} Where {1} = '{2}'", DocRef, "RFC",
                        Replace(OperacionInfo.Receptor.Rfc, "'", "''")), Me.ConnectionString)

                dt.TableName = "Pedimento"
                ds.Tables.Add(dt)

                ' ResumenDetalle (header) and Detalle (lines) both come from the operation's own
                ' book and are keyed by controlInterno equal to the operation Id.
                DocRef = Maestra.GetHeaderTableName(OperacionInfo.BookId)
                dt = SqlHelper.ExecuteDatatable(
                    String.Format("Select * From {0} Where {1} = '{2}'", DocRef, "controlInterno", OperacionInfo.Id),
                    Me.ConnectionString)

                dt.TableName = "ResumenDetalle"
                ds.Tables.Add(dt)

                DocRef = Maestra.GetDetailTableName(OperacionInfo.BookId)
                dt = SqlHelper.ExecuteDatatable(
                    String.Format("Select * From {0} Where {1} = '{2}'", DocRef, "controlInterno", OperacionInfo.Id),
                    Me.ConnectionString)
                dt.TableName = "Detalle"
                ds.Tables.Add(dt)

            End If

            ' viene el receptor
            If ds.Tables("Pedimento") IsNot Nothing AndAlso
                   ds.Tables("Pedimento").Rows.Count > 0 Then
                ' Receptor is loaded only when Pedimento has rows. It matches the RFC of the first
                ' Pedimento row and the ClaveCI of the first ResumenDetalle row. ParseAddendaXml
                ' later reads its Formato_Factura.
                DocRef = Maestra.GetHeaderTableName("eFact_Cliente")

                Dim txtsql As New StringBuilder(
                    String.Format("Select * From {0} Where {1} = '{2}'", DocRef, "RFC",
                                  Replace(ds.Tables("Pedimento").Rows(0).Item("RFC").ToString.Trim, "'", "''")))

                txtsql.Append(
                    String.Format(" And {0} = '{1}'", "ClaveCliente",
                                  Replace(ds.Tables("ResumenDetalle").Rows(0).Item("ClaveCI").ToString.Trim, "'", "''")))

                dt = SqlHelper.ExecuteDatatable(txtsql.ToString, Me.ConnectionString)

                dt.TableName = "Receptor"

                ds.Tables.Add(dt)
            End If

            'Cabecera_ValesN
            dt = New DataTable("Cabecera_ValesN")

            ' Cabecera_ValesN always receives exactly one row built from CfdInfo, and Timbrado is
            ' never assigned, so it stays DBNull. PaserStringData exempts this table from the
            ' division by Documento.
            dt.Columns.Add("NoCertificado", GetType(String))
            dt.Columns.Add("Sello", GetType(String))
            dt.Columns.Add("NoAprobacion", GetType(Integer))
            dt.Columns.Add("AnoAprobacion", GetType(Integer))
            dt.Columns.Add("Serie", GetType(String))
            dt.Columns.Add("Folio", GetType(Integer))
            dt.Columns.Add("Fecha", GetType(DateTime))
            dt.Columns.Add("Timbrado", GetType(Boolean))
            dt.Columns.Add("CadenaOriginal", GetType(String))
            dt.Columns.Add("UUID", GetType(String))
            dt.Columns.Add("fechaTimbrado", GetType(String))
            dt.Columns.Add("noCertificadoSAT", GetType(String))
            dt.Columns.Add("selloCFD", GetType(String))
            dt.Columns.Add("selloSAT", GetType(String))

            dr = dt.NewRow

            dr("NoCertificado") = CfdInfo.NoCertificado.Trim
            dr("Sello") = CfdInfo.Sello.Trim
            dr("NoAprobacion") = CfdInfo.ApprovalNumber
            dr("AnoAprobacion") = CfdInfo.ApprovalYear
            dr("Serie") = CfdInfo.Serie.Trim
            dr("Folio") = CfdInfo.Folio
            dr("Fecha") = CfdInfo.Fecha
            dr("CadenaOriginal") = CfdInfo.CadenaOriginal.Trim
            Dim tem As New CFDLib.Bussines.FacturaHandler

            ' Parses the stamp out of CfdInfo.CFDXML and stores it back on CfdInfo, so the
            ' caller's entity carries TimbreFiscalDigital after this call.
            CfdInfo.TimbreFiscalDigital = tem.GetTimbreFiscalDigital(CfdInfo.CFDXML)

            dr("UUID") = CfdInfo.TimbreFiscalDigital.UUID
            dr("fechaTimbrado") = CfdInfo.TimbreFiscalDigital.FechaTimbrado.ToString()
            dr("noCertificadoSAT") = CfdInfo.TimbreFiscalDigital.noCertificadoSAT
            dr("selloCFD") = CfdInfo.TimbreFiscalDigital.selloCFD
            dr("selloSAT") = CfdInfo.TimbreFiscalDigital.selloSAT
            dt.Rows.Add(dr)

            ds.Tables.Add(dt)

            ' These computed columns exist only in this DataSet, not in the database, and
            ' placeholders can reference them like any other column.
            ds.Tables("ResumenDetalle").Columns.Add("NumberRecord", GetType(Integer))
            ds.Tables("ResumenDetalle").Columns.Add("NumberProduct", GetType(Integer))
            ds.Tables("ResumenDetalle").Columns.Add("Base16", GetType(Integer))
            ds.Tables("ResumenDetalle").Columns.Add("ImporteConLetra", GetType(String))
            ds.Tables("Detalle").Columns.Add("_NumberProduct", GetType(Integer))

            ds.Tables("ResumenDetalle").Rows(0).Item("NumberRecord") = 0
            ds.Tables("ResumenDetalle").Rows(0).Item("NumberProduct") = 0
            ' ImporteConLetra is the NumeroALetra text for the Total column. A DBNull or
            ' non-numeric Total makes CDbl throw.
            ds.Tables("ResumenDetalle").Rows(0).Item("ImporteConLetra") =
                CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(CDbl(ds.Tables("ResumenDetalle").Rows(0).Item("Total")))

            If ds.Tables("Detalle") IsNot Nothing Then
                ' Only lines with a non-empty Cantidad are counted. _NumberProduct keeps the row's
                ' 1-based position, so the numbering can skip. For example, Cantidad 2, empty, 5
                ' gives _NumberProduct 1, DBNull, 3, NumberRecord 2 and NumberProduct 7.
                For i = 0 To ds.Tables("Detalle").Rows.Count - 1
                    If ds.Tables("Detalle").Rows(i).Item("Cantidad").ToString() <> "" Then

                        ds.Tables("Detalle").Rows(i).Item("_NumberProduct") = i + 1
                        ds.Tables("ResumenDetalle").Rows(0).Item("NumberRecord") += 1
                        ds.Tables("ResumenDetalle").Rows(0).Item("NumberProduct") += ds.Tables("Detalle").Rows(i).Item("Cantidad")

                    End If
                Next
            End If

            ' With NumberRecord 2 this stores 16 + 7*2 + 8 = 38; with no counted lines it stores
            ' 24.
            ds.Tables("ResumenDetalle").Rows(0).Item("Base16") =
                16 + (7 * ds.Tables("ResumenDetalle").Rows(0).Item("NumberRecord")) + 8

            ' Holds one row per distinct Concepto and Descripcion pair, in first-seen order.
            ' _NumberProduct numbers the pairs 1, 2 and so on, and NumberRecord counts how many
            ' Detalle lines share each pair. The table is filled only when Detalle has rows and a
            ' Concepto column; otherwise it is added empty.
            dt = New DataTable("FieldListaObjetos")
            dt.Columns.Add("_NumberProduct", GetType(Integer))
            dt.Columns.Add("NumberRecord", GetType(Integer))
            dt.Columns.Add("Concepto", GetType(String))
            dt.Columns.Add("ClaveSAT", GetType(String))
            dt.Columns.Add("Descripcion", GetType(String))

            j = 1
            ' (concepto, descripción y clave sat unicos)
            If ds.Tables("Detalle") IsNot Nothing AndAlso ds.Tables("Detalle").Rows.Count > 0 AndAlso
                    ds.Tables("Detalle").Columns.Contains("Concepto") Then
                For k = 0 To ds.Tables("Detalle").Rows.Count - 1

                    Dim Concepto_ As String = ds.Tables("Detalle").Rows(k).Item("Concepto").ToString.Trim
                    Dim Descripcion_ As String = ds.Tables("Detalle").Rows(k).Item("Descripcion").ToString.Trim
                    Dim CFiltro As String =
                        String.Format("{0} and {1}",
                                      String.Format("{0} Like '{1}'", "Concepto", Concepto_),
                                      String.Format("{0} Like '{1}'", "Descripcion", Descripcion_))

                    drs = dt.Select(CFiltro, String.Empty, DataViewRowState.CurrentRows)

                    If drs IsNot Nothing AndAlso drs.Length > 0 Then
                        drs(0).Item("NumberRecord") += 1
                    Else
                        dr = dt.NewRow
                        dr("_NumberProduct") = j
                        dr("NumberRecord") = 1
                        dr("Concepto") = Concepto_
                        dr("ClaveSAT") = ds.Tables("Detalle").Rows(k).Item("ClaveSAT").ToString.Trim
                        dr("Descripcion") = ds.Tables("Detalle").Rows(k).Item("Descripcion").ToString.Trim
                        dt.Rows.Add(dr)
                        j = j + 1
                    End If

                Next
            End If

            ds.Tables.Add(dt)

            ' Conceptos takes Detalle's schema, including _NumberProduct, and holds one row per
            ' distinct Clave. A repeated Clave adds its Double columns into the first row, with
            ' DBNull treated as 0, and the first row keeps its other values. For example, two
            ' lines with Clave A and Importe 10 and 15 become one line with Importe 25.
            dt = ds.Tables("Detalle").Clone
            dt.TableName = "Conceptos"

            For ii = 0 To ds.Tables("Detalle").Rows.Count - 1

                'Iteramos para cada field
                StrValueString = ds.Tables("Detalle").Rows(ii).Item("Clave").ToString.Trim
                drs = dt.Select(
                    String.Format("{0} Like '{1}'", "Clave", StrValueString), String.Empty,
                    DataViewRowState.CurrentRows)

                If drs IsNot Nothing AndAlso drs.Length > 0 Then

                    dr = drs(0)

                    For Each col In dt.Columns
                        If GetType(Double).Equals(col.DataType) Then
                            ' PrecioUnitario is excluded from the sum, so the merged row keeps the
                            ' first line's price.
                            If col.ColumnName.Trim.ToUpper <> "PrecioUnitario".Trim.ToUpper Then
                                dr(col.ColumnName) =
                                    IIf(IsDBNull(dr(col.ColumnName)), 0, dr(col.ColumnName)) +
                                    IIf(IsDBNull(ds.Tables("Detalle").Rows(ii).Item(col.ColumnName)),
                                        0, ds.Tables("Detalle").Rows(ii).Item(col.ColumnName))
                            End If
                        End If
                    Next

                Else

                    'agregamos un nuevo
                    dr = dt.NewRow

                    For Each col0 In dt.Columns
                        dr(col0.ColumnName) = ds.Tables("Detalle").Rows(ii).Item(col0.ColumnName)
                    Next
                    dt.Rows.Add(dr)

                End If

            Next

            'Corremos en orden el arreglo
            For q = 1 To dt.Rows.Count
                ' Renumbers the merged rows 1 to n in insertion order, replacing the positions
                ' copied from Detalle.
                dt.Rows(q - 1)("_NumberProduct") = q
            Next

            ds.Tables.Add(dt)

            dt = New DataTable("Codigos")
            dt.Columns.Add("_NumberProduct", GetType(Integer))
            dt.Columns.Add("NumberRecord", GetType(Integer))
            dt.Columns.Add("Codigo", GetType(String))

            ' The code column is Codigo, or Codigo_barras when the license code is ACGL. If
            ' Conceptos lacks the chosen column, Codigos stays empty.
            StrValueString = "Codigo"

            'Si es ACGL
            If [GLOBAL].CONFIG.LicenseCode = "ACGL" Then
                StrValueString = "Codigo_barras"
            End If

            k = 1

            If ds.Tables("Conceptos") IsNot Nothing AndAlso ds.Tables("Conceptos").Rows.Count > 0 AndAlso
                    ds.Tables("Conceptos").Columns.Contains(StrValueString) Then

                ' Counts distinct codes across the merged concepts. Two concepts with code X and
                ' one with code Y give rows X (NumberRecord 2) and Y (NumberRecord 1), numbered 1
                ' and 2.
                For i = 0 To ds.Tables("Conceptos").Rows.Count - 1
                    Detalle = ds.Tables("Conceptos").Rows(i).Item(StrValueString).ToString.Trim

                    drs2 = dt.Select(
                        String.Format("Codigo Like '{0}' ", Detalle),
                        String.Empty, DataViewRowState.CurrentRows)

                    If drs2 IsNot Nothing AndAlso drs2.Length > 0 Then
                        drs2(0).Item("NumberRecord") += 1
                    Else
                        'agregamos un nuevo
                        dr = dt.NewRow

                        dr("_NumberProduct") = k
                        dr("NumberRecord") = 1
                        dr("Codigo") = Detalle

                        dt.Rows.Add(dr)
                        k += 1

                    End If

                Next
            End If

            ds.Tables.Add(dt)

            ' When an addenda book is configured and a linked document is found, the addenda's own
            ' header and lines take over. FieldListaObjetos and Codigos are cleared and refilled,
            ' and Conceptos is rebuilt. Otherwise eFact_Addendas and DetalleAddenda never exist
            ' and the invoice-based tables stay as built.
            If AddendaInfo.AddendaBookId > 0 Then

                ' OperacionInfo.Id and BookId are read without a Nothing check, so this branch
                ' also needs an operation.
                Dim AddendaDocumentId As Integer = New CLS_AddendaBAL().GetAddendaDocumentId(AddendaInfo.AddendaBookId, OperacionInfo.Id, OperacionInfo.BookId)

                If AddendaDocumentId > 0 Then

                    DocRef = Maestra.GetHeaderTableName(AddendaInfo.AddendaBookId)
                    dt = SqlHelper.ExecuteDatatable(
                        String.Format("Select * From {0} Where {1} = '{2}'", DocRef, "DocumentoId", AddendaDocumentId),
                        Me.ConnectionString)
                    dt.TableName = "eFact_Addendas"
                    ds.Tables.Add(dt)

                    DocRef = Maestra.GetDetailTableName(AddendaInfo.AddendaBookId)
                    dt = SqlHelper.ExecuteDatatable(
                        String.Format("Select * From {0} Where {1} = '{2}'", DocRef, "DocumentoId", AddendaDocumentId),
                        Me.ConnectionString)
                    dt.TableName = "DetalleAddenda"
                    ds.Tables.Add(dt)

                    ' These are the same counters as on ResumenDetalle, placed on the addenda
                    ' header, and Rows(0) assumes the header query returned a row. NumberRecord
                    ' counts every DetalleAddenda line; NumberProduct sums cantidad only when that
                    ' column exists.
                    ds.Tables("eFact_Addendas").Columns.Add("NumberRecord", GetType(Integer))
                    ds.Tables("eFact_Addendas").Columns.Add("NumberProduct", GetType(Integer))
                    ds.Tables("eFact_Addendas").Columns.Add("ImporteConLetra", GetType(String))
                    ds.Tables("DetalleAddenda").Columns.Add("_NumberProduct", GetType(Integer))

                    ds.Tables("eFact_Addendas").Rows(0).Item("NumberRecord") = 0
                    ds.Tables("eFact_Addendas").Rows(0).Item("NumberProduct") = 0
                    ' ImporteConLetra here is still computed from ResumenDetalle's Total, not from
                    ' an addenda column.
                    ds.Tables("eFact_Addendas").Rows(0).Item("ImporteConLetra") =
                        CoreFoundation.eBook.BusinessLayer.Functions.NumeroALetra(CDbl(ds.Tables("ResumenDetalle").Rows(0).Item("Total")))

                    If ds.Tables("DetalleAddenda") IsNot Nothing Then
                        For i = 0 To ds.Tables("DetalleAddenda").Rows.Count - 1
                            ds.Tables("DetalleAddenda").Rows(i).Item("_NumberProduct") = i + 1
                            ds.Tables("eFact_Addendas").Rows(0).Item("NumberRecord") += 1
                            If ds.Tables("DetalleAddenda").Columns.Contains("cantidad") Then
                                ds.Tables("eFact_Addendas").Rows(0).Item("NumberProduct") += ds.Tables("DetalleAddenda").Rows(i).Item("cantidad")
                            End If
                        Next
                    End If

                    j = 1
                    ' FieldListaObjetos keeps its schema but is emptied and refilled from the
                    ' concepto and descripcion pairs of DetalleAddenda. ClaveSAT is filled from
                    ' concepto here.
                    dt = ds.Tables("FieldListaObjetos")
                    dt.Clear()

                    If ds.Tables("DetalleAddenda") IsNot Nothing AndAlso ds.Tables("DetalleAddenda").Rows.Count > 0 AndAlso
                            ds.Tables("DetalleAddenda").Columns.Contains("concepto") Then
                        For k = 0 To ds.Tables("DetalleAddenda").Rows.Count - 1

                            Dim ConceptoAddenda As String = ds.Tables("DetalleAddenda").Rows(k).Item("concepto").ToString.Trim
                            Dim DescripcionAddenda As String = ds.Tables("DetalleAddenda").Rows(k).Item("descripcion").ToString.Trim
                            Dim CFiltro As String =
                                String.Format("{0} and {1}",
                                              String.Format("{0} Like '{1}'", "Concepto", ConceptoAddenda),
                                              String.Format("{0} Like '{1}'", "Descripcion", DescripcionAddenda))

                            drs = dt.Select(CFiltro, String.Empty, DataViewRowState.CurrentRows)

                            If drs IsNot Nothing AndAlso drs.Length > 0 Then
                                drs(0).Item("NumberRecord") += 1
                            Else
                                dr = dt.NewRow
                                dr("_NumberProduct") = j
                                dr("NumberRecord") = 1
                                dr("Concepto") = ConceptoAddenda
                                dr("ClaveSAT") = ds.Tables("DetalleAddenda").Rows(k).Item("concepto").ToString.Trim
                                dr("Descripcion") = ds.Tables("DetalleAddenda").Rows(k).Item("descripcion").ToString.Trim
                                dt.Rows.Add(dr)
                                j = j + 1
                            End If

                        Next
                    End If

                    ' Conceptos is always removed but re-added only when DetalleAddenda has a
                    ' clave column. Without that column ParseXmlTable finds no Conceptos table and
                    ' leaves the CONCEPTOS block unexpanded.
                    ds.Tables.Remove("Conceptos")

                    dt = ds.Tables("DetalleAddenda").Clone
                    dt.TableName = "Conceptos"

                    If ds.Tables("DetalleAddenda").Columns.Contains("clave") Then
                        For ii = 0 To ds.Tables("DetalleAddenda").Rows.Count - 1

                            'Iteramos para cada field
                            StrValueString = ds.Tables("DetalleAddenda").Rows(ii).Item("clave").ToString.Trim
                            drs = dt.Select(
                                String.Format("{0} Like '{1}'", "clave", StrValueString), String.Empty,
                                DataViewRowState.CurrentRows)

                            If drs IsNot Nothing AndAlso drs.Length > 0 Then

                                dr = drs(0)

                                For Each col In dt.Columns
                                    If GetType(Double).Equals(col.DataType) Then
                                        If col.ColumnName.Trim.ToUpper <> "precioUnitario".Trim.ToUpper Then
                                            dr(col.ColumnName) =
                                                IIf(IsDBNull(dr(col.ColumnName)), 0, dr(col.ColumnName)) +
                                                IIf(IsDBNull(ds.Tables("DetalleAddenda").Rows(ii).Item(col.ColumnName)),
                                                    0, ds.Tables("DetalleAddenda").Rows(ii).Item(col.ColumnName))
                                        End If
                                    End If
                                Next

                            Else

                                'agregamos un nuevo
                                dr = dt.NewRow

                                For Each col0 In dt.Columns
                                    dr(col0.ColumnName) = ds.Tables("DetalleAddenda").Rows(ii).Item(col0.ColumnName)
                                Next
                                dt.Rows.Add(dr)

                            End If

                        Next

                        'Corremos en orden el arreglo
                        For q = 1 To dt.Rows.Count
                            dt.Rows(q - 1)("_NumberProduct") = q
                        Next

                        ds.Tables.Add(dt)
                    End If

                    ' Holds the distinct Codigo and clave pairs from the addenda lines. It is
                    ' added to the DataSet only when DetalleAddenda has rows and a Codigo column.
                    dt = New DataTable("CodigosAddenda")
                    dt.Columns.Add("Codigo", GetType(String))
                    dt.Columns.Add("clave", GetType(String))

                    If ds.Tables("DetalleAddenda").Rows.Count > 0 AndAlso ds.Tables("DetalleAddenda").Columns.Contains("Codigo") Then
                        For Each AddendaRow As DataRow In ds.Tables("DetalleAddenda").Rows
                            Dim Codigo_ As String = AddendaRow("Codigo").ToString.Trim
                            Dim Clave_ As String = AddendaRow("clave").ToString.Trim

                            drs = dt.Select(String.Format("Codigo Like '{0}' and clave Like '{1}'", Codigo_, Clave_),
                                            String.Empty, DataViewRowState.CurrentRows)

                            If drs Is Nothing OrElse drs.Length <= 0 Then
                                dr = dt.NewRow
                                dr("Codigo") = Codigo_
                                dr("clave") = Clave_
                                dt.Rows.Add(dr)
                            End If
                        Next

                        ds.Tables.Add(dt)
                    End If

                    ' Codigos is refilled from CodigosAddenda, so NumberRecord counts the distinct
                    ' claves per code. Lines (C1,K1), (C1,K1), (C1,K2) give the pairs (C1,K1) and
                    ' (C1,K2), and so one Codigos row C1 with NumberRecord 2. Without
                    ' CodigosAddenda the table stays empty.
                    dt = ds.Tables("Codigos")
                    dt.Clear()

                    StrValueString = "Codigo"

                    k = 1

                    If ds.Tables("CodigosAddenda") IsNot Nothing AndAlso ds.Tables("CodigosAddenda").Rows.Count > 0 AndAlso
                            ds.Tables("CodigosAddenda").Columns.Contains(StrValueString) Then

                        For i = 0 To ds.Tables("CodigosAddenda").Rows.Count - 1
                            Detalle = ds.Tables("CodigosAddenda").Rows(i).Item(StrValueString).ToString.Trim

                            drs2 = dt.Select(
                                String.Format("Codigo Like '{0}' ", Detalle),
                                String.Empty, DataViewRowState.CurrentRows)

                            If drs2 IsNot Nothing AndAlso drs2.Length > 0 Then
                                drs2(0).Item("NumberRecord") += 1
                            Else
                                'agregamos un nuevo
                                dr = dt.NewRow

                                dr("_NumberProduct") = k
                                dr("NumberRecord") = 1
                                dr("Codigo") = Detalle

                                dt.Rows.Add(dr)
                                k += 1

                            End If

                        Next
                    End If

                End If

            End If

            Return ds

        Catch ex As Exception
            Throw ex
        End Try

    End Function


    ''' <summary>
    ''' Walks the node and its descendants depth-first. Any text value or attribute value that
    ''' contains both { and } is rewritten through PaserStringData, and values without both braces
    ''' are left untouched.
    ''' </summary>
    Public Sub PaserXmlChilds(ByVal Node As Xml.XmlNode, ByVal Data As DataSet)
        If Node Is Nothing Then Exit Sub

        Dim NodeValue As String = Node.Value
        Dim StringData As String

        ' Element nodes have a Nothing Value, so only text-like nodes reach the replacement here;
        ' their parent elements are reached through the recursion.
        If NodeValue IsNot Nothing Then
            If (NodeValue.Trim.Contains("{")) AndAlso (NodeValue.Trim.Contains("}")) Then
                StringData = PaserStringData(NodeValue, Data)
                Node.Value = StringData
            End If
        End If

        If Not Node.Attributes Is Nothing Then
            For Each ItemAttributes As Xml.XmlAttribute In Node.Attributes
                NodeValue = ItemAttributes.Value
                If NodeValue IsNot Nothing Then
                    If (NodeValue.Trim.Contains("{")) AndAlso (NodeValue.Trim.Contains("}")) Then
                        StringData = PaserStringData(NodeValue, Data)
                        ItemAttributes.Value = StringData
                    End If
                End If
            Next
        End If

        Dim ChildNodeList As Xml.XmlNodeList
        ChildNodeList = Node.ChildNodes
        If Not ChildNodeList Is Nothing AndAlso ChildNodeList.Count > 0 Then
            For Each ItemNode As Xml.XmlNode In ChildNodeList
                ' The name test ignores case but compares the whole qualified name, so a prefixed
                ' element such as x:DETALLE is still descended into.
                If ItemNode.Name.ToUpper <> "DETALLE" AndAlso ItemNode.Name.ToUpper <> "CODIGOS" AndAlso
                        ItemNode.Name.ToUpper <> "TOTALES" AndAlso ItemNode.Name.ToUpper <> "CONCEPTOS" AndAlso
                        ItemNode.Name.ToUpper <> "PARRAFOS" Then
                    PaserXmlChilds(ItemNode, Data)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Expands a repeated block. The first element named NodeName anywhere in the document (XPath
    ''' //, case-sensitive) serves as the template, and its first child is cloned once per table
    ''' row. Placeholders in each clone read Rows(0), so the table is cut down to the current row
    ''' while that clone is filled.
    ''' </summary>
    Public Sub ParseXmlTable(ByVal Node As Xml.XmlNode,
                             ByVal Data As DataSet,
                             ByVal NodeName As String,
                             ByVal TableName As String)
        Dim vNode As Xml.XmlNode
        If Data.Tables.Contains(TableName) AndAlso Data.Tables(TableName) IsNot Nothing Then
            vNode = Node.SelectSingleNode(String.Format("//{0}", NodeName))
            If Not vNode Is Nothing Then
                Dim vNewNode As Xml.XmlNode = vNode.Clone
                Dim vWorkNode As Xml.XmlNode = vNode.ParentNode
                Dim vCopyTable As DataTable = Data.Tables(TableName)
                Dim vFillRows As DataTable
                ' For the table named fieldsdetalle, only rows whose Documento equals the literal
                ' in the filter are repeated. CopyToDataTable throws when no row matches.
                If TableName.ToLower.Trim = "fieldsdetalle" Then
                    vFillRows = vCopyTable.Copy.Select(String.Format("Documento = {0}{1}", "", "601.02")).CopyToDataTable
                Else
                    vFillRows = vCopyTable.Copy
                End If
                Dim vUsedRow As Xml.XmlNode
                For Each vRow As DataRow In vFillRows.Rows
                    ' Clearing the table and importing this single row is what makes {Table.Field}
                    ' placeholders, which always read Rows(0), resolve to this row.
                    Data.Tables(TableName).Rows.Clear()
                    Data.Tables(TableName).ImportRow(vRow)
                    ' Only the block's first child is repeated, and any further children of the
                    ' block element go away with it. Each copy is inserted in front of the block,
                    ' so the copies end up in table order.
                    vUsedRow = vNewNode.FirstChild.Clone
                    PaserXmlChilds(vUsedRow, Data)
                    vWorkNode.InsertBefore(vUsedRow, vNode)
                Next
                ' The block element itself is removed, leaving only the filled copies, and every
                ' row is restored so later lookups see the full table. An empty table removes the
                ' block and inserts nothing.
                vWorkNode.RemoveChild(vNode)
                Data.Tables(TableName).Rows.Clear()
                For Each vRow As DataRow In vFillRows.Rows
                    Data.Tables(TableName).ImportRow(vRow)
                Next
            End If
        End If
    End Sub


    ''' <summary>
    ''' Finds each {...} placeholder from left to right and replaces it, wherever it occurs, with a
    ''' value from Rows(0) of the named table. The inner text is Table.Field. When it contains
    ''' SolOp: or SolDa., the field name ends where SolOp: starts, and a format expression is taken
    ''' from one character past that index up to SolDa.
    ''' </summary>
    Public Function PaserStringData(ByVal ValueString As String, ByVal Data As DataSet) As String
        Dim Fields As New List(Of FieldValue)
        Dim Index As Integer = 0
        Dim TableToMap As String = String.Empty
        Try
            Dim LenFmt As Integer = 0
            Dim FieldToMap As String = String.Empty
            Dim FormatExpression As String = String.Empty

            Dim TempValueString As String = ValueString

            While TempValueString.Length > 0
                Dim FieldValue As New FieldValue
                Dim IniIndex As Integer = TempValueString.IndexOf("{")
                Dim EndIndex As Integer = TempValueString.IndexOf("}")
                ' Index is the 1-based position of Sust in the text still to be scanned, or of Fmt
                ' when Sust is absent, and 0 when neither occurs. Only a positive Index lets the
                ' division in Finally apply.
                Index = InStr(TempValueString, "Sust", CompareMethod.Binary)
                If Index <= 0 Then
                    Index = InStr(TempValueString, "Fmt", CompareMethod.Binary)
                End If
                ' A closing brace at position 0, or a missing brace, ends the scan. Otherwise
                ' scanning resumes after the first }, so each pass consumes one placeholder.
                If IniIndex >= 0 AndAlso EndIndex > 0 Then
                    Dim ValueFieldString As String = TempValueString.Substring(IniIndex + 1, EndIndex - (IniIndex + 1))
                    LenFmt = ValueFieldString.IndexOf("SolOp:")
                    Dim BoIndexTmp As Integer = ValueFieldString.IndexOf("SolDa.")
                    FormatExpression = String.Empty
                    Try
                        TableToMap = ValueFieldString.Substring(0, (ValueFieldString.IndexOf("."))).Trim
                        If LenFmt < 0 AndAlso BoIndexTmp < 0 Then
                            FieldToMap = ValueFieldString.Substring(ValueFieldString.IndexOf(".") + 1).Trim
                        Else
                            FieldToMap = ValueFieldString.Substring(ValueFieldString.IndexOf(".") + 1, (LenFmt - (ValueFieldString.IndexOf(".") + 1))).Trim
                            FormatExpression = ValueFieldString.Substring(LenFmt + 1, (BoIndexTmp - (LenFmt + 1)))
                        End If
                        FieldValue.FieldName = String.Format("{{{0}}}", ValueFieldString)
                        ' An empty format, FromBeginning or FromEnd yields the trimmed text of the
                        ' field and clears the expression, so the division below falls back to
                        ' format 2.
                        If FormatExpression = String.Empty Or FormatExpression = "FromBeginning" Or FormatExpression = "FromEnd" Then
                            FieldValue.po = Data.Tables(TableToMap).Rows(0).Item(FieldToMap).ToString.Trim
                            FieldValue.FieldType = Data.Tables(TableToMap).Rows(0).Item(FieldToMap).GetType

                            FormatExpression = String.Empty
                        Else
                            ' A format starting with @ goes to ParseMultipleStrFormatExpression.
                            ' Any other format is applied with VB Format to the raw field value,
                            ' and that result overwrites the string-based attempt on the line
                            ' before it.
                            If Mid(FormatExpression, 1, 1) = "@" Then
                                FieldValue.po = ParseMultipleStrFormatExpression(Data.Tables(TableToMap).Rows(0).Item(FieldToMap).ToString.Trim, FormatExpression)
                                FieldValue.FieldType = Data.Tables(TableToMap).Rows(0).Item(FieldToMap).GetType
                            Else
                                FieldValue.po = Format(Data.Tables(TableToMap).Rows(0).Item(FieldToMap).ToString.Trim,
                                                       FormatExpression)
                                FieldValue.po = Format(Data.Tables(TableToMap).Rows(0).Item(FieldToMap),
                                                       FormatExpression)
                                FieldValue.FieldType = Data.Tables(TableToMap).Rows(0).Item(FieldToMap).GetType
                            End If
                        End If
                    Catch
                        ' Any lookup failure, such as no dot, an unknown table or column, no row
                        ' or a bad format, leaves a visible ?==inner text==? marker in place of
                        ' the placeholder instead of aborting the whole value.
                        FieldValue.FieldName = String.Format("{{{0}}}", ValueFieldString)
                        FieldValue.po = String.Format("?=={0}==?", ValueFieldString)
                        FieldValue.FieldType = FieldValue.po.GetType

                    Finally
                        ' Runs for every placeholder. Outside Cabecera_ValesN, a numeric value of
                        ' type String or date is divided by Val of ResumenDetalle's Documento when
                        ' that value exceeds 1 and Index is positive, and the result is formatted
                        ' with GetFormatString. For example, Documento 2 and value 100 give 50,
                        ' formatted with 2. A missing ResumenDetalle row throws here, and the
                        ' whole result becomes ¡ERROR!.
                        Dim NumCopiesOf As Double = Val(Data.Tables("ResumenDetalle").Rows(0).Item("Documento").ToString)
                        If Not TableToMap = "Cabecera_ValesN" Then
                            If (FieldValue.FieldType.Name = "String" OrElse FieldValue.FieldType.Name = "DateTime" OrElse FieldValue.FieldType.Name = "Date") AndAlso
                                IsNumeric(FieldValue.po) AndAlso NumCopiesOf > 1 AndAlso Index > 0 Then

                                FieldValue.po = (CDbl(FieldValue.po) / NumCopiesOf).GetFormatString(IIf(FormatExpression = String.Empty, "2", FormatExpression))
                                Fields.Add(FieldValue)
                            Else
                                Fields.Add(FieldValue)
                            End If
                        Else
                            Fields.Add(FieldValue)
                        End If
                    End Try
                    TempValueString = TempValueString.Substring(EndIndex + 1)
                Else
                    TempValueString = String.Empty
                End If

            End While

            ' The replacement works on the original string, so a placeholder that appears twice is
            ' replaced in both places. The final result is trimmed.
            For Each FL As FieldValue In Fields
                ValueString = ValueString.Replace(FL.FieldName, FL.po)
            Next

            Return ValueString.Trim
        Catch
            ' Any failure outside the per-placeholder handling returns the literal ¡ERROR! as the
            ' whole value.
            Return "¡ERROR!"
        End Try

    End Function

#End Region

    ''' <summary>
    ''' Does nothing when the filled addenda text is blank. Otherwise the fragment is appended to
    ''' the CFD, schema locations are extended on the DOM and the document is serialized. A fixed
    ''' sequence of plain text replacements then runs on CfdInfo.CFDXML, so their order matters.
    ''' </summary>
    Public Overridable Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity, ByVal Addenda As CLS_AddendaInfo)
        Try

            If Addenda.Addenda.Trim <> String.Empty Then

                Dim xDoc As New Xml.XmlDocument
                xDoc.LoadXml(CfdInfo.CFDXML.Trim)
                Dim cfdcomp As Xml.XmlNode = xDoc.DocumentElement
                Dim nodeList As Xml.XmlNodeList
                ' For CFD versions 3.2 and 3.3 with AddendaComplemento equal to 1, the addenda
                ' goes inside the first cfdi:Complemento element. In every other case, or when no
                ' such element exists, it is appended to the document root.
                If CfdInfo.Version = "3.2" Or CfdInfo.Version = "3.3" Then
                    If Val(Addenda.AddendaComplemento) = 1 Then
                        nodeList = xDoc.GetElementsByTagName("cfdi:Complemento")
                        If Not nodeList Is Nothing Then
                            If nodeList.Count > 0 Then
                                cfdcomp = nodeList(0)
                            End If
                        End If
                    End If
                End If
                ' The fragment parses the addenda text in the context of the CFD document, so
                ' several top-level elements can be appended at once. Text that is not well-formed
                ' throws, and the error is rethrown.
                Dim xAddendas As Xml.XmlDocumentFragment = xDoc.CreateDocumentFragment

                xAddendas.InnerXml = Addenda.Addenda.Trim
                cfdcomp.AppendChild(xAddendas)

                ' Runs before serialization, so the added namespace declarations and schema
                ' locations are part of the text that the rewrites below work on.
                Me.AddAddendaSchemaLocation(xDoc, Addenda)

                Dim strXml As New System.IO.StringWriter()
                Dim xmlTextWriter As Xml.XmlWriter = New Xml.XmlTextWriter(strXml)
                xDoc.WriteTo(xmlTextWriter)

                ' The general configuration is loaded once into the shared
                ' MOD_General.gGeneralConfig and reused afterwards; every version check below
                ' depends on it.
                If MOD_General.gGeneralConfig Is Nothing Then
                    Dim config As CLS_GeneralConfigInfo = New CLS_GeneralConfigBAL().LoadGeneralConfiguracion()
                    MOD_General.gGeneralConfig = config
                End If

                ' TEXTO_CFD_01 to 03 become the Addenda: prefix. TEXTO_CFD_04 becomes the
                ' version-2 namespace URI for Cfdv2 or Cfdv20 and the version-3 URI for any other
                ' configured version.
                CfdInfo.CFDXML = strXml.ToString
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_01", "Addenda:")
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_02", "Addenda:")
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_03", "Addenda:")
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_04", CStr(IIf(MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20, "http://www.sat.gob.mx/cfd/2", "http://www.sat.gob.mx/cfd/3")))

                'agregar las Adendas de RFC
                If Addenda.Rfc = "PAC041102AG1" Then
                    ' From here each block compares Addenda.Rfc with fixed RFCs using exact,
                    ' case-sensitive equality, except the String.Compare test further down, which
                    ' ignores case. A matching block swaps placeholder tokens or namespace
                    ' declarations in the serialized text.
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_05", "TEXTO_CFD_06")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_07", "TEXTO_CFD_06")
                End If

                If Addenda.Rfc = "GME940118CA6" Or Addenda.Rfc = "GME940118CA6" Or Addenda.Rfc = "GME940118CA6" Or Addenda.Rfc = "EDS9701146X2" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:cfdi=""http://www.sat.gob.mx/cfd/2""",
                                    "xmlns:gm=""http://www.gministro.com/addenda-gm.xsd""")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_08",
                                    "xmlns:gm=""http://www.gministro.com/addenda-gm.xsd""")
                End If

                If String.Compare(Addenda.Rfc, "DUKE910919F1A", True) = 0 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("Sello=""""", String.Empty)
                End If

                If Addenda.Rfc = "TEM0006238E4" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xmlns = ""http://www.autosolar.mx/add-ctrol""", "")
                End If

                If Addenda.Rfc = "ECC880314QJ4" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "TEXTO_CFD_09",
                        "xmlns=" + " " + "http://www.sat.gob.mx/addenda" +
                        " " + "xsi:schemaLocation=""http://www.sat.gob.mx/cfd/3")
                End If

                If Addenda.Rfc = "PEJ030211JX3" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xmlns:cfdi="""" xmlns:Addenda=""http://www.sat.gob.mx/addenda""",
                        "xmlns=" + " " + "http://www.sat.gob.mx/addenda" +
                        " " + "xsi:schemaLocation=""http://www.sat.gob.mx/cfd/3")
                End If

                If Addenda.Rfc = "RFC_ADDENDA_01" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_10", "Addenda:")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_04", CStr(IIf(MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20, "http://www.sat.gob.mx/cfd/2", "http://www.sat.gob.mx/cfd/3")))
                End If

                If Addenda.Rfc = "ELE700609VW0" OrElse Addenda.Rfc = "CPU900131AA4" OrElse
                        Addenda.Rfc = "GUM940429B31" OrElse Addenda.Rfc = "PME960306646" OrElse
                        Addenda.Rfc = "RFC_ADDENDA_02" OrElse Addenda.Rfc = "RFC_ADDENDA_03" Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xmlns:Addenda=""http://www.sat.gob.mx/Addenda/ci""",
                        "xmlns:ci=""http://www.sat.gob.mx/Addenda/ci""")

                End If

                If Addenda.Rfc = "GCM990210LQ3" Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xmlns:cfdi=""http://www.sat.gob.mx/cfd"",",
                        "xmlns:GCM=""http://www.sat.gob.mx/cfd"",")

                End If

                If Addenda.Rfc = "HME920324G10" Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xmlns:cfdi=""http://www.sat.gob.mx/cfd/3""",
                        "xsi:schemaLocation=""http://www.sat.gob.mx/cfd/3""")

                End If

                If Addenda.Rfc = "RFC_ADDENDA_04" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_11", "TEXTO_CFD_12")
                End If

                If Addenda.Rfc = "RFC_ADDENDA_05" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_13", "TEXTO_CFD_14")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_15", "TEXTO_CFD_16")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_17", "TEXTO_CFD_18")
                End If

                ' For Cfdv2, Cfdv20 and Cfdv30 the text is rewritten toward the version-2 form.
                ' This runs after the TEXTO_CFD_04 step, so with Cfdv30 that token first becomes
                ' the version-3 URI and is then turned into the version-2 URI here.
                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "http://www.sat.gob.mx/cfd/3", "http://www.sat.gob.mx/cfd/2")
                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 Then
                    ' For those configured versions, drops the xsi prefix from every
                    ' schemaLocation attribute, including the one extended by
                    ' AddAddendaSchemaLocation.
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "xsi:schemaLocation=",
                        "schemaLocation=")
                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                    "Configuracion/ConfiguracionFacturaMotor/",
                    "Configuracion/Configuracion/")
                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_19", "TEXTO_CFD_20")
                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_21", "TEXTO_CFD_22")
                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 AndAlso
                    Addenda.Rfc = "ECC880314QJ4" Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(
                        "http://www.sindoctorplus.com/Files/Catalogos/AddendasFiscales/AddendaECC880314QJ4.xsd",
                        "http://www.sindoctorplus.com/Files/Catalogos/AddendasFiscales/AddendaECC880314QJ4%20CFDI.xsd")

                End If

                If MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv2 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv20 OrElse MOD_General.gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Cfdv30 AndAlso
                    Addenda.Rfc = "ECC880314QJ4" Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("TEXTO_CFD_21", "TEXTO_CFD_22")

                End If

            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' For specific receptor RFCs, appends a namespace and schema-file pair to the root's
    ''' xsi:schemaLocation and declares the matching xmlns prefix on the root, inserted just before
    ''' that attribute. Matching trims Rfc but is case-sensitive. The branches that append need the
    ''' document to carry xsi:schemaLocation, because they write to that attribute's Value.
    ''' </summary>
    Private Sub AddAddendaSchemaLocation(ByVal xDoc As Xml.XmlDocument, ByVal AddendaInfo As CLS_AddendaInfo)

        Dim SchemaLocation As Xml.XmlAttribute = New CLS_Xml().GetDocumentAttribute(xDoc, "xsi:schemaLocation")

        If AddendaInfo.Rfc.Trim = "PAC041102AG1" Then
            ' &= adds a space-separated namespace and location pair after the existing value,
            ' keeping the pairs already listed.
            SchemaLocation.Value &= " http://addenda01.example/ns http://addenda01.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add01")
            xAttribute.Value = "http://addenda01.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "GME940118CA6" Or AddendaInfo.Rfc.Trim = "GME940118CA6" Or AddendaInfo.Rfc.Trim = "GME940118CA6" Or AddendaInfo.Rfc.Trim = "EDS9701146X2" Then
            SchemaLocation.Value &= " http://addenda02.example/ns http://addenda02.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add02")
            xAttribute.Value = "http://addenda02.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_06" Then
            SchemaLocation.Value &= " http://addenda03.example/ns http://addenda03.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add03")
            xAttribute.Value = "http://addenda03.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_07" Then
            ' These two RFCs get only the namespace declaration; the schemaLocation value is left
            ' as it was.
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add04")
            xAttribute.Value = "http://addenda04.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_08" Then
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add05")
            xAttribute.Value = "http://addenda04.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_01" Then
            SchemaLocation.Value &= " http://addenda06.example/ns http://addenda06.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add06")
            xAttribute.Value = "http://addenda06.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_09" Then
            SchemaLocation.Value &= " http://addenda07.example/ns http://addenda07.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add07")
            xAttribute.Value = "http://addenda07.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

        If AddendaInfo.Rfc.Trim = "RFC_ADDENDA_04" Then
            SchemaLocation.Value &= " http://addenda08.example/ns http://addenda08.example/ns.xsd"
            Dim xAttribute As Xml.XmlNode = xDoc.CreateAttribute("xmlns:add08")
            xAttribute.Value = "http://addenda08.example/ns"
            xDoc.DocumentElement.Attributes.InsertBefore(xAttribute, SchemaLocation)
        End If

    End Sub

    Private Function ParseMultipleStrFormatExpression(ByVal InputString As String, ByVal FormatExpression As String) As String

        Dim oResult As String = String.Empty

        Try
            Dim ItemFunction As Object() = FormatExpression.Split(","c)
            Dim Func As String = Mid(CStr(ItemFunction(0)), 2).ToUpper

            Select Case Func
                Case "MID"
                    oResult = Mid(InputString, CInt(ItemFunction(1)), CInt(ItemFunction(2)))
                Case "PADRIGHT"
                    oResult = InputString.PadRight(CInt(ItemFunction(1)), CChar(ItemFunction(2).ToString.Replace("'", String.Empty)))
                Case "PADLEFT"
                    oResult = InputString.PadLeft(CInt(ItemFunction(1)), CChar(ItemFunction(2).ToString.Replace("'", String.Empty)))
                Case Else
                    oResult = InputString
            End Select

        Catch ex As Exception
            oResult = "¡ERROR!"
        End Try

        Return oResult

    End Function

    ''' <summary>
    ''' Builds the nine header fields (SectionType E) of the addenda template. They sit 20 units
    ''' apart on Coord_Y from 20 to 140 and then at 200 and 220, and TabIndex rises by 5, except
    ''' that PlazoCredito and rfcReceptor share 35. Only the first four fields are mandatory. Errors
    ''' are logged and rethrown with a prefixed message.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try

            Dim Col As New CLS_Template_Field_Collection
            Dim Fld As New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 20
            Fld.Description = "Comprobantes CFDI"
            Fld.Documentation = "Comprobante"
            Fld.FieldName = "RFC"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = True
            Fld.Length = 20
            Fld.Letter = String.Empty
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 5
            Fld.Width = 150

            ' Only RFC (1) and RFCEmisor (2) set BaseField; the other fields leave it at its
            ' default.
            Fld.BaseField = 1

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 40
            Fld.Description = "RFC Emisor"
            Fld.Documentation = "RFC Del Emisor"
            Fld.FieldName = "RFCEmisor"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = True
            Fld.Length = 60
            Fld.Letter = String.Empty
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 10
            Fld.Width = 500

            Fld.BaseField = 2

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 60
            Fld.Description = "Serie y folio del Documento"
            Fld.Documentation = "Folio con Serie del CFDI"
            Fld.FieldName = "SerieFolioDocto"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = True
            Fld.Length = 50
            Fld.Letter = String.Empty
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 15
            Fld.Width = 112

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 80
            Fld.Description = "XML del Documento"
            Fld.Documentation = "Archivo XML del Documento"
            ' GetPdfIn64Base reads the attachment stored under this PDF field name.
            ' VerifyClientHelpInFieldAddenda and VerifyHelpInFieldAddendaType look up the RFC and
            ' Cliente fields by name, so renaming any of these fields breaks those lookups.
            Fld.FieldName = "PDF"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = True
            Fld.Length = 1000
            Fld.Letter = String.Empty
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 20
            Fld.Width = 500

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 100
            Fld.Description = "Cliente"
            Fld.Documentation = "Clave del Cliente"
            Fld.FieldName = "Cliente"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = False
            Fld.Length = 50
            Fld.Letter = "(*)"
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 25

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 120
            Fld.DefaultValue = "0"
            Fld.Description = "Razon Social"
            Fld.Documentation = "Razon Social"
            Fld.FieldName = "RazonSocial"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = False
            Fld.Length = 50
            Fld.Letter = "(*)"
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 30

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 140
            Fld.DefaultValue = "0"
            Fld.Description = "Plazo de Credito"
            Fld.Documentation = "Plazo de Credito"
            Fld.FieldName = "PlazoCredito"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = False
            Fld.Length = 50
            Fld.Letter = "(dia)"
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 35

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 200
            Fld.DefaultValue = "0"
            Fld.Description = "RFC"
            Fld.Documentation = "RFC"
            Fld.FieldName = "rfcReceptor"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = False
            Fld.Length = 50
            Fld.Letter = "(*)"
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 35
            Fld.Width = 50

            Col.Add(Fld)

            Fld = New CLS_Template_Fields

            Fld.Coord_X = 0
            Fld.Coord_Y = 220
            Fld.DefaultValue = "0"
            Fld.Description = "Tipo de Documento"
            Fld.Documentation = "Tipo de Documento del Receptor"
            Fld.FieldName = "Documentos"
            Fld.FieldType = "TEXTO"
            Fld.isMandatory = False
            Fld.Length = 50
            Fld.Letter = "(*)"
            Fld.Read_Only = False
            Fld.SectionType = "E"c
            Fld.TabIndex = 40
            Fld.Width = 50

            Col.Add(Fld)

            Return Col

        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un problema al estructurar los campos de la plantilla, {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Packages the catalog definition for AssemblyName. It combines book info that starts at folio
    ''' 1 and records the current global user with a template whose fields come from
    ''' GetFieldCollectionStructure.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try

            Dim BookStructure As CLS_BookStructure
            Dim Info As New CLS_BookInfo
            Dim Template As New CoreFoundation.eBook.BusinessLayer.CLS_Template

            Dim Version As String = "4.3.0.2"

            Info.ActualFolio = 1
            Info.InitialFolio = 1
            Info.LastUser = [GLOBAL].gUsuario.Login
            Info.Name = "eFact_Addendas"
            Info.Description = "eFact - Catálogo de Addendas"
            Info.Status = CLS_BookInfo.eStatus.Normal

            Template.Description = "eFact_Addendas"
            Template.Fields = CLS_AddendaBAL.GetFieldCollectionStructure()
            Template.Version = "4.2.0.6"

            BookStructure = New CLS_BookStructure(AssemblyName, Info, Version, Template)

            Return BookStructure

        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un problema al estructurar los campos de la plantilla, {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Attaches the addenda-type help to the header field Cliente of the addenda template and saves
    ''' that field. Without such a field nothing is changed.
    ''' </summary>
    Public Sub VerifyHelpInFieldAddendaType()

        ' These two lookups run before the Try, so their exceptions reach the caller directly; the
        ' Catch only rethrows in any case.
        Dim HelpId As Integer = CLS_AddendaTypeBAL.GetAddendaTypeHelpConfiguration()
        Dim DocInfo As CLS_BookInfo = New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("eFact_Addendas")
        Dim Fields As New CLS_Template_Fields
        Try
            With Fields
                .FieldName = "Cliente"
                .SectionType = "E"c
                .TemplateId = DocInfo.TemplateId
            End With
            Dim ColFields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(Fields)
            If ColFields IsNot Nothing AndAlso ColFields.Count > 0 Then
                Fields = ColFields(0)

                Fields.HelpId = HelpId
                Fields.Save()

            End If
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when GetAddendaNode finds an addenda element among the root's children.
    ''' Malformed or empty XML throws, and the message is wrapped twice, once by GetAddendaNode and
    ''' once here.
    ''' </summary>
    Public Function CFDXMLAlreadyHasAddenda(ByVal CFDXML As String) As Boolean
        Try
            Dim NId As Xml.XmlNode = Me.GetAddendaNode(CFDXML)
            Return Not NId Is Nothing
        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un error al validar si el cfd tiene addenda, {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Parses a copy of the text in which every :Addenda becomes :AddendaTemp. It returns the first
    ''' direct child of the root whose qualified name contains Addenda: and that has child nodes.
    ''' The returned node belongs to that reparsed document, not to any document the caller holds,
    ''' and Nothing is returned when no child matches.
    ''' </summary>
    Public Function GetAddendaNode(ByVal CFDXML As String) As Xml.XmlNode
        Dim NAddenda As Xml.XmlNode = Nothing
        Try

            If Not String.IsNullOrEmpty(CFDXML) Then
                Dim _CFDXML As String = CFDXML.Replace(":Addenda", ":AddendaTemp")

                Dim xDoc As New Xml.XmlDocument
                Try
                    xDoc.LoadXml(_CFDXML)
                Catch ex As Exception
                    ' Malformed XML is reported with a fixed message, and the parser's detail is
                    ' dropped.
                    Throw New Exception("El documento seleccionado tiene la estructura del CFDI incorrecta")
                End Try

                If Not xDoc Is Nothing AndAlso Not xDoc.DocumentElement Is Nothing Then
                    Dim xRoot As Xml.XmlElement = xDoc.DocumentElement
                    If xRoot IsNot Nothing AndAlso xRoot.ChildNodes IsNot Nothing AndAlso xRoot.ChildNodes.Count > 0 Then
                        For Each IAddenda As Xml.XmlNode In xRoot.ChildNodes
                            If InStr(IAddenda.Name, "Addenda:", CompareMethod.Binary) > 0 AndAlso IAddenda.HasChildNodes Then
                                NAddenda = IAddenda
                                Exit For
                            End If
                        Next
                    Else
                        ' A root without children is treated as an invalid document rather than as
                        ' one without an addenda.
                        Throw New Exception("El documento seleccionado no es valido.")
                    End If
                End If
            Else
                Throw New Exception("El Documento no es valido.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un error al obtener el nodo addenda del cfd,{0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
        Return NAddenda
    End Function

    ''' <summary>
    ''' Removes the node found by GetAddendaNode and writes the serialized document back into
    ''' CFDXML. Returns True after a removal; when no addenda is found, the function ends without a
    ''' Return and yields False. A Nothing comprobante or an empty CFDXML throws.
    ''' </summary>
    Public Function RemoveAddendaNode(ByVal ComprobanteInfo As CLS_ComprobanteInfo) As Boolean
        Try
            If Not ComprobanteInfo Is Nothing AndAlso Not String.IsNullOrEmpty(ComprobanteInfo.CFDXML) Then
                Dim NAddenda As Xml.XmlNode = Me.GetAddendaNode(ComprobanteInfo.CFDXML)
                If NAddenda IsNot Nothing Then
                    Dim NComprobante As Xml.XmlNode = NAddenda.ParentNode
                    ' The owner document is the one GetAddendaNode built, so the removal changes
                    ' only that parsed copy until it is serialized below.
                    Dim xDoc As Xml.XmlDocument = NComprobante.OwnerDocument
                    NComprobante.RemoveChild(NAddenda)
                    Dim s As New System.IO.StringWriter
                    Dim x As Xml.XmlTextWriter = New Xml.XmlTextWriter(s)
                    xDoc.WriteTo(x)
                    ComprobanteInfo.CFDXML = s.ToString
                    Return True
                End If
            Else
                Throw New Exception("La factura o el Documento no existe.")
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Ocurrió un problema al eliminar la addenda, {0}", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function

#End Region

End Class
End Namespace
