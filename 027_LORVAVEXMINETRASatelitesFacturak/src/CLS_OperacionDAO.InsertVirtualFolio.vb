' Seeds the detail-section ('D') field definitions of one template and, in the same pass, adds
' missing virtual columns to a document's detail table. Each block names one field and appends a
' SELECT fragment to strVirtualFields when the schema from GetDetailsTableSchema lacks that
' column. It then searches one of three definition stores (CLS_DOC_CVE02, CLS_DOC_GRL01 or
' CLS_Doc_Num03) and inserts a definition only when that search finds nothing. After every block
' has run, the collected fragments go out in one INSERT. A flag set by the first block decides the
' Oculto value of five later definitions, so the block order matters.
Imports LORVAVEX.EVRERA.BSP
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eMANAGER
Imports LORVAVEX.MINETRA.CoreFoundation.Translator
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak
Imports LORVAVEX.MINETRA.CoreFoundation.eWAY.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eWAY
Imports LORVAVEX.EVRERA.eCfdi.Supports
Imports LORVAVEX.Facturacion.Extractor.Pyme


Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const LK_NO As String = "LK_NO"
    ''' <summary>
    ''' LK_NO and LK_SI are the two text values written into the Llave, Oculto and SoloLectura
    ''' properties of the definitions below. Each holds its own name as text. Only the IIf
    ''' expressions near the end choose between them at run time, based on l_blnLastLetterInserted.
    ''' Every other block hard-codes one or the other.
    ''' </summary>
    Private Const LK_SI As String = "LK_SI"


    ''' <summary>
    ''' Returns lngDT, which no statement assigns, so every path yields 0, including the three early
    ''' exits. Callers get the method's effect from the rows it writes, not from the return value.
    ''' a_strCveDoc selects the detail table whose schema and physical name are read.
    ''' a_intTemplateId keys every definition lookup and insert, and is copied into Cve_Doc,
    ''' TemplateId and Plantilla alike.
    ''' </summary>
    Private Function InsertVirtualFolio(ByVal a_strCveDoc As String, ByVal a_intTemplateId As Integer) As Integer
        Dim lngDT As Integer

        ' strFieldFolio and strFieldOriginal are shared by every block. The first holds the
        ' current field's name and the second that field's SELECT fragment. Each block overwrites
        ' both before reading them, so a block's values never carry into the next.
        Dim strFieldFolio As String
        Dim strFieldOriginal As String
        Dim l_strSQL As String
        ' strVirtualFields collects the fragments of every field whose column is missing from the
        ' detail schema. It starts empty, only grows by concatenation, and is read once, by the
        ' final INSERT.
        Dim strVirtualFields As String

        ' Each store uses two objects. primaryDAO01 carries only the search keys (Nombre, Cve_Doc,
        ' Tipo_Sec) for CLS_Doc_Num03.SimpleHelp_FindBy. cls03Folio is a new object filled with
        ' the full definition and inserted when that search returns nothing. GRL01Folio and
        ' DAOGRL01 play the same two roles for CLS_DOC_GRL01.
        Dim cls03Folio As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03

        Dim GRL01Folio As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01

        Dim DAOGRL01 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        Dim primaryDAO01 As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        Dim arrFindGRLs As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01()

        Dim arrFindG As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03()

        ' Set True only when a CVE02 definition is inserted. The first block sets it before anyone
        ' reads it. The last two CVE02 blocks also set it, but they run after every read. So the
        ' five Oculto expressions that read it show the field (LK_NO) when this call created the
        ' Folio_Fac definition, and hide it (LK_SI) when that definition already existed.
        Dim l_blnLastLetterInserted As Boolean = False
        ' entityTemplateField serves both as the search filter and as the record to insert into
        ' CLS_DOC_CVE02. It is replaced with a new instance before each insert. The two CVE02
        ' lookups near the end reuse whichever instance is current instead of creating one.
        Dim entityTemplateField As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
        Dim iListTF As List(Of LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo)
        Dim daoTemplateField As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_DOC_CVE02

        Dim cls As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template

        Dim l_HelpFolioDT As DataTable

        ' GetLastLetter runs for the template before any guard, and its result is not kept. It
        ' therefore runs even when a_intTemplateId is zero or negative and the method is about to
        ' exit.
        cls = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_Template
        cls.GetLastLetter(a_intTemplateId)
        strVirtualFields = String.Empty
        ' The Columns collection of this schema table is the only test of whether a fragment is
        ' needed. A column already present is never added again, whatever the definition stores
        ' hold.
        l_HelpFolioDT = GetDetailsTableSchema(a_strCveDoc)

        ' The version query runs on the system connection string. The final INSERT uses
        ' Me.ConnectionString, so the two statements may reach different databases.
        Dim strSQLServerRelease As String = "SELECT dbo.GET_MSSQL_VERSION() AS Version"
        Dim SQLServerRelease As String = ""
        ' Any failure of the version query is discarded, and SQLServerRelease keeps the value it
        ' was declared with. How that value is classified is left entirely to
        ' MOD_Funciones.SQLIsLowerThan2005.
        Try
            SQLServerRelease = CStr(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(strSQLServerRelease, LORVAVEX.EVRERA.[GLOBAL].CONFIG.SystemConnectionString))
        Catch ex As Exception
        End Try

        ' Only the P_UNIT, Cve_Obs, IdMv and CveAlm blocks read isLowerThan2005. It switches their
        ' fragments between source columns and literals; no definition depends on it.
        Dim isLowerThan2005 As Boolean = MOD_Funciones.SQLIsLowerThan2005(SQLServerRelease)

        ' The three guards return 0 before any definition or row is written: no schema table, a
        ' schema with no columns, or a non-positive template id. The version query and
        ' GetLastLetter have already run at that point.
        If l_HelpFolioDT Is Nothing Then
            Exit Function
        End If
        If l_HelpFolioDT.Columns.Count <= 0 Then
            Exit Function
        End If
        If a_intTemplateId <= 0 Then
            Exit Function
        End If

        ' Folio_Fac is the only definition in the method with a help (HelpId from
        ' CLS_ProductoDAO.GetProductosHelp) and a product binding table. It is also the only
        ' insert that sets l_blnLastLetterInserted before that flag is read.
        strFieldFolio = "Folio_Fac"
        ' Each fragment is a complete SELECT that aliases one RFCE24 column to the field name;
        ' here A1_X3 becomes Folio_Fac. The fragment is later spliced, unchanged, into the
        ' INSERT's select list, so any text put here reaches the database as written.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]"
        l_strSQL = String.Empty

        'BEG CLAVE PRODUCTO
        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            ' The IIf emits the bare fragment when nothing has been collected yet, and a comma and
            ' space plus the fragment otherwise. Example: if the schema lacks both Folio_Fac and
            ' Descripcion, strVirtualFields ends up as the Folio_Fac fragment, then ", ", then the
            ' Descripcion fragment. Both IIf branches are strings, so evaluating both has no side
            ' effect.
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' The schema check above and the lookup below are independent. A field whose column exists
        ' still gets a definition if none is stored, and a stored definition does not stop a
        ' fragment for a missing column. The CVE02 filter sets FieldName, TemplateId and
        ' SectionType 'D'.
        daoTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_DOC_CVE02
        entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
        entityTemplateField.FieldName = strFieldFolio
        entityTemplateField.TemplateId = a_intTemplateId
        entityTemplateField.SectionType = "D"c
        iListTF = daoTemplateField.SimpleHelp_FindBy(entityTemplateField)

        ' Both a Nothing result and an empty list lead to the insert. A single match suppresses
        ' it, so running the method again for the same template adds no second copy of any field
        ' this lookup matches.
        If iListTF Is Nothing OrElse iListTF.Count = 0 Then
            ' A new instance is built for the insert, so the record stored is exactly what the
            ' lines below set and not the filter object. Description is fixed to FOLIO, the
            ' binding field is Cpo_Llave, IsKeyField is True and Width is 112. TemplateId is
            ' assigned twice with the same value.
            entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
            entityTemplateField.HelpId = CLS_ProductoDAO.GetProductosHelp
            entityTemplateField.BindingField = "Cpo_Llave"
            entityTemplateField.Coord_X = 0
            entityTemplateField.Coord_Y = 0
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Description = "FOLIO"
            ' Documentation receives l_strSQL, which was reset to empty just above. Every
            ' Documentation or Documentacion assignment in the method reads either this variable
            ' or a literal, and l_strSQL is never given any other text.
            entityTemplateField.Documentation = l_strSQL
            entityTemplateField.TabIndex = 0
            entityTemplateField.FieldName = strFieldFolio
            entityTemplateField.IsMandatory = False
            entityTemplateField.Hide = False
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Definitive = True
            ' GetBindingProductos receives Cpo_Llave for both arguments. The Descripcion and
            ' Num_Medida blocks call it the same way with their own names.
            entityTemplateField.BindingTable = CLS_ProductoDAO.GetBindingProductos("Cpo_Llave", "Cpo_Llave")
            entityTemplateField.IsKeyField = True
            entityTemplateField.SectionType = "D"c
            entityTemplateField.Width = 112
            daoTemplateField.Insert(entityTemplateField)
            ' Recording the insert here is what lets the five later Oculto expressions choose
            ' LK_NO.
            l_blnLastLetterInserted = True

        End If
        'END CLAVE PRODUCTO

        'BEG DESCRIPCION PRODUCTO
        strFieldFolio = "Descripcion"
        ' Descripcion maps ART_DES from RFCE24. Unlike the Folio_Fac fragment, this one ends with
        ' a line break, which makes no difference once the fragments are joined.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[ART_DES]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' The filter object is rebuilt instead of reused, so values set on the Folio_Fac record
        ' (HelpId, BindingTable, IsKeyField) do not reach this lookup.
        entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
        entityTemplateField.FieldName = strFieldFolio
        entityTemplateField.TemplateId = a_intTemplateId
        entityTemplateField.SectionType = "D"c
        iListTF = daoTemplateField.SimpleHelp_FindBy(entityTemplateField)

        If iListTF Is Nothing OrElse iListTF.Count = 0 Then

            ' Descripcion goes into the same CVE02 store as Folio_Fac, but as a mandatory non-key
            ' field with HelpId 0, Length 100 and TabIndex 8. Its insert leaves
            ' l_blnLastLetterInserted unchanged.
            entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
            entityTemplateField.HelpId = 0
            entityTemplateField.BindingField = "Descripcion"
            entityTemplateField.Coord_X = 0
            entityTemplateField.Coord_Y = 0
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Description = strFieldFolio
            entityTemplateField.Documentation = l_strSQL
            entityTemplateField.TabIndex = 8
            entityTemplateField.IsKeyField = False
            entityTemplateField.FieldName = strFieldFolio
            entityTemplateField.IsMandatory = True
            entityTemplateField.Length = 100
            entityTemplateField.Hide = False
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Definitive = True
            entityTemplateField.BindingTable = CLS_ProductoDAO.GetBindingProductos("Descripcion", "Descripcion")
            entityTemplateField.SectionType = "D"c
            entityTemplateField.Width = 112
            daoTemplateField.Insert(entityTemplateField)

        End If

        'END DESCRIPCION PRODUCTO
        'BEG PRECIO UNITARIO

        strFieldFolio = "P_UNIT"
        ' P_UNIT reads PRECIO1 when SQLIsLowerThan2005 reports true and ART_PRE otherwise. The
        ' multi-line literal keeps its line break and leading spaces inside the fragment;
        ' String.Format only puts the field name into {0}.
        If isLowerThan2005 Then
            strFieldOriginal = String.Format("SELECT [{0}]=[PRECIO1]
                                   FROM   [RFCE24]", strFieldFolio)
        Else
            strFieldOriginal = String.Format("SELECT [{0}]=[ART_PRE]
                                   FROM   [RFCE24]", strFieldFolio)
        End If

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' From here, text-like fields are checked against CLS_DOC_GRL01 through its shared
        ' SimpleHelp_FindBy, which returns an array. The filter sets Nombre, Cve_Doc (holding the
        ' template id) and Tipo_Sec 'D'.
        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        ' A Nothing array and a zero-length array are treated alike and lead to the insert; any
        ' existing match skips it.
        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' The populated object inserts itself through its own Insert method. P_UNIT is stored
            ' hidden (Oculto LK_SI) and non-key, with Dato_Gen repeating its name, Rel_Def '1',
            ' Idx_Tab 10, Width 112 and an empty Cmp_Binding.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .Documentacion = l_strSQL
                .Idx_Tab = 10
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Rel_Def = "1"c
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END PRECIO UNITARIO
        'BEG NUM_MEDIDA
        strFieldFolio = "Num_Medida"
        ' Num_Medida reads A1_X3, the same source column as Folio_Fac, under its own alias.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' Unlike P_UNIT, Num_Medida is visible (Oculto LK_NO) and has O_Dato '1', Longitud
            ' 1000, Width 400 and an empty Dato_Gen. Its Cmp_Binding and binding table both point
            ' to Num_Medida.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = "Num_Medida"
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 12
                .Llave = LK_NO
                .Longitud = 1000
                .Nombre = strFieldFolio
                .O_Dato = "1"c
                .Oculto = LK_NO
                .Plantilla = a_intTemplateId
                .Rel_Def = "1"c
                ' Tab_Bng takes the result of GetBindingProductos for Num_Medida. Every other
                ' GRL01 block in the method sets Tab_Bng to 0.
                .Tab_Bng = CLS_ProductoDAO.GetBindingProductos("Num_Medida", "Num_Medida")
                .Tipo_Sec = "D"c
                .Width = 400
                .Insert()
            End With
        End If
        'END NUM_MEDIDA
        'BEG MONTO
        strFieldFolio = "Monto"
        ' Monto reads A1_X4. Most numeric fields after it read the same column under their own
        ' alias, so their fragments differ only in the alias.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' Numeric fields go through CLS_Doc_Num03. Its shared SimpleHelp_FindBy is filtered by
        ' Nombre, Cve_Doc and Tipo_Sec 'D' and returns an array; a Nothing or empty result leads
        ' to the insert.
        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Monto is visible (Oculto LK_NO) with O_Num '1', Idx_Tab 4, Width 112, and Dato_Num
            ' equal to its name. It sets no DefValue, Formula, OrdenCalculo or Totalizable, so
            ' those keep whatever a new CLS_Doc_Num03 holds.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .Documentacion = l_strSQL
                .Idx_Tab = 4
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "1"c
                .Oculto = LK_NO
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = ""
                .Width = 112
                .Insert()
            End With
        End If
        'END MONTO

        strFieldFolio = ""
        ' This block follows the same order as the named ones: build the fragment, test the
        ' schema, search Num03, then insert on no match. Every property comes from strFieldFolio
        ' as assigned just above.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' This is the only Num03 definition that fills Cmp_Binding and Tab_Bng from
            ' strFieldFolio through GetBindingProductos, and the only one that sets Rel_Def.
            ' Dato_Num is left empty, and Idx_Tab is 16.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = strFieldFolio
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 16
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "1"c
                .Oculto = LK_NO
                .Plantilla = a_intTemplateId
                .Rel_Def = "1"c
                .Tab_Bng = CLS_ProductoDAO.GetBindingProductos(strFieldFolio, strFieldFolio)
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If

        'BEG DESC_1
        strFieldFolio = "Desc_1"
        ' Desc_1, Desc_2 and Desc_3 all read A1_X4 and are stored as hidden, read-only numeric
        ' fields (Oculto and SoloLectura LK_SI) with DefValue 0 and an empty Formula.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Desc_1 uses Idx_Tab 56 and OrdenCalculo 0, is not Totalizable, and does not set
            ' ActualizaChecka; each of these differs from Desc_2 and Desc_3.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = 0
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 56
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_SI
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END DESC_1
        'BEG DESC_2
        strFieldFolio = "Desc_2"
        ' Desc_2 keeps Desc_1's source column and hidden, read-only settings and changes only the
        ' definition values set in its insert.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Desc_2 differs from Desc_1 in Idx_Tab 60, OrdenCalculo 1, Totalizable True and
            ' ActualizaChecka True.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = 0
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 60
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 1
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_SI
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If
        'END DESC_2

        strFieldFolio = ""
        ' The block after Desc_2 inserts the same hidden, read-only settings as Desc_1, but with
        ' Idx_Tab 60, the same value as Desc_2, and Dato_Num set from strFieldFolio.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .DefValue = 0
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 60
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_SI
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If

        'BEG DESC_3
        strFieldFolio = "Desc_3"
        ' Desc_3 completes the trio of A1_X4 fragments with its own alias.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Desc_3 matches Desc_2 except for Idx_Tab 64 and OrdenCalculo 2.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = 0
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 64
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 2
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_SI
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If
        'END DESC_3
        'BEG TOTAL
        strFieldFolio = "Total"
        ' Total reads A1_X4 like the other numeric fields.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Total is visible (Oculto LK_NO) but read-only (SoloLectura LK_SI), with O_Num '1',
            ' Totalizable True, OrdenCalculo 1, Dato_Num equal to its name and Idx_Tab 68. Two
            ' later unnamed Num03 blocks also use Idx_Tab 68.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 68
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "1"c
                .Oculto = LK_NO
                .OrdenCalculo = 1
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_SI
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END TOTAL
        'BEG CUENTA_CONT_PROD
        strFieldFolio = "Cuenta_Cont_Prod"
        ' Cuenta_Cont_Prod reads A1_X3 and is checked in the GRL01 store.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' Cuenta_Cont_Prod is stored as a hidden GRL01 field with Idx_Tab 450 and Width 400.
            ' Unlike P_UNIT, its Dato_Gen is empty and it sets no Rel_Def.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 450
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400
                .Insert()
            End With
        End If
        'END CUENTA_CONT_PROD
        'BEG IDX_IVA
        strFieldFolio = "IdMxImpuesto3"
        ' From IdMxImpuesto3 (Idx_Tab 460) to the GRL01 block at 585, Idx_Tab rises by five per
        ' block across both stores. A new field placed in this run needs a value outside it, or it
        ' will share one.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' IdMxImpuesto3 is hidden but editable (Oculto LK_SI, SoloLectura LK_NO), with
            ' DefValue "0.00" as a string, Dato_Num equal to its name, and an empty Letra.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 460
                .Letra = String.Empty
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END IDX_IVA
        'BEG PORC_IVA
        strFieldFolio = "PORC_IVA"
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' PORC_IVA repeats IdMxImpuesto3's settings, except that Idx_Tab is 465.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 465
                .Letra = String.Empty
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END PORC_IVA

        'BEG CVE_OBS
        strFieldFolio = "Cve_Obs"
        ' For Cve_Obs, IdMv and CveAlm, a true result from SQLIsLowerThan2005 gives a fragment
        ' that reads PRECIO1 from RFCE24. Otherwise the fragment has no FROM and yields an empty
        ' string literal under the field name; for example, SELECT [Cve_Obs] = ''.
        If isLowerThan2005 Then
            strFieldOriginal = String.Format("SELECT [{0}]=[PRECIO1]
                                   FROM   [RFCE24]", strFieldFolio)
        Else
            strFieldOriginal = "SELECT [" & strFieldFolio & "] = ''"
        End If
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' Cve_Obs is stored as a hidden GRL01 text field, with Dato_Gen equal to its name,
            ' Width 400 and Idx_Tab 470.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .Documentacion = l_strSQL
                .Idx_Tab = 470
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400
                .Insert()
            End With
        End If
        'END CVE_OBS

        'BEG ID_MV
        strFieldFolio = "IdMv"
        ' IdMv uses the same version switch as Cve_Obs, so both depend on the same earlier check.
        If isLowerThan2005 Then
            strFieldOriginal = String.Format("SELECT [{0}]=[PRECIO1]
                                   FROM   [RFCE24]", strFieldFolio)
        Else
            strFieldOriginal = "SELECT [" & strFieldFolio & "] = ''"
        End If
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' IdMv's definition matches Cve_Obs's except for Idx_Tab 475.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .Documentacion = l_strSQL
                .Idx_Tab = 475
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400
                .Insert()
            End With
        End If
        'END ID_MV

        'BEG CVE_ALM
        strFieldFolio = "CveAlm"
        ' CveAlm is the third field whose fragment depends on the server check.
        If isLowerThan2005 Then
            strFieldOriginal = String.Format("SELECT [{0}]=[PRECIO1]
                                   FROM   [RFCE24]", strFieldFolio)
        Else
            strFieldOriginal = "SELECT [" & strFieldFolio & "] = ''"
        End If
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' CveAlm's definition matches Cve_Obs's except for Idx_Tab 480.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .Documentacion = l_strSQL
                .Idx_Tab = 480
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 400
                .Insert()
            End With
        End If
        'END CVE_ALM

        'BEG NUM_DOC
        strFieldFolio = "NumDoc"
        ' NumDoc's fragment is the empty literal in every case; it does not read isLowerThan2005.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = ''"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' NumDoc has Width 4000, the largest width in the method, an empty Dato_Gen and
            ' Idx_Tab 485.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 485
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 4000
                .Insert()
            End With
        End If
        'END NUM_DOC

        'BEG NUM_MOV
        strFieldFolio = "NumMov"
        ' Several GRL01 fragments use this pattern: NumMov, SerieDoi, FolioDoi, SerieInvo,
        ' FacturaOriginal, FacturaCredito, Num_Bultos, Peso_Bruto, Tipo_Mov and one unnamed block.
        ' Each aliases a bare NumMov with no FROM clause, and only the alias changes.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' NumMov is hidden and non-key, with Width 112, an empty Dato_Gen and Idx_Tab 490.
            ' SerieDoi, FolioDoi and SerieInvo repeat these values with Idx_Tab 495, 500 and 505.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 490
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END NUM_MOV

        'BEG SERIE_DOI
        strFieldFolio = "SerieDoi"
        ' SerieDoi takes the NumMov-based fragment under its own alias.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 495
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END SERIE_DOI

        'BEG FOLIO_DOI
        strFieldFolio = "FolioDoi"
        ' FolioDoi takes the NumMov-based fragment under its own alias.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END FOLIO_DOI
        'BEG SERIE_INVO
        strFieldFolio = "SerieInvo"
        ' SerieInvo is the last of the NumMov-pattern fields without a Longitud value.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 505
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END SERIE_INVO

        'BEG FOLIO_INVO
        strFieldFolio = "Folio_INVO"
        ' Folio_INVO starts a run of Num03 fields that all read A1_X4: Folio_INVO, SeriePedi,
        ' SerieOrig, SerieCred and NumPorDevo, then TrasladoValor, DescuentoCond, ObservacionAdd,
        ' CveMBrOf and one unnamed block.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Each field in that run is inserted hidden but editable, with DefValue "0.00", an
            ' empty Dato_Num and Formula, OrdenCalculo 0 and Totalizable False. Folio_INVO takes
            ' Idx_Tab 510.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 510
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END FOLIO_INVO
        'BEG SERIE_PEDI 
        strFieldFolio = "SeriePedi"
        ' SeriePedi repeats the Folio_INVO settings with Idx_Tab 515.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 515
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END  SERIE_PEDI
        'BEG SERIE_ORIG
        strFieldFolio = "SerieOrig"
        ' SerieOrig repeats the Folio_INVO settings with Idx_Tab 520.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 520
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END SERIE_ORIG
        'BEG SERIE_CRED
        strFieldFolio = "SerieCred"
        ' SerieCred repeats the Folio_INVO settings with Idx_Tab 525.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 525
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END SERIE_CRED
        'BEG NUM_POR_DEVO
        strFieldFolio = "NumPorDevo"
        ' NumPorDevo repeats the Folio_INVO settings with Idx_Tab 530, before the run switches to
        ' GRL01 fields.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 530
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END NUM_POR_DEVO
        'BEG FACTURA_ORIGEN
        strFieldFolio = "FacturaOriginal"
        ' FacturaOriginal returns to the GRL01 store with the NumMov-based fragment.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' FacturaOriginal adds Longitud 500 to the otherwise identical hidden GRL01 settings.
            ' FacturaCredito, Num_Bultos, Peso_Bruto and Tipo_Mov repeat this, with Idx_Tab 540 to
            ' 555.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 535
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END FACTURA_ORIGEN
        'BEG FACTURA_CREDITO
        strFieldFolio = "FacturaCredito"
        ' FacturaCredito follows FacturaOriginal's pattern.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 540
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END FACTURA_CREDITO
        'BEG NUM_BULTOS
        strFieldFolio = "Num_Bultos"
        ' Num_Bultos follows FacturaOriginal's pattern.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 545
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END NUM_BULTOS
        'BEG PESO_BRUTO
        strFieldFolio = "Peso_Bruto"
        ' Peso_Bruto follows FacturaOriginal's pattern.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 550
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END PESO_BRUTO
        'BEG TIPO_MOV
        strFieldFolio = "Tipo_Mov"
        ' Tipo_Mov closes this group of GRL01 fields with Longitud 500.
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 555
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If
        'END TIPO_MOV
        'BEG TRASLADO_VALOR
        strFieldFolio = "TrasladoValor"
        ' TrasladoValor resumes the hidden, editable Num03 settings used from Folio_INVO on, with
        ' Idx_Tab 560.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 560
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END TRASLADO_VALOR

        'BEG DESCUENTO_COND
        strFieldFolio = "DescuentoCond"
        ' DescuentoCond uses the same Num03 settings with Idx_Tab 565.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 565
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END DESCUENTO_COND

        'BEG OBSERVACION_ADD
        strFieldFolio = "ObservacionAdd"
        ' ObservacionAdd uses the same Num03 settings with Idx_Tab 570.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 570
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END OBSERVACION_ADD

        'BEG CVE_MBROOF
        strFieldFolio = "CveMBrOf"
        ' CveMBrOf uses the same Num03 settings with Idx_Tab 575.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 575
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If
        'END CVE_MBROOF

        strFieldFolio = ""
        ' This unnamed Num03 block repeats those settings with Idx_Tab 580.
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = l_strSQL
                .Formula = String.Empty
                .Idx_Tab = 580
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If

        ' The matching unnamed GRL01 block uses Longitud 500 and Idx_Tab 585, the last value of
        ' the run of fives.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "] = NumMov"
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = ""
                .Documentacion = l_strSQL
                .Idx_Tab = 585
                .Longitud = 500
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = "0"c
                .Oculto = LK_SI
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Insert()
            End With
        End If

        ' From here on, l_strSQL is not reset and the blocks set Documentacion to a literal
        ' instead, until the block at Idx_Tab 68 resets the variable for the last four blocks.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]"

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' This GRL01 definition sets DefValue to String.Empty, Longitud 50, Idx_Tab 1 and
            ' ActualizaChecka to an empty string. Cmp_Binding is assigned twice with the same
            ' value.
            With DAOGRL01
                .C_Dato = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .DefValue = String.Empty
                .Documentacion = ""
                .Idx_Tab = 1
                .Llave = LK_NO
                .Longitud = 50
                .Nombre = strFieldFolio
                ' IIf returns Object, so CChar converts whichever string was chosen. For any CFD
                ' version other than CFDI40, CChar takes the first character of "0.00", giving
                ' '0'. This line dereferences MOD_General.gGeneralConfig whenever the insert runs,
                ' so that object has to be set by then.
                .O_Dato = CChar(IIf(MOD_General.gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40, "", "0.00"))
                ' Example: if the first block inserted the Folio_Fac definition in this same call,
                ' Oculto is LK_NO and the field is shown. If Folio_Fac was already stored, Oculto
                ' is LK_SI and the field stays hidden.
                .Oculto = CStr(IIf(l_blnLastLetterInserted, LK_NO, LK_SI))
                .Plantilla = a_intTemplateId
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .Cmp_Binding = String.Empty
                .ActualizaChecka = ""
                .Insert()
            End With
        End If

        ' The next GRL01 block also uses the CFD-version O_Dato and the flag-driven Oculto.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]"

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        GRL01Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
        GRL01Folio.Nombre = strFieldFolio
        GRL01Folio.Cve_Doc = a_intTemplateId
        GRL01Folio.Tipo_Sec = "D"c

        arrFindGRLs = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01.SimpleHelp_FindBy(GRL01Folio)

        If arrFindGRLs Is Nothing OrElse arrFindGRLs.Length = 0 Then
            DAOGRL01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_DOC_GRL01
            ' This second version-dependent GRL01 block does not set C_Dato or Longitud. It does
            ' set SoloLectura LK_NO and Idx_Tab 5, and otherwise mirrors the block before it.
            With DAOGRL01
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Gen = strFieldFolio
                .DefValue = String.Empty
                .Documentacion = ""
                .Idx_Tab = 5
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Dato = CChar(IIf(MOD_General.gGeneralConfig.CFDVersion = LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.Facturak.CLS_GeneralConfigInfo.eCFDVersion.CFDI40, "", "0.00"))
                .Oculto = CStr(IIf(l_blnLastLetterInserted, LK_NO, LK_SI))
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Width = 112
                .ActualizaChecka = ""
                .Insert()
            End With
        End If

        ' Three Num03 blocks follow whose Oculto also depends on l_blnLastLetterInserted.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' The first of those three Num03 blocks has Idx_Tab 28, DefValue String.Empty,
            ' Totalizable True and ActualizaChecka True. It is one of the Num03 blocks from here
            ' on that do not set C_Num.
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = String.Empty
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 28
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = CStr(IIf(l_blnLastLetterInserted, LK_NO, LK_SI))
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .Totalizable = True
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' The second flag-driven Num03 block has Idx_Tab 36.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' This block has DefValue "0.00" and an empty Formula literal, and is also totalizable
            ' and ActualizaChecka.
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = ""
                .Idx_Tab = 36
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = CStr(IIf(l_blnLastLetterInserted, LK_NO, LK_SI))
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Totalizable = True
                .Insert()
            End With
        End If

        ' The third flag-driven Num03 block has Idx_Tab 32.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' This block sets ActualizaChecka but not Totalizable, so Totalizable keeps whatever a
            ' new CLS_Doc_Num03 holds.
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 32
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = CStr(IIf(l_blnLastLetterInserted, LK_NO, LK_SI))
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' From here the Num03 blocks hide the field in every case (Oculto LK_SI) and are no longer
        ' tied to the flag.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Each of these always-hidden blocks sets DefValue "0.00", SoloLectura LK_NO and
            ' ActualizaChecka True, and none sets Totalizable. They differ only in Idx_Tab: 41
            ' here, then 37, 49, 45, 57, 53, 65 and 61.
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 41
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 37.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 37
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 49.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 49
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 45.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 45
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 57.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 57
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 53.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 53
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 65.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 65
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' This block repeats the always-hidden settings with Idx_Tab 61.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            With cls03Folio
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = ""
                .DefValue = "0.00"
                .Documentacion = ""
                .Formula = String.Empty
                .Idx_Tab = 61
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 0
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Valida = String.Empty
                .Width = 112
                .ActualizaChecka = True
                .Insert()
            End With
        End If

        ' l_strSQL is reset here, and this block and the three after it read it again for their
        ' documentation text.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = String.Empty

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' Like Total, this definition uses Idx_Tab 68 and is totalizable. Unlike Total, it is
            ' hidden and editable, has OrdenCalculo 2 and O_Num '0', and takes Dato_Num from
            ' strFieldFolio.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .Documentacion = l_strSQL
                .Formula = ""
                .Idx_Tab = 68
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 2
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = True
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If

        ' The next two blocks return to the CVE02 store with the A1_X3 fragment pattern used by
        ' Folio_Fac.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]"
        l_strSQL = ""

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' This lookup reuses entityTemplateField as last assigned: the record built for
        ' Descripcion if that insert ran, or its filter object otherwise. Only FieldName,
        ' TemplateId and SectionType are overwritten, so any other properties still on that object
        ' are passed to SimpleHelp_FindBy unchanged.
        entityTemplateField.FieldName = strFieldFolio
        entityTemplateField.TemplateId = a_intTemplateId
        entityTemplateField.SectionType = "D"c
        iListTF = daoTemplateField.SimpleHelp_FindBy(entityTemplateField)

        If iListTF Is Nothing OrElse iListTF.Count = 0 Then
            ' The insert builds a hidden (Hide True), non-mandatory key field with no help,
            ' binding or ActualizaChecka. It sets l_blnLastLetterInserted, but no later statement
            ' reads the flag, so the Oculto values already written are not affected.
            entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
            entityTemplateField.Coord_X = 0
            entityTemplateField.Coord_Y = 0
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Description = ""
            entityTemplateField.Documentation = l_strSQL
            entityTemplateField.TabIndex = 0
            entityTemplateField.FieldName = strFieldFolio
            entityTemplateField.IsMandatory = False
            entityTemplateField.Hide = True
            entityTemplateField.Definitive = True
            entityTemplateField.IsKeyField = True
            entityTemplateField.SectionType = "D"c
            entityTemplateField.Width = 112
            entityTemplateField.ActualizaChecka = False
            daoTemplateField.Insert(entityTemplateField)
            l_blnLastLetterInserted = True
        End If

        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X3]" & vbCrLf &
                           "FROM   [RFCE24]"
        l_strSQL = ""

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        ' This lookup again reuses the current instance: the one created just above if that insert
        ' ran, otherwise the same earlier object.
        entityTemplateField.FieldName = strFieldFolio
        entityTemplateField.TemplateId = a_intTemplateId
        entityTemplateField.SectionType = "D"c
        iListTF = daoTemplateField.SimpleHelp_FindBy(entityTemplateField)

        ' The insert repeats the previous CVE02 block's settings and also sets the flag, which
        ' nothing reads afterwards.
        If iListTF Is Nothing OrElse iListTF.Count = 0 Then
            entityTemplateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TemplateFieldInfo
            entityTemplateField.Coord_X = 0
            entityTemplateField.Coord_Y = 0
            entityTemplateField.TemplateId = a_intTemplateId
            entityTemplateField.Description = ""
            entityTemplateField.Documentation = l_strSQL
            entityTemplateField.TabIndex = 0
            entityTemplateField.FieldName = strFieldFolio
            entityTemplateField.IsMandatory = False
            entityTemplateField.Hide = True
            entityTemplateField.Definitive = True
            entityTemplateField.IsKeyField = True
            entityTemplateField.SectionType = "D"c
            entityTemplateField.Width = 112
            entityTemplateField.ActualizaChecka = False
            daoTemplateField.Insert(entityTemplateField)
            l_blnLastLetterInserted = True
        End If

        ' The last Num03 block resets l_strSQL with a literal instead of String.Empty; the result
        ' is the same.
        strFieldFolio = ""
        strFieldOriginal = "SELECT [" & strFieldFolio & "]=[A1_X4]" & vbCrLf &
                           "FROM   [RFCE24]" & vbCrLf
        l_strSQL = ""

        If Not l_HelpFolioDT.Columns.Contains(strFieldFolio) Then
            strVirtualFields &= IIf(strVirtualFields.Trim = String.Empty, strFieldOriginal, ", " & strFieldOriginal)
        End If

        primaryDAO01 = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
        primaryDAO01.Nombre = strFieldFolio
        primaryDAO01.Cve_Doc = a_intTemplateId
        primaryDAO01.Tipo_Sec = "D"c

        arrFindG = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03.SimpleHelp_FindBy(primaryDAO01)

        If arrFindG Is Nothing OrElse arrFindG.Length = 0 Then
            cls03Folio = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_Doc_Num03
            ' The last Num03 definition matches the previous Idx_Tab 68 block except that
            ' Totalizable is False.
            With cls03Folio
                .C_Num = 0
                .Cmp_Binding = String.Empty
                .Coord_X = 0
                .Coord_Y = 0
                .Cve_Doc = a_intTemplateId
                .Dato_Num = strFieldFolio
                .Documentacion = l_strSQL
                .Formula = ""
                .Idx_Tab = 68
                .Letra = ""
                .Llave = LK_NO
                .Nombre = strFieldFolio
                .O_Num = "0"c
                .Oculto = LK_SI
                .OrdenCalculo = 2
                .Plantilla = a_intTemplateId
                .SoloLectura = LK_NO
                .Tab_Bng = 0
                .Tipo_Sec = "D"c
                .Totalizable = False
                .Valida = String.Empty
                .Width = 112
                .Insert()
            End With
        End If

        ' The INSERT runs only if at least one fragment was collected, so a detail table that
        ' already has every checked column receives no row.
        If (Not strVirtualFields.Trim = String.Empty) Then

            ' CLS_MAESTRA resolves the physical detail table for a_strCveDoc. Its connection
            ' string is copied from this object, so the table-name lookup and the INSERT use the
            ' same database.
            Dim clsX As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            clsX = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
            clsX.ConnectionString = Me.ConnectionString

            ' The statement names two target columns, CLAVE_REVISION and A1_S1, then selects an
            ' empty string followed by every collected fragment joined by ", ". Example: on a
            ' newer server with only Cve_Obs missing, the statement ends with SELECT '', SELECT
            ' [Cve_Obs] = ''.
            Dim strSQLSTRUC As String = "INSERT INTO [" & clsX.GetDetailTableName(a_strCveDoc) & "]
                ([CLAVE_REVISION],[A1_S1]) " & " SELECT '', " & strVirtualFields

            Try

                ' The statement runs through this object's ExecuteNonQuery, with Nothing for both
                ' remaining arguments.
                Me.ExecuteNonQuery(strSQLSTRUC, Nothing, Nothing)

            Catch Exep As Exception
                ' Any failure is rethrown as a plain Exception. Its message holds the fixed text,
                ' the full statement, a line break and the original message, so the caller sees
                ' exactly what was sent; calling ToString on a String returns the same text.
                Throw New Exception(String.Format("An error was ocurred while attempting to update the records from a folio. The VirtualFields are not inserted{0}{1}{2}", strSQLSTRUC.ToString, vbCrLf, Exep.Message))
            End Try

        End If

        ' The definitions and the detail row are already written by this point, and the value
        ' returned here is 0.
        Return lngDT

    End Function
End Class
