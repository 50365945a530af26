' Adds any missing line-item fields to a book's detail table and to its document template.
' CheckFieldsEx walks a fixed list of field names. For each name it queues an ADD clause into one
' ALTER TABLE string when the detail schema lacks that column. Separately, it looks the name up in
' one of three template stores (CLS_DOC_CVE02, CLS_DOC_GRL01 or CLS_Doc_Num03), keyed by name,
' template id and section 'D', and inserts a record only when the lookup is empty. Template
' records are inserted as each field is visited, and the single schema change runs last. Since
' every step checks before acting, a second run on a complete book adds nothing.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer

Partial Public Class CLS_ComprobanteDAO
    Inherits CLS_BaseDataObject

#Region " Methods "

#Region " Revision de Plantilla de Documento"
    ''' <summary>
    ''' Returns Nothing on every path, which Visual Basic turns into 0 for an Integer result, so the
    ''' return value never reports what was added. Errors reach the caller in two ways: as the
    ''' exception built when the ALTER TABLE fails, or as whatever the lookup and insert calls
    ''' throw. BookName selects the detail table, both for the schema read at the start and for the
    ''' ALTER at the end. TemplateId keys every template lookup and insert.
    ''' </summary>
    Public Function CheckFieldsEx(ByVal BookName As String, ByVal TemplateId As Integer) As Integer

        'por ahora este es el ultimo nodo de customization
        Dim LastLetter As String = New CLS_Template().GetLastLetter(TemplateId)

        ' Collects ADD clauses for the columns that the detail table lacks. If every column
        ' already exists it stays empty, and that empty value is what skips the ALTER at the end.
        ' With two missing columns it ends up as "ADD CANTIDAD decimal(18, 5), ADD TOTAL
        ' decimal(18, 5)".
        Dim SQLAlterTable As String = String.Empty

        ' Only the Columns collection of this table is used. It decides, field by field, whether
        ' an ADD clause is queued. It has no part in the template lookups, which are made whether
        ' or not the column exists.
        Dim dtDetail As DataTable = GetDetailsTableSchema(BookName)

        ' Asks the server for its version string. The result only chooses between money and
        ' decimal(18, 5) for four of the columns below.
        Dim SQLQuery As String = "SELECT SERVERPROPERTY('productversion')"
        Dim IsLowerThan2005SQL As Boolean
        ' Fallback value. SQLIsLowerThan2005 receives it whenever the query below fails.
        Dim SQLVersion As String = "8.0"

        Try
            ' Runs on the system connection string, not on this object's ConnectionString. Any
            ' exception from the query or from the CStr conversion is caught and dropped, and
            ' SQLVersion then keeps its fallback.
            SQLVersion = CStr(SqlHelper.ExecuteScalar(SQLQuery, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString))
        Catch ex As Exception
        End Try

        ' This single flag sets the column type of CODIGO_REFERENCIA, TRANSACCION_ABONO,
        ' LIBRO_TRANSACCION_ABONO and SUBTRANSACCION_ABONO. No other column depends on it.
        IsLowerThan2005SQL = SQLIsLowerThan2005(SQLVersion)

        ' This check comes after the version query. A schema that is Nothing or has no columns
        ' returns 0 before any template lookup or insert, so neither the table nor the template is
        ' touched.
        If dtDetail Is Nothing OrElse dtDetail.Columns.Count = 0 Then Return Nothing

        ' A TemplateId of zero or less also returns 0. Every lookup and insert below uses
        ' TemplateId as a key, so this check stops records from being written under such an id.
        If TemplateId <= 0 Then Return Nothing

        ' Every field block below repeats the same four steps: set fieldName, build its ADD
        ' clause, queue the clause if the column is missing, then look up the template record and
        ' insert it if absent. Reading fieldName again later picks up whichever block last set it.
        Dim fieldName As String = "CODIGO_PRODUCTO"
        ' The column type for this field and for DESCRIPCION comes from the SQL_Text member, not
        ' from a literal as for the other fields. The trailing space is carried into the final
        ' ALTER string.
        Dim fieldSQL As String = "ADD " & fieldName & SQL_Text & " "
        Dim fieldDocumentation As String = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then
            ' The first queued clause goes in without a comma, and every later one gets a ", "
            ' prefix. Whichever field in the list is missing first is therefore the one without a
            ' comma. IIf returns Object, and &= converts it back to String.
            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        ' Holds the lookup probe first, then is replaced by the full record when an insert is
        ' needed.
        Dim template_field As CLS_TemplateFieldInfo

        ' Receives the lookup result as a List, unlike the arrays returned for the GRL01 and Num03
        ' lookups further down.
        Dim templateFields As List(Of CLS_TemplateFieldInfo)

        ' This one instance serves the lookups and inserts for CODIGO_PRODUCTO and DESCRIPCION.
        ' The GRL01 and Num03 fields later call SimpleHelp_FindBy on their type rather than on an
        ' instance.
        Dim docCVE02 As New CLS_DOC_CVE02

        ' The probe sets only the three lookup keys: field name, template id and section 'D'. A
        ' fresh probe is built for each field, so no key from an earlier field carries into the
        ' next lookup.
        template_field = New CLS_TemplateFieldInfo
        template_field.FieldName = fieldName
        template_field.TemplateId = TemplateId
        template_field.SectionType = "D"c
        ' Searches the template's detail section for a CODIGO_PRODUCTO entry. The result alone
        ' decides whether a record is inserted. Whether the table column exists plays no part in
        ' that decision.
        templateFields = docCVE02.SimpleHelp_FindBy(template_field)

        ' Nothing and an empty list both count as "not present". If any matching record exists,
        ' nothing is inserted, and the existing record keeps its own settings even when they
        ' differ from the values set below.
        If templateFields Is Nothing OrElse templateFields.Count = 0 Then

            template_field = New CLS_TemplateFieldInfo
            ' HelpId and BindingTable both come from CLS_ProductoDAO, which ties this field to
            ' product data. CODIGO_PRODUCTO is the only field in the method created with
            ' IsKeyField = True.
            template_field.HelpId = CLS_ProductoDAO.GetProductosHelp()
            template_field.BindingField = "CODIGO_PRODUCTO"
            template_field.Coord_X = 0
            template_field.Coord_Y = 0
            template_field.TemplateId = TemplateId
            template_field.Description = "Codigo de producto"
            template_field.Documentation = fieldDocumentation
            template_field.TabIndex = 0
            template_field.FieldName = fieldName
            template_field.IsMandatory = False
            template_field.Hide = False
            template_field.TemplateId = TemplateId
            template_field.Definitive = True
            template_field.BindingTable = CLS_ProductoDAO.GetBindingProductos("CODIGO_PRODUCTO", "CODIGO_PRODUCTO")
            template_field.IsKeyField = True
            template_field.SectionType = "D"c
            ' Width 112 is the value most fields below also use. Only some GRL01 records get 400.
            template_field.Width = 112
            ' The insert happens now, before the ALTER TABLE at the end. The template record can
            ' therefore exist while its column is still only queued.
            Call docCVE02.Insert(template_field)

        End If

        ' DESCRIPCION follows the same CVE02 path as CODIGO_PRODUCTO and reuses docCVE02 for both
        ' its lookup and its insert.
        fieldName = "DESCRIPCION"
        fieldSQL = "ADD " & fieldName & SQL_Text & " "
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        template_field = New CLS_TemplateFieldInfo
        template_field.FieldName = fieldName
        template_field.TemplateId = TemplateId
        template_field.SectionType = "D"c
        ' This is a fresh probe with DESCRIPCION as the name. The earlier result in templateFields
        ' is overwritten.
        templateFields = docCVE02.SimpleHelp_FindBy(template_field)

        If templateFields Is Nothing OrElse templateFields.Count = 0 Then

            template_field = New CLS_TemplateFieldInfo
            ' HelpId is 0 here, but BindingTable still points at the product DESCRIPCION column.
            ' Unlike CODIGO_PRODUCTO, this field is created as mandatory and not as a key field.
            template_field.HelpId = 0
            template_field.BindingField = "DESCRIPCION"
            template_field.Coord_X = 0
            template_field.Coord_Y = 0
            template_field.TemplateId = TemplateId
            template_field.Description = fieldName
            template_field.Documentation = fieldDocumentation
            ' TabIndex 8 places DESCRIPCION after CODIGO_PRODUCTO, which has TabIndex 0.
            template_field.TabIndex = 8
            template_field.IsKeyField = False
            template_field.FieldName = fieldName
            template_field.IsMandatory = True
            template_field.Hide = False
            template_field.TemplateId = TemplateId
            template_field.Definitive = True
            template_field.BindingTable = CLS_ProductoDAO.GetBindingProductos("DESCRIPCION", "DESCRIPCION")
            template_field.SectionType = "D"c
            template_field.Width = 112

            ' This is the last CVE02 insert. Every field from here on is stored as a GRL01 or
            ' Num03 record.
            Call docCVE02.Insert(template_field)
        End If

        ' The column type depends on the server version. If SQLIsLowerThan2005 returned False the
        ' clause is "ADD CODIGO_REFERENCIA decimal(18, 5)", otherwise it is "ADD CODIGO_REFERENCIA
        ' money".
        fieldName = "CODIGO_REFERENCIA"
        If Not IsLowerThan2005SQL Then
            fieldSQL = String.Format("ADD {0} decimal(18, 5)", fieldName)
        Else
            fieldSQL = String.Format("ADD {0} money", fieldName)
        End If
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        ' Records of this type carry Dato_Gen, O_Dato and Longitud. The CLS_Doc_Num03 records used
        ' further down carry Dato_Num, Letra, Formula and OrdenCalculo instead.
        Dim docGRL01 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim docGRL01Fields As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        ' Called on the type and returns an array. Nothing and Length = 0 both count as absent,
        ' the same rule the CVE02 lookups apply to their list.
        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            ' Created with no binding (Cmp_Binding empty, Tab_Bng 0) and Oculto "1". The column
            ' type follows the version choice made above.
            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 10
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Rel_Def = "1"c
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                ' Insert is called inside the With block on the newly built record, so no separate
                ' variable is needed after it.
                .Insert()
            End With

        End If

        ' The column is varchar(40) regardless of the server version.
        fieldName = "CODIGO_REFERENCIA_VALOR"
        fieldSQL = "ADD " & fieldName & " varchar(40)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                ' Unlike CODIGO_REFERENCIA, this record gets a product binding through Cmp_Binding
                ' and Tab_Bng, along with O_Dato "1", Oculto "0", Longitud 500 and width 400.
                .Cmp_Binding = "CODIGO_REFERENCIA_VALOR"
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 12
                .Llave = "0"
                .Longitud = 500
                .Nombre = fieldName
                .O_Dato = "1"c
                .Oculto = "0"
                .Plantilla = TemplateId
                .Rel_Def = "1"c
                ' Tab_Bng takes the binding value returned for the CODIGO_REFERENCIA_VALOR column.
                ' The other GRL01 records in this method use 0.
                .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("CODIGO_REFERENCIA_VALOR", "CODIGO_REFERENCIA_VALOR")
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        ' CANTIDAD is the first CLS_Doc_Num03 field and one of the two inputs to the SUBTOTAL
        ' formula further down.
        fieldName = "CANTIDAD"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        Dim doc_num03 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        Dim docNUM03Fields As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03()

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        ' The lookup uses the same three keys as before: name, template id and section 'D'.
        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 4
                ' Letra is fixed per field from here down to GASTO_LOCALES. The values used are J,
                ' K, M, L, O, P, R, BC, BI, BF, BH, BQ, BR, BS, BT and BU. Only the
                ' TRANSACCION_13_* fields take theirs from LastLetter.
                .Letra = "J"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "1"c
                .Oculto = "0"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                ' CANTIDAD is the only field in the method given a non-empty Valida string. This
                ' method does not read or interpret that string.
                .Valida = "1|10000|10|2|1|"
                .Width = 112

                .Insert()
            End With

        End If

        ' PRECIO_UNITARIO is the second input to SUBTOTAL. Like CODIGO_REFERENCIA_VALOR, it is
        ' bound to the product column of the same name.
        fieldName = "PRECIO_UNITARIO"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = "PRECIO_UNITARIO"
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 16
                .Letra = "K"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "1"c
                .Oculto = "0"
                .Plantilla = TemplateId
                .Rel_Def = "1"c
                ' The product binding here goes through Tab_Bng and Cmp_Binding, the same pair of
                ' members used for CODIGO_REFERENCIA_VALOR.
                .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("PRECIO_UNITARIO", "PRECIO_UNITARIO")
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' DESCUENTO_UNITARIO has no formula and calculation order 0. It is also not referenced by
        ' SUBTOTAL or TOTAL below, so no formula set here subtracts it.
        fieldName = "DESCUENTO_UNITARIO"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Descuento por unidad (suma de todos los diferentes descuentos que se aplican a la nota de cargo)."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = 0
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                ' Idx_Tab values are fixed literals and are not checked against the other fields
                ' of the template.
                .Idx_Tab = 56
                .Letra = "M"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "1"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' SUBTOTAL, IVA_TOTAL and TOTAL form a chain of formulas whose OrdenCalculo values are 1,
        ' 2 and 3. Each formula refers only to fields with a lower order, or to fields that have
        ' no formula.
        fieldName = "SUBTOTAL"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Es el resultado de multiplicar la cantidad por el precio unitario (excluyendo descuentos)."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = 0
                .Documentacion = fieldDocumentation
                ' Worked example: CANTIDAD 3 and PRECIO_UNITARIO 20.5 give SUBTOTAL 61.5. A
                ' discount in DESCUENTO_UNITARIO does not change this value.
                .Formula = "CANTIDAD * PRECIO_UNITARIO"
                .Idx_Tab = 60
                .Letra = "L"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                ' Order 1 follows CANTIDAD and PRECIO_UNITARIO, both of which have no formula and
                ' order 0.
                .OrdenCalculo = 1
                .Plantilla = TemplateId
                .SoloLectura = "1"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                ' SUBTOTAL, IVA_TOTAL and TOTAL are the only three fields created with Totalizable
                ' = True.
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' PRECIO_SIN_IVA is created with no formula and order 0, so nothing set up here derives it
        ' from the other fields.
        fieldName = "PRECIO_SIN_IVA"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = 0
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 60
                .Letra = "O"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "1"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' IVA_TOTAL depends on SUBTOTAL and on TASA. TASA is not one of the fields this method
        ' ensures.
        fieldName = "IVA_TOTAL"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Es el calculo total de los impuestos trasladados (Es el total del I.V.A. que se calcula considerando la cantidad de productos y el valor unitario)."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = 0
                .Documentacion = fieldDocumentation
                ' Continuing the example: SUBTOTAL 61.5 with TASA 16 gives 61.5 × (16 / 100) =
                ' 9.84.
                .Formula = "SUBTOTAL * (TASA / 100)"
                .Idx_Tab = 64
                .Letra = "P"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                ' Order 2 places this formula after SUBTOTAL, which it reads.
                .OrdenCalculo = 2
                .Plantilla = TemplateId
                .SoloLectura = "1"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Numero consecutivo 
        fieldName = "CONSECUTIVO"
        ' Apart from TOTAL, the numeric fields from here to the end share one shape: no formula,
        ' DefValue "0.00", OrdenCalculo 0, SoloLectura "0", Oculto "1" and width 112. Mainly
        ' Idx_Tab and Letra differ between them.
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Numero formado con el numero de factura, al que se le va incrementando el numero en secuencia de 1 a 99."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                ' DefValue is the string "0.00" here, while the calculated fields above use the
                ' number 0.
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 535
                .Letra = "BC"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' POLIZA_FOLIO is stored as decimal(18, 5), like the other numeric fields.
        fieldName = "POLIZA_FOLIO"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Numero de poliza del documento."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 540
                .Letra = "BI"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' TOTAL closes the formula chain. It is the only calculated field created visible, with
        ' O_Num "1" and Oculto "0", the same values as CANTIDAD and PRECIO_UNITARIO.
        fieldName = "TOTAL"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .Documentacion = fieldDocumentation
                ' Continuing the example: 61.5 + 9.84 = 71.34. DESCUENTO_UNITARIO is not part of
                ' this sum either.
                .Formula = "SUBTOTAL + IVA_TOTAL"
                .Idx_Tab = 68
                .Letra = "R"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "1"c
                .Oculto = "0"
                ' Order 3 is the highest in the method, which places TOTAL after both of its
                ' inputs.
                .OrdenCalculo = 3
                .Plantilla = TemplateId
                .SoloLectura = "1"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' CON ESTA PREGUNTA SE DEFINE QUE OPERACIONES CONTABLES SE UTILIZARAN
        ' EN EL DOCUMENTO Y PREGUNTA POR LOS DATOS POR DEFAULT
        ' ESTE ES PANEL DE CUENTAS SIMPLES PARA AHORRAR PASOS EN EL PROCESO DE GENERAR EN EL USUARIO.
        fieldName = "CONTABILIDAD"
        ' The column is varchar(40). The GRL01 record gets width 400 and no binding.
        fieldSQL = "ADD " & fieldName & " varchar(40)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 450
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        ' LIBRO_COMPRAS is a numeric field with letter BF. It uses the shared shape of the
        ' non-calculated Num03 fields.
        fieldName = "LIBRO_COMPRAS"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Libro o cuenta donde quedara registrado el documento."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 460
                .Letra = "BF"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Stored as decimal(18, 5), like POLIZA_FOLIO. Its Idx_Tab of 465 follows LIBRO_COMPRAS at
        ' 460.
        fieldName = "POLIZAS_PREFIJO_FOLIO"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = "Serie de la poliza del documento."

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 465
                .Letra = "BH"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Here and for the next two fields, the type follows the same money-or-decimal choice as
        ' CODIGO_REFERENCIA. The decimal clause keeps a trailing space and the money clause does
        ' not.
        fieldName = "TRANSACCION_ABONO"
        If Not IsLowerThan2005SQL Then
            fieldSQL = "ADD " & fieldName & " decimal(18, 5) "
        Else
            fieldSQL = String.Format("ADD {0} money", fieldName)
        End If
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        ' The field is registered as a GRL01 record even though its column type is numeric.
        ' Idx_Tab steps by 5, from 470 here through 505 at IMPORTE_PAGADO.
        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 470
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        fieldName = "LIBRO_TRANSACCION_ABONO"
        If Not IsLowerThan2005SQL Then
            fieldSQL = "ADD " & fieldName & " decimal(18, 5) "
        Else
            fieldSQL = String.Format("ADD {0} money", fieldName)
        End If
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 475
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        fieldName = "SUBTRANSACCION_ABONO"
        If Not IsLowerThan2005SQL Then
            fieldSQL = "ADD " & fieldName & " decimal(18, 5) "
        Else
            fieldSQL = String.Format("ADD {0} money", fieldName)
        End If
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 480
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        ' The column is varchar(20). The record gets width 400, as the three *TRANSACCION_ABONO
        ' fields do.
        fieldName = "IMPUESTO_LIBRO_ABONO"
        fieldSQL = "ADD " & fieldName & " varchar(20)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 485
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400

                .Insert()
            End With

        End If

        ' The four varchar(500) fields from here to IMPORTE_PAGADO are GRL01 records with width
        ' 112 and no Longitud set. The later varchar(500) fields do set Longitud to 500.
        fieldName = "IMPUESTO_SUBTRANSACCION_ABONO"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 490
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "COMPLEMENTO_IMPUESTO_SUBTRANSACCION_ABONO"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 495
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' MONTO_COBRADO_INCLUYENDO_IVA is a varchar(500) column with no formula, so nothing here
        ' ties it to TOTAL.
        fieldName = "MONTO_COBRADO_INCLUYENDO_IVA"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "IMPORTE_PAGADO"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 505
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' Five numeric fields follow, from TRANSACCION_IMPUESTO to GASTO_LOCALES. They take
        ' letters BQ to BU and Idx_Tab 510 to 530 in steps of 5.
        fieldName = "TRANSACCION_IMPUESTO"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 510
                .Letra = "BQ"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Same shape as TRANSACCION_IMPUESTO. Only the name, the letter BR and Idx_Tab 515 differ.
        fieldName = "TRANSACCION_VALOR"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 515
                .Letra = "BR"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Letter BS and Idx_Tab 520. Otherwise identical to the neighbouring TRANSACCION_* blocks.
        fieldName = "TRANSACCION_IVA"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 520
                .Letra = "BS"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' Letter BT and Idx_Tab 525.
        fieldName = "TRANSACCION_RF_EXT"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 525
                .Letra = "BT"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' GASTO_LOCALES is the last field with a fixed letter (BU).
        fieldName = "GASTO_LOCALES"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 530
                .Letra = "BU"
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' The five text fields from here to NUM_DE_REMOLQUES are varchar(500) columns. Their GRL01
        ' records have Longitud 500, width 112 and Idx_Tab from 535 to 555.
        fieldName = "TIPO_DE_CONTAINER_1"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 535
                ' Longitud 500 matches the varchar(500) size of the column queued above.
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TIPO_DE_CONTAINER_2"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 540
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TIPO_DE_CONTAINER_3"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 545
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' Same text-field shape as the TIPO_DE_CONTAINER_* blocks, with Idx_Tab 550.
        fieldName = "IDENTIFICACION_VEHICULO"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)
        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 550
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' The column is varchar(500) despite the numeric-sounding name. It is registered as a
        ' GRL01 text record.
        fieldName = "NUM_DE_REMOLQUES"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01

        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 555
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' The four TRANSACCION_13_* fields take their Letra from LastLetter instead of a fixed
        ' literal. They use Idx_Tab 560 to 580.
        fieldName = "TRANSACCION_13_02"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 560
                ' Letra gets LastLetter before the next line advances it. Swapping the two lines
                ' would skip the value returned by GetLastLetter.
                .Letra = LastLetter
                ' The advance happens only inside the insert branch, so a field that already
                ' exists uses up no letter. If TRANSACCION_13_02 is present, TRANSACCION_13_04
                ' receives the value GetLastLetter returned. If both are new, the second one gets
                ' GetNextLetter of the first.
                LastLetter = CLS_AlphaNumericCodes.GetNextLetter(LastLetter)
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TRANSACCION_13_04"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 565
                ' Takes whatever LastLetter holds after the blocks above, which depends on how
                ' many of them inserted a record.
                .Letra = LastLetter
                LastLetter = CLS_AlphaNumericCodes.GetNextLetter(LastLetter)
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TRANSACCION_13_05"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 570
                ' Same letter handoff: this value was produced by the most recent advance, or by
                ' GetLastLetter if no TRANSACCION_13_* record was inserted earlier in this call.
                .Letra = LastLetter
                LastLetter = CLS_AlphaNumericCodes.GetNextLetter(LastLetter)
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TRANSACCION_13_06"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 575
                ' Same letter handoff as the preceding TRANSACCION_13_* blocks.
                .Letra = LastLetter
                LastLetter = CLS_AlphaNumericCodes.GetNextLetter(LastLetter)
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        fieldName = "TRANSACCION_13_08"
        fieldSQL = "ADD " & fieldName & " decimal(18, 5)"
        fieldDocumentation = ""

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        With doc_num03
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docNUM03Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(doc_num03)

        If docNUM03Fields Is Nothing OrElse docNUM03Fields.Length = 0 Then

            doc_num03 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With doc_num03
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Num = fieldName
                .DefValue = "0.00"
                .Documentacion = fieldDocumentation
                .Formula = String.Empty
                .Idx_Tab = 580
                .Letra = LastLetter
                ' This is the last advance. The value it produces is not used again within this
                ' call.
                LastLetter = CLS_AlphaNumericCodes.GetNextLetter(LastLetter)
                .Llave = "0"
                .Nombre = fieldName
                .O_Num = "0"c
                .Oculto = "1"
                .OrdenCalculo = 0
                .Plantilla = TemplateId
                .SoloLectura = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112

                .Insert()
            End With

        End If

        ' PARTIDA_PEDIMENTO_ADUANAL is the last field, a varchar(500) text field at Idx_Tab 585.
        ' All template inserts are done once its block finishes.
        fieldName = "PARTIDA_PEDIMENTO_ADUANAL"
        fieldSQL = "ADD " & fieldName & " varchar(500)"
        fieldDocumentation = String.Empty

        If Not dtDetail.Columns.Contains(fieldName) Then

            SQLAlterTable &= IIf(SQLAlterTable.Trim = String.Empty, fieldSQL, ", " & fieldSQL)

        End If

        docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        With docGRL01
            .Nombre = fieldName
            .Cve_Doc = TemplateId
            .Tipo_Sec = "D"c
        End With

        docGRL01Fields = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(docGRL01)

        If docGRL01Fields Is Nothing OrElse docGRL01Fields.Length = 0 Then

            docGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With docGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = TemplateId
                .Dato_Gen = fieldName
                .Documentacion = fieldDocumentation
                .Idx_Tab = 585
                .Longitud = 500
                .Llave = "0"
                .Nombre = fieldName
                .O_Dato = "0"c
                .Oculto = "1"
                .Plantilla = TemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112

                .Insert()
            End With

        End If

        ' The schema is changed only if at least one column was missing. A book whose detail table
        ' already has every column skips the database write here, even if template records were
        ' inserted above.
        If SQLAlterTable.Trim <> String.Empty Then

            ' GetDetailTableName resolves the physical detail table from BookName, using this
            ' object's ConnectionString.
            Dim maestra As New CLS_MAESTRA With {.ConnectionString = ConnectionString}
            ' Example result: "ALTER TABLE <detail table> ADD CANTIDAD decimal(18, 5), ADD TOTAL
            ' decimal(18, 5)". All missing columns go out in one statement.
            SQLQuery = "ALTER TABLE " & maestra.GetDetailTableName(BookName) & " " & SQLAlterTable

            Try
                ' Executes on this object's connection. It passes Nothing for the two remaining
                ' arguments.
                ExecuteNonQuery(SQLQuery, Nothing, Nothing)
            Catch ex As Exception
                ' The new exception's message holds the full statement, a line break and the
                ' original message. The original exception object is not attached to it.
                Throw New Exception(String.Format("Error al actualizar la estructura del libro: {0}{1}{2}", SQLQuery.ToString(), vbCrLf, ex.Message))
            End Try

        End If

        ' Nothing converts to 0 for the Integer return type. This is the same value the early
        ' exits return.
        Return Nothing

    End Function

#End Region



#End Region

End Class
