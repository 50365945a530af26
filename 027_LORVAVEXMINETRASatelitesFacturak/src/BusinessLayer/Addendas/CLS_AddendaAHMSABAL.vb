' Turns a stored addenda XML template into the finished addenda and splices it into the invoice
' XML. ParseAddendaXml fetches the invoice data as a DataSet through CLS_AddendaBAL and derives a
' Pedidos table of distinct order numbers from Conceptos. It fills the "{$...}" placeholders
' across the whole template with PaserXmlChilds, then has ParseXmlPedidos repeat the Pedidos block
' once per order with only that order's line items. It stores the result back in
' AddendaInfo.Addenda, which MergeCfdAndAddenda later reads, so the parse must run first.
' GetBookStructure and GetFieldCollectionStructure describe the capture fields shown for this
' addenda.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports System.Xml

Namespace BusinessLayer.Addendas
''' <summary>
''' Builds the DRALANIX addenda: defines its capture fields, fills its XML template from the invoice
''' data with one block per purchase order, and appends it to the invoice XML.
''' </summary>
Public Class CLS_AddendaAHMSABAL
    ''' <summary>
    ''' GetBookStructure repeats this literal instead of reading the constant, so a change here has
    ''' to be made there too.
    ''' </summary>
    Public Const BookName As String = "eFact_AddendaDRALANIX"
    Public Const AddendaTypeCode As String = "DRALANIX"

#Region "Parse Addenda"

    ''' <summary>
    ''' Overwrites AddendaInfo.Addenda with the filled XML text, so the placeholders it held are
    ''' gone after one call and a second call has nothing left to replace.
    ''' </summary>
    Public Sub ParseAddendaXml(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                               ByVal OperacionInfo As CLS_OperacionInfo,
                               ByVal AddendaInfo As CLS_AddendaInfo)
        Try

            Dim oXml As New XmlDocument
            Dim oAddendaBal As New CLS_AddendaBAL
            Dim oData As DataSet = oAddendaBal.GetDataForAddenda(CfdInfo,
                                               OperacionInfo,
                                               AddendaInfo)

            ' Pedidos is added before any template parsing, so both the general pass and the
            ' per-order pass can see it.
            Me.AddPedidosTable(oData)

            oXml.LoadXml(AddendaInfo.Addenda)
            Dim oNode As XmlNode = oXml.DocumentElement
            ' The general pass walks the whole document. Subtrees under the excluded element names
            ' keep their placeholders.
            Me.PaserXmlChilds(oNode, oData)

            ' Runs after the general pass. At this point the DataSet still holds the full
            ' Conceptos and Pedidos tables.
            Me.ParseXmlPedidos(oNode, oData)

            ' AddendaXml keeps the live document, while Addenda gets its serialized text through
            ' an XmlTextWriter on a StringWriter.
            AddendaInfo.AddendaXml = oXml
            Dim oStringW As New System.IO.StringWriter
            Dim oXmlWriter As XmlWriter = New XmlTextWriter(oStringW)
            oXml.WriteTo(oXmlWriter)
            AddendaInfo.Addenda = oStringW.ToString()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Collects the distinct trimmed NumOrden values of Conceptos in first-seen order. For example,
    ''' rows "A1", " A1 ", "B2" give Pedidos rows A1 and B2. A Nothing DataSet, or a missing or
    ''' empty Conceptos table, adds no Pedidos table, and ParseXmlPedidos then does nothing.
    ''' </summary>
    Private Sub AddPedidosTable(ByVal Data As DataSet)
        Try
            Dim oDtPedidos As New DataTable("Pedidos")
            oDtPedidos.Columns.Add("NumOrden", GetType(String))

            If Data Is Nothing Then Exit Sub
            If Data.Tables.Contains("Conceptos") AndAlso Data.Tables("Conceptos").Rows.Count > 0 Then
                For Each oRow As DataRow In Data.Tables("Conceptos").Rows
                    Dim NumOrden As String
                    ' A DBNull value turns into an empty string here, so rows without an order
                    ' number collapse into one empty order.
                    NumOrden = oRow("NumOrden").ToString.Trim
                    ' Looks the value up in the rows added so far, which is what keeps each order
                    ' number to a single row.
                    Dim arrRows() As DataRow = oDtPedidos.Select(String.Format("NumOrden = '{0}'", NumOrden), String.Empty, DataViewRowState.CurrentRows)
                    If arrRows Is Nothing OrElse arrRows.Length = 0 Then
                        Dim newRow As DataRow = oDtPedidos.NewRow
                        newRow("NumOrden") = NumOrden
                        oDtPedidos.Rows.Add(newRow)
                    End If
                Next
                ' Tables.Add raises an error if the DataSet already has a Pedidos table. The catch
                ' below rewraps it with only the message.
                Data.Tables.Add(oDtPedidos)
            End If
        Catch ex As Exception
            Dim msg As String = String.Format("Error tratando de agregar Tabla Conceptos para el CFD=[{0}]", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Sub

    ''' <summary>
    ''' Expands the Pedidos template once per order. Each pass narrows Pedidos to one row and
    ''' Conceptos to that order's rows, fills a fresh clone of the template's first child, and
    ''' inserts it where the template sits. For orders A1 and B2, two filled blocks land in that
    ''' order under Pedidos' parent, and the Pedidos wrapper is then removed.
    ''' </summary>
    Public Sub ParseXmlPedidos(ByVal Node As XmlNode, ByVal Data As DataSet)
        Const cTableName As String = "Pedidos"
        Const cTableNameConceptos As String = "Conceptos"

        If Data.Tables.Contains("Pedidos") Then
            If Data.Tables(cTableName) IsNot Nothing Then
                ' The "//" path searches the whole owner document, not just below Node, and takes
                ' only the first Pedidos element.
                Dim NodePedidos As XmlNode = Node.SelectSingleNode(String.Format("//{0}", "Pedidos"))
                If NodePedidos IsNot Nothing Then
                    ' The deep clone is taken once, before any filling, so every order starts from
                    ' the untouched template. Only its first child is used per order; any other
                    ' children of Pedidos are dropped.
                    Dim newNodePedidos As XmlNode = NodePedidos.Clone
                    Dim parentOfPedidos As XmlNode = NodePedidos.ParentNode
                    ' These copies keep the full tables for the loop and for the restore below,
                    ' because the originals get cleared on each pass.
                    Dim dtPedidos As DataTable = Data.Tables(cTableName).Copy
                    ' Conceptos is read without a Contains check. AddPedidosTable only creates
                    ' Pedidos when Conceptos exists.
                    Dim dtConceptos As DataTable = Data.Tables(cTableNameConceptos).Copy
                    Dim firstChildClone As XmlNode
                    For Each rowPedidos As DataRow In dtPedidos.Rows
                        ' While this block is filled, Pedidos holds exactly one row, the current
                        ' order.
                        Data.Tables(cTableName).Rows.Clear()
                        Data.Tables(cTableName).ImportRow(rowPedidos)
                        ' Requires the template Pedidos element to have at least one child.
                        ' Otherwise FirstChild is Nothing and Clone fails.
                        firstChildClone = newNodePedidos.FirstChild.Clone
                        Me.PaserXmlChilds(firstChildClone, Data)
                        Dim nOrden As String = CStr(rowPedidos("NumOrden"))
                        ' Selects from the full copy, so each order gets its own line items
                        ' whatever the live table holds at this moment.
                        Dim arrRows() As DataRow = dtConceptos.Select(String.Format("NumOrden = '{0}'", nOrden), String.Empty, DataViewRowState.CurrentRows)
                        Data.Tables(cTableNameConceptos).Clear()
                        For Each rowConceptos As DataRow In arrRows
                            Data.Tables(cTableNameConceptos).ImportRow(rowConceptos)
                        Next
                        Dim oAddendaBal As New CLS_AddendaBAL
                        ' CLS_AddendaBAL.ParseXmlTable receives the clone and sees only the
                        ' current order's Conceptos rows.
                        oAddendaBal.ParseXmlTable(firstChildClone, Data, cTableNameConceptos, cTableNameConceptos)
                        ' Inserting before the template keeps the blocks in Pedidos row order,
                        ' ahead of the template, until it is removed.
                        parentOfPedidos.InsertBefore(firstChildClone, NodePedidos)
                    Next

                    parentOfPedidos.RemoveChild(NodePedidos)
                    ' Restores both tables from the copies, in their original row order, so the
                    ' DataSet ends the call with the same rows it started with.
                    Data.Tables(cTableName).Rows.Clear()
                    For Each row As DataRow In dtPedidos.Rows
                        Data.Tables(cTableName).ImportRow(row)
                    Next
                    Data.Tables(cTableNameConceptos).Rows.Clear()
                    For Each row As DataRow In dtConceptos.Rows
                        Data.Tables(cTableNameConceptos).ImportRow(row)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recursively replaces placeholder text in node values and attributes through
    ''' CLS_AddendaBAL.PaserStringData. Element nodes have no Value, so the replacement lands on
    ''' their text nodes and attributes.
    ''' </summary>
    Public Sub PaserXmlChilds(ByVal Node As XmlNode, ByVal Data As DataSet)
        Dim s As String
        Dim xnChild As XmlNode
        Dim xaChild As XmlAttribute
        Dim xnlstChilds As XmlNodeList
        Dim sOut As String
        Dim oAddendaBal As New CLS_AddendaBAL
        If Node Is Nothing Then Return
        s = Node.Value
        If s IsNot Nothing Then
            ' Both markers only have to appear somewhere in the text; their order and pairing are
            ' left to PaserStringData.
            If s.Trim.Contains("{$") AndAlso s.Trim.Contains("}") Then
                sOut = oAddendaBal.PaserStringData(s, Data)
                Node.Value = sOut
            End If
        End If
        ' Non-element nodes such as text have Nothing here and are skipped.
        If Not Node.Attributes Is Nothing Then
            For Each xaChild In Node.Attributes
                s = xaChild.Value
                If (s IsNot Nothing) AndAlso s.Trim.Contains("{$") AndAlso s.Trim.Contains("}") Then
                    sOut = oAddendaBal.PaserStringData(s, Data)
                    xaChild.Value = sOut
                End If
            Next
        End If
        xnlstChilds = Node.ChildNodes
        If xnlstChilds IsNot Nothing AndAlso xnlstChilds.Count > 0 Then
            For Each xnChild In xnlstChilds
                ' The comparison is case-insensitive, and text nodes ("#text") always pass. The
                ' node handed in at the top is processed even if its own name is one of these.
                If xnChild.Name.ToUpper <> "INSTRUCTIONS" AndAlso xnChild.Name.ToUpper <> "TOTAL" _
                    AndAlso xnChild.Name.ToUpper <> "NODO_EXCLUIDO_3" AndAlso xnChild.Name.ToUpper <> "NODO_EXCLUIDO_4" _
                    AndAlso xnChild.Name.ToUpper <> "NODO_EXCLUIDO_5" AndAlso xnChild.Name.ToUpper <> "NODO_EXCLUIDO_6" Then
                    PaserXmlChilds(xnChild, Data)
                End If
            Next
        End If
    End Sub

#End Region


    ''' <summary>
    ''' Expects both CfdInfo.CFDXML and Addenda.Addenda to be non-Nothing, since both are trimmed. A
    ''' blank addenda leaves the invoice unchanged. Otherwise the addenda becomes the last child of
    ''' the invoice root, and text replacements follow on the serialized result.
    ''' </summary>
    Public Sub MergeCfdAndAddenda(ByVal CfdInfo As CFDLib.Entities.CfdEntity,
                                     ByVal Addenda As CLS_AddendaInfo)
        Try
            If Addenda.Addenda.Trim <> String.Empty Then

                Dim oXmlO As New XmlDocument
                oXmlO.LoadXml(CfdInfo.CFDXML.Trim)

                Dim oNodeO As XmlNode = oXmlO.DocumentElement

                Dim CloneOXML As XmlDocumentFragment = oXmlO.CreateDocumentFragment
                ' The fragment parses the addenda text in the context of the invoice document, so
                ' it can be appended to that document's root.
                CloneOXML.InnerXml = Addenda.Addenda.Trim
                oNodeO.AppendChild(CloneOXML)
                Dim XmlStringW As New System.IO.StringWriter
                Dim oXmlWriter As XmlTextWriter = New XmlTextWriter(XmlStringW)
                oXmlO.WriteTo(oXmlWriter)

                ' gGeneralConfig is loaded once and then reused by later calls. Its CFDVersion
                ' drives the two replacements at the end.
                If gGeneralConfig Is Nothing Then
                    Dim g As New CLS_GeneralConfigBAL
                    gGeneralConfig = g.LoadGeneralConfiguracion()
                End If
                CfdInfo.CFDXML = XmlStringW.ToString

                ' This check uses the invoice's own version string. The replacements match "
                ' name=\"" including the leading space and quote, so only attribute names change,
                ' for example ` LugarExpedicion="X"` becomes ` ExpeditionPlace="X"` on other
                ' versions.
                If CfdInfo.Version = "3.2" OrElse CfdInfo.Version = "3.3" Then
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(" " & CFDLib.EduSAT.SatConstantes.CpEstacionLugarExpedicion_Version32 & "=""", " LugarExpedicion=""")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(" LugarExpedicion=""", " LugarExpedicion=""")
                Else
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(" " & CFDLib.EduSAT.SatConstantes.CpEstacionLugarExpedicion_Version32 & "=""", " ExpeditionPlace=""")
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(" LugarExpedicion=""", " ExpeditionPlace=""")
                End If
                ' Removes every serialized ` p2:nil="true"` attribute text.
                CfdInfo.CFDXML = CfdInfo.CFDXML.Replace(" p2:nil=""true""", String.Empty)

                ' Keys on the configured CFD version, not on CfdInfo.Version, so the two can
                ' disagree. It strips the cfd: prefix wherever "cfd:Addenda=" occurs.
                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version32 _
                    OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version33 _
                    OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version33RVOE Then

                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("cfd:Addenda=", "Addenda=")
                End If

                If gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version32 _
                    OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version33 _
                    OrElse gGeneralConfig.CFDVersion = CLS_GeneralConfigInfo.eCFDVersion.Version33RVOE Then
                    ' Fills an empty xmlns:p2 declaration with the XML Schema instance namespace.
                    CfdInfo.CFDXML = CfdInfo.CFDXML.Replace("xmlns:p2="""" ", "xmlns:p2=""http://www.w3.org/2001/XMLSchema-instance"" ")
                End If

            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Builds the ten capture fields for this addenda. The first eight, a hidden button and seven
    ''' header entries, use section "E" with Y positions 20 apart. The last two use section "D"
    ''' starting at Y 505. Fields from fld2 onward never set Hide and keep the type's default.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection

        Try
            Dim oColl As New CLS_Template_Field_Collection

            Dim field As New CLS_Template_Fields
            field.Coord_X = 5
            field.Coord_Y = 5
            field.Description = "btnFiles"
            field.Documentation = "Nombre del Campo SAT"
            field.FieldName = "Boton Anexar archivos Addenda"
            field.FieldType = "Boton"
            field.isMandatory = False
            field.Hide = True
            field.Length = 50
            field.Letter = "Anexar"
            field.Read_Only = False
            field.SectionType = "E"c
            field.TabIndex = 0
            oColl.Add(field)

            Dim fld As New CLS_Template_Fields
            fld.Coord_X = 5
            fld.Coord_Y = 25
            fld.DefaultValue = String.Empty
            fld.Description = "Folio de Solicitud del Cliente"
            fld.Documentation = String.Empty
            fld.FieldName = "fldFolioSolicitudCliente"
            fld.FieldType = "String"
            fld.isMandatory = True
            fld.Hide = False
            fld.Length = 50
            fld.Letter = String.Empty
            fld.Read_Only = False
            fld.SectionType = "E"c
            fld.TabIndex = 10
            oColl.Add(fld)

            Dim fld2 As New CLS_Template_Fields
            fld2.Coord_X = 5
            fld2.Coord_Y = 45
            fld2.DefaultValue = String.Empty
            fld2.Description = "Departamento"
            fld2.Documentation = String.Empty
            fld2.FieldName = "fldDepartamento"
            fld2.FieldType = "String"
            fld2.isMandatory = True
            fld2.Length = 50
            fld2.Letter = String.Empty
            fld2.Read_Only = False
            fld2.SectionType = "E"c
            fld2.TabIndex = 15
            oColl.Add(fld2)

            Dim fld3 As New CLS_Template_Fields
            fld3.Coord_X = 5
            fld3.Coord_Y = 65
            fld3.DefaultValue = "cfdi"
            fld3.Description = "Prefijo del ID del Proveedor"
            fld3.Documentation = String.Empty
            fld3.FieldName = "fldPrefijoID"
            fld3.FieldType = "String"
            fld3.isMandatory = True
            fld3.Length = 50
            fld3.Letter = String.Empty
            fld3.Read_Only = False
            fld3.SectionType = "E"c
            fld3.TabIndex = 20
            oColl.Add(fld3)


            Dim fld4 As New CLS_Template_Fields
            fld4.Coord_X = 5
            fld4.Coord_Y = 85
            fld4.DefaultValue = String.Empty
            fld4.Description = "Email Emisor"
            fld4.Documentation = String.Empty
            fld4.FieldName = "fldEmail"
            fld4.FieldType = "String"
            fld4.isMandatory = True
            fld4.Length = 100
            fld4.Letter = String.Empty
            fld4.Read_Only = False
            fld4.SectionType = "E"c
            fld4.TabIndex = 25
            oColl.Add(fld4)

            Dim fld5 As New CLS_Template_Fields
            fld5.Coord_X = 5
            fld5.Coord_Y = 105
            fld5.DefaultValue = String.Empty
            fld5.Description = "Identificador unico"
            fld5.Documentation = String.Empty
            fld5.FieldName = "fldIdUnico"
            fld5.FieldType = "String"
            fld5.isMandatory = True
            fld5.Length = 50
            fld5.Letter = String.Empty
            fld5.Read_Only = False
            fld5.SectionType = "E"c
            fld5.TabIndex = 30
            oColl.Add(fld5)

            Dim fld6 As New CLS_Template_Fields
            fld6.Coord_X = 5
            fld6.Coord_Y = 125
            fld6.DefaultValue = String.Empty
            fld6.Description = "No de recepcion de Mercancia"
            fld6.Documentation = String.Empty
            fld6.FieldName = "fldNoRecepcionMercancia"
            fld6.FieldType = "String"
            fld6.isMandatory = False
            fld6.Length = 50
            fld6.Letter = String.Empty
            fld6.Read_Only = False
            fld6.SectionType = "E"c
            fld6.TabIndex = 35
            oColl.Add(fld6)

            Dim fld7 As New CLS_Template_Fields
            fld7.Coord_X = 5
            fld7.Coord_Y = 145
            fld7.DefaultValue = String.Empty
            fld7.Description = "No Pedimento Aduana"
            fld7.Documentation = String.Empty
            fld7.FieldName = "fldNoPedimentoAduana"
            fld7.FieldType = "String"
            fld7.isMandatory = True
            fld7.Length = 50
            fld7.Letter = String.Empty
            fld7.Read_Only = False
            fld7.SectionType = "E"c
            fld7.TabIndex = 40
            oColl.Add(fld7)

            Dim fld8 As New CLS_Template_Fields
            fld8.Coord_X = 5
            fld8.Coord_Y = 505
            fld8.DefaultValue = String.Empty
            fld8.Description = "Email Receptor"
            fld8.Documentation = String.Empty
            ' The FieldName is the same NumOrden column that AddPedidosTable reads from the
            ' Conceptos table.
            fld8.FieldName = "NumOrden"
            fld8.FieldType = "String"
            fld8.isMandatory = True
            fld8.Length = 50
            fld8.Letter = String.Empty
            fld8.Read_Only = False
            fld8.SectionType = "D"c
            fld8.TabIndex = 130
            oColl.Add(fld8)


            Dim fld9 As New CLS_Template_Fields
            fld9.Coord_X = 5
            fld9.Coord_Y = 525
            fld9.DefaultValue = String.Empty
            fld9.Description = "No Pedimento"
            fld9.Documentation = String.Empty
            fld9.FieldName = "fldNoPedimento"
            fld9.FieldType = "String"
            fld9.isMandatory = True
            fld9.Length = 50
            fld9.Letter = String.Empty
            fld9.Read_Only = False
            fld9.SectionType = "D"c
            fld9.TabIndex = 135
            oColl.Add(fld9)

            Return oColl
        Catch ex As Exception
            Dim msg As String = String.Format("Error tratando de construir la colección de atributos de la plantilla de la addenda. Error=[{0}]", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

    ''' <summary>
    ''' Pairs the book info and a template carrying GetFieldCollectionStructure's fields with the
    ''' caller's assembly name. Errors from building the fields are rewrapped again here, with this
    ''' method's own message.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim Name As String
        Try
            Name = "eFact_AddendaDRALANIX"

            Dim oBookInfo As New CLS_BookInfo()
            oBookInfo.Name = "AddendaDRALANIX"
            oBookInfo.Description = "Modulo de DRALANIX"

            Dim oTman As New CLS_Template()

            oTman.Description = "AddendaDRALANIX"

            oTman.Fields = GetFieldCollectionStructure()

            Return New CLS_BookStructure(AssemblyName, oBookInfo, Name, oTman)
        Catch ex As Exception
            Dim msg As String = String.Format("Error tratando de construir la estructura del libro. Error=[{0}]", ex.Message)
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try
    End Function

End Class
End Namespace
