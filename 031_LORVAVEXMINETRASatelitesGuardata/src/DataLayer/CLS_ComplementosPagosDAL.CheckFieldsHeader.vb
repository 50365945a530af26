' Adds a fixed set of columns to a book's header table and registers a matching field definition
' for each in a template: Retencion, TipoFactor, TasaOCuota, Base and Impuesto in one function,
' and Traslado and Base in the other. Each check function reads the header table's column layout
' once through GetHeaderTableSchema. Then, field by field, it looks up the template's definition
' by name and template id and fills in fixed layout properties. When the definition has no stored
' id, it adds any missing column with ALTER TABLE and then inserts the definition. Text fields use
' CLS_DOC_GRL01 records, while the numeric Base field uses CLS_Doc_Num03, which also gets the
' letter that follows the template's last letter. The schema snapshot is never reloaded, so every
' existence check in a call sees the columns as they were when the call began.
Imports System.Data.SqlClient
Imports System.Web
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Partial Public Class CLS_ComplementosPagosDAL
    Inherits Facturak.CLS_BaseDataObject

    ''' <summary>
    ''' Works through five fields in a fixed order against the header table of BookName and the
    ''' template TemplateId. The blocks share Cadena, CmpName, CmpDef and CmpDoc, and each block
    ''' overwrites them before using them, so the order matters only for what those variables hold
    ''' when a later step reads them.
    ''' </summary>
    Private Function CheckFieldsHeaderComPagRet(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        'validación para la versión del motor de sql
        Dim DtSchema As DataTable = GetHeaderTableSchema(BookName)
        Dim Cadena As String
        Dim iRow As Integer
        Dim CmpName As String
        Dim CmpDef As String
        Dim CmpDoc As String
        Dim NewFields As String = ""
        Dim SQlVersion As String = "9.02"
        ' The server's product version is read with SERVERPROPERTY. If the query throws, the
        ' exception is swallowed and SQlVersion keeps its initial value.
        Cadena = "SELECT CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
        Try
            SQlVersion = SqlHelper.ExecuteScalar(Cadena, CONFIG.SystemConnectionString, 9999)
        Catch ex As Exception

        End Try
        Dim oTemplate As New eBook.DataLayer.CLS_Template
        ' Letra starts as the template's last letter, or "A" when GetLastLetter returns null or an
        ' empty string. It is then replaced by whatever GetNextLetter returns for it. Only the
        ' numeric Base definition receives this value.
        Dim Letra As String = oTemplate.GetLastLetter(TemplateId)
        If String.IsNullOrEmpty(Letra) Then Letra = "A"
        Letra = PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(Letra)

        Dim oConfig As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
        Dim GCfg As Facturak.Entity.CLS_GeneralConfigInfo = oConfig.GetGeneralConfig


        ' A null schema, a schema with no columns, or a TemplateId of zero or less skips every
        ' field, and nothing is written. GetHeaderTableSchema returns Nothing for a blank BookName
        ' or a blank header table name, so those cases also end here.
        If Not DtSchema Is Nothing AndAlso DtSchema.Columns.Count > 0 AndAlso TemplateId > 0 Then
            Dim i As Integer = 0
            CmpName = "Retencion"
            ' CmpDef is pasted verbatim after ALTER TABLE ... ADD. The brackets quote the column
            ' name, so for this field the script ends in "ADD [Retencion] nvarchar(100)".
            CmpDef = "[" & CmpName & "] nvarchar(100)"
            CmpDoc = "Retencion del Pago"

            ' This check builds NewFields. The ALTER TABLE below runs only when Id_Dato01 is 0 and
            ' the column is not already in the schema.
            If Not DtSchema.Columns.Contains(CmpName) Then
                ' NewFields grows as a comma-separated list of definitions. For example, if
                ' Retencion and TipoFactor are both missing, after the second block it reads
                ' "[Retencion] nvarchar(100), [TipoFactor] nvarchar(100)". The first entry gets no
                ' leading comma because NewFields is still blank at that point.
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If


            Dim oRecord As New CLS_DOC_GRL01
            oRecord.Nombre = CmpName
            oRecord.Cve_Doc = TemplateId
            ' The search object carries only Nombre and Cve_Doc, so matches are per field name
            ' within this template. When several records match, only the first is used. A null or
            ' empty result leads to a fresh record.
            Dim oRecList As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(oRecord)
            If (oRecList Is Nothing) OrElse (oRecList.Length = 0) Then
                ' The fresh record does not keep the Nombre and Cve_Doc set for the search. Both
                ' are assigned again inside the With block below.
                oRecord = New CLS_DOC_GRL01
            Else
                oRecord = oRecList(0)
            End If
            ' Whether the record was found or just created, every property below is overwritten
            ' with fixed values. Any layout stored earlier for this field is therefore replaced in
            ' memory.
            With oRecord
                .C_Dato = 0
                .Cmp_Binding = ""
                .Coord_X = 5
                .Coord_Y = 20
                .Cve_Doc = TemplateId
                .Dato_Gen = CmpName
                .O_Dato = "0"
                .Documentacion = CmpDoc
                .F_Obs = "0"
                .Idx_Tab = 4
                .Llave = "No"
                .Longitud = 100
                .Nombre = CmpName
                .Oculto = "No"
                .Plantilla = TemplateId
                .Rel_Def = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "E"
                .Width = 200
                .ActualizaChecka = "Si"
                .Nom_Col = CmpName
                ' A record found with a nonzero Id_Dato01 skips this branch. Nothing else in the
                ' method saves it, so the assignments above stay in memory only.
                If .Id_Dato01 = 0 Then
                    Try
                        ' Contains is checked against the schema read at the start of the call,
                        ' not against the live table.
                        If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                            Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                            ' The header table name is resolved through this object's
                            ' ConnectionString, but the ALTER itself runs on
                            ' CONFIG.SystemConnectionString.
                            mDAL.ConnectionString = ConnectionString
                            Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                            ' The column is added before the definition is inserted, unless it is
                            ' already in the header table.
                            Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                            SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                        End If
                    Catch ex As Exception
                        ' The new message holds the text last assigned to Cadena plus the original
                        ' message. If the failure happens before Cadena is reassigned, for example
                        ' inside GetHeaderTableName, the script shown is the previous one. For the
                        ' first field, that is the version query.
                        Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                    End Try
                    ' Insert runs only after a successful or skipped ALTER. If Insert fails, the new column
                    ' stays in the header table.
                    .Insert()
                End If
            End With

            i = 0
            ' TipoFactor repeats the Retencion steps with its own name and description and a
            ' Coord_Y of 100.
            CmpName = "TipoFactor"
            CmpDef = "[" & CmpName & "] nvarchar(100)"
            CmpDoc = "Tipo Factor del Pago"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If


            ' A new search object is built, so the record filled for the previous field is not
            ' reused as the search object.
            oRecord = New CLS_DOC_GRL01
            oRecord.Nombre = CmpName
            oRecord.Cve_Doc = TemplateId
            oRecList = CLS_DOC_GRL01.SimpleHelp_FindBy(oRecord)
            If (oRecList Is Nothing) OrElse (oRecList.Length = 0) Then
                oRecord = New CLS_DOC_GRL01
            Else
                oRecord = oRecList(0)
            End If
            With oRecord
                .C_Dato = 0
                .Cmp_Binding = ""
                .Coord_X = 5
                .Coord_Y = 100
                .Cve_Doc = TemplateId
                .Dato_Gen = CmpName
                .O_Dato = "0"
                .Documentacion = CmpDoc
                .F_Obs = "0"
                .Idx_Tab = 4
                .Llave = "No"
                .Longitud = 100
                .Nombre = CmpName
                .Oculto = "No"
                .Plantilla = TemplateId
                .Rel_Def = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "E"
                .Width = 200
                .ActualizaChecka = "Si"
                .Nom_Col = CmpName
                If .Id_Dato01 = 0 Then
                    Try
                        ' As in every block, the name is checked against DtSchema, so a column
                        ' added earlier in this same call is not seen here. Each field has a
                        ' distinct name, so that never causes a repeated ALTER within one call.
                        If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                            Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                            mDAL.ConnectionString = ConnectionString
                            Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                            Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                            SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                        End If
                    Catch ex As Exception
                        Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                    End Try
                    ' If the ALTER above throws, the wrapped exception leaves the method before
                    ' this Insert, so no definition is written for TipoFactor. The later fields
                    ' are not processed either.
                    .Insert()
                End If
            End With

            i = 0
            ' TasaOCuota follows the same steps, placed at a Coord_Y of 120.
            CmpName = "TasaOCuota"
            CmpDef = "[" & CmpName & "] nvarchar(100)"
            CmpDoc = "Tasa O Cuota del Pago"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If


            oRecord = New CLS_DOC_GRL01
            oRecord.Nombre = CmpName
            oRecord.Cve_Doc = TemplateId
            oRecList = CLS_DOC_GRL01.SimpleHelp_FindBy(oRecord)
            If (oRecList Is Nothing) OrElse (oRecList.Length = 0) Then
                oRecord = New CLS_DOC_GRL01
            Else
                oRecord = oRecList(0)
            End If
            With oRecord
                .C_Dato = 0
                .Cmp_Binding = ""
                .Coord_X = 5
                .Coord_Y = 120
                .Cve_Doc = TemplateId
                .Dato_Gen = CmpName
                .O_Dato = "0"
                .Documentacion = CmpDoc
                .F_Obs = "0"
                .Idx_Tab = 4
                .Llave = "No"
                .Longitud = 100
                .Nombre = CmpName
                .Oculto = "No"
                .Plantilla = TemplateId
                .Rel_Def = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "E"
                .Width = 200
                .ActualizaChecka = "Si"
                .Nom_Col = CmpName
                If .Id_Dato01 = 0 Then
                    Try
                        If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                            Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                            mDAL.ConnectionString = ConnectionString
                            Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                            Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                            SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                        End If
                    Catch ex As Exception
                        Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                    End Try
                    ' A failure here ends the call, so Base and Impuesto are left unchecked until
                    ' the next run.
                    .Insert()
                End If
            End With


            ' Base is a float column, and its definition is kept in CLS_Doc_Num03 rather than
            ' CLS_DOC_GRL01. CmpDoc is not reassigned for it and still holds the TasaOCuota
            ' description, but the block below uses CmpName for Documentacion.
            CmpName = "Base"
            CmpDef = "[" & CmpName & "] float"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If

            Dim oNumRecord As New CLS_Doc_Num03
            oNumRecord.Nombre = CmpName
            oNumRecord.Cve_Doc = TemplateId
            Dim oNUmRecList As CLS_Doc_Num03() = CLS_Doc_Num03.SimpleHelp_FindBy(oNumRecord)
            ' Unlike the text fields, an existing numeric definition is left untouched. The
            ' properties are filled, and an Insert is considered, only when the search returns
            ' null or an empty array.
            If (oNUmRecList Is Nothing) OrElse (oNUmRecList.Length = 0) Then
                oNumRecord = New CLS_Doc_Num03
                With oNumRecord
                    .Cmp_Binding = ""
                    .Coord_X = 5
                    .Coord_Y = 80
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Base"
                    .DefValue = "0"
                    .Documentacion = CmpName
                    .Idx_Tab = 104
                    ' Letra is the value computed once at the top of the function.
                    .Letra = Letra
                    .Llave = "No"
                    .Nombre = CmpName
                    .O_Num = "0"
                    .C_Num = "0"
                    .Oculto = "No"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"
                    .Valida = ""
                    .Width = 112
                    .Nom_Col = CmpName
                    .ActualizaChecka = True
                    ' Id_Num is read from a record just created with New. Whether Insert runs
                    ' therefore depends on the value the CLS_Doc_Num03 constructor gives it.
                    If .Id_Num = 0 Then
                        Try
                            If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                                Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                                mDAL.ConnectionString = ConnectionString
                                Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                                Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                                SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                            End If
                        Catch ex As Exception
                            Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                        End Try
                        ' When the Base column already exists in the table but no definition was
                        ' found, the ALTER is skipped and only this Insert runs.
                        .Insert()
                    End If
                End With

            End If

            i = 0
            ' Impuesto, the last field of this function, uses the text-field steps at a Coord_Y of
            ' 160.
            CmpName = "Impuesto"
            CmpDef = "[" & CmpName & "] nvarchar(100)"
            CmpDoc = "Impuesto del Pago"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If


            oRecord = New CLS_DOC_GRL01
            oRecord.Nombre = CmpName
            oRecord.Cve_Doc = TemplateId
            ' The search is again per name and template, so an Impuesto definition in another
            ' template does not count as found.
            oRecList = CLS_DOC_GRL01.SimpleHelp_FindBy(oRecord)
            If (oRecList Is Nothing) OrElse (oRecList.Length = 0) Then
                oRecord = New CLS_DOC_GRL01
            Else
                oRecord = oRecList(0)
            End If
            With oRecord
                .C_Dato = 0
                .Cmp_Binding = ""
                .Coord_X = 5
                .Coord_Y = 160
                .Cve_Doc = TemplateId
                .Dato_Gen = CmpName
                .O_Dato = "0"
                .Documentacion = CmpDoc
                .F_Obs = "0"
                .Idx_Tab = 4
                .Llave = "No"
                .Longitud = 100
                .Nombre = CmpName
                .Oculto = "No"
                .Plantilla = TemplateId
                .Rel_Def = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "E"
                .Width = 200
                .ActualizaChecka = "Si"
                .Nom_Col = CmpName
                ' A failure in this last block still leaves in place any column added and
                ' definition inserted for the earlier fields.
                If .Id_Dato01 = 0 Then
                    Try
                        If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                            Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                            mDAL.ConnectionString = ConnectionString
                            Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                            Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                            SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                        End If
                    Catch ex As Exception
                        Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                    End Try
                    .Insert()
                End If
            End With

        End If 'Termina la validación del esquema
    End Function
    ''' <summary>
    ''' Runs the same guard, lookup and ALTER-then-Insert order as CheckFieldsHeaderComPagRet, but
    ''' for two fields: Traslado as text at a Coord_Y of 140, and Base as a float at a Coord_Y of
    ''' 120.
    ''' </summary>
    Private Function CheckFieldsHeaderComPagTras(ByVal BookName As String, ByVal TemplateId As Integer) As Integer
        'validación para la versión del motor de sql
        Dim DtSchema As DataTable = GetHeaderTableSchema(BookName)
        Dim Cadena As String
        Dim iRow As Integer
        Dim CmpName As String
        Dim CmpDef As String
        Dim CmpDoc As String
        Dim NewFields As String = ""
        Dim SQlVersion As String = "9.02"
        Cadena = "SELECT CAST(SERVERPROPERTY('productversion') AS VARCHAR)"
        Try
            ' A failure of the version query is swallowed, and SQlVersion keeps its initial value.
            SQlVersion = SqlHelper.ExecuteScalar(Cadena, CONFIG.SystemConnectionString, 9999)
        Catch ex As Exception

        End Try
        Dim oTemplate As New eBook.DataLayer.CLS_Template
        ' Letra is computed here exactly as in the other check function, defaulting to "A" before
        ' GetNextLetter, and only the Base definition receives it.
        Dim Letra As String = oTemplate.GetLastLetter(TemplateId)
        If String.IsNullOrEmpty(Letra) Then Letra = "A"
        Letra = PROCNASA.BusinessLayer.CLS_AlphaNumericCodes.GetNextLetter(Letra)

        Dim oConfig As New LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.CLS_GeneralConfigBAL
        Dim GCfg As Facturak.Entity.CLS_GeneralConfigInfo = oConfig.GetGeneralConfig


        ' Nothing is written unless the schema has at least one column and TemplateId is positive.
        If Not DtSchema Is Nothing AndAlso DtSchema.Columns.Count > 0 AndAlso TemplateId > 0 Then
            Dim i As Integer = 0
            CmpName = "Traslado"
            CmpDef = "[" & CmpName & "] nvarchar(100)"
            CmpDoc = "Traslado del Pago"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If


            Dim oRecord As New CLS_DOC_GRL01
            oRecord.Nombre = CmpName
            oRecord.Cve_Doc = TemplateId
            ' Only the first match for Nombre and Cve_Doc is used. A found record has all
            ' properties overwritten below but is saved only when its Id_Dato01 is 0.
            Dim oRecList As CLS_DOC_GRL01() = CLS_DOC_GRL01.SimpleHelp_FindBy(oRecord)
            If (oRecList Is Nothing) OrElse (oRecList.Length = 0) Then
                oRecord = New CLS_DOC_GRL01
            Else
                oRecord = oRecList(0)
            End If
            With oRecord
                .C_Dato = 0
                .Cmp_Binding = ""
                .Coord_X = 5
                .Coord_Y = 140
                .Cve_Doc = TemplateId
                .Dato_Gen = CmpName
                .O_Dato = "0"
                .Documentacion = CmpDoc
                .F_Obs = "0"
                .Idx_Tab = 4
                .Llave = "No"
                .Longitud = 100
                .Nombre = CmpName
                .Oculto = "No"
                .Plantilla = TemplateId
                .Rel_Def = "0"
                .Tab_Bng = 0
                .Tipo_Sec = "E"
                .Width = 200
                .ActualizaChecka = "Si"
                .Nom_Col = CmpName
                ' The ALTER and Insert run only when Id_Dato01 is 0, as in the withheld-tax check.
                ' An existing column with no definition skips the ALTER and only the definition
                ' is inserted.
                If .Id_Dato01 = 0 Then
                    Try
                        If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                            Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                            mDAL.ConnectionString = ConnectionString
                            Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                            Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                            SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                        End If
                    Catch ex As Exception
                        ' The message carries the script in Cadena. Before the ALTER is built,
                        ' Cadena still holds the version query.
                        Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                    End Try
                    .Insert()
                End If
            End With


            CmpName = "Base"
            ' Base is shared with the other check function. Whichever runs first for a template
            ' creates the column and definition, and the other then finds the definition and
            ' leaves it as is.
            CmpDef = "[" & CmpName & "] float"

            If Not DtSchema.Columns.Contains(CmpName) Then
                NewFields &= IIf(NewFields.Trim = "", CmpDef, ", " & CmpDef)
            End If

            Dim oNumRecord As New CLS_Doc_Num03
            oNumRecord.Nombre = CmpName
            oNumRecord.Cve_Doc = TemplateId
            Dim oNUmRecList As CLS_Doc_Num03() = CLS_Doc_Num03.SimpleHelp_FindBy(oNumRecord)
            ' As in the other function, an existing Base definition is not changed, so its Coord_Y
            ' stays whatever the first writer set: 80 from one function, 120 from this one.
            If (oNUmRecList Is Nothing) OrElse (oNUmRecList.Length = 0) Then
                oNumRecord = New CLS_Doc_Num03
                With oNumRecord
                    .Cmp_Binding = ""
                    .Coord_X = 5
                    .Coord_Y = 120
                    .Cve_Doc = TemplateId
                    .Dato_Num = "Base"
                    .DefValue = "0"
                    .Documentacion = CmpName
                    .Idx_Tab = 104
                    .Letra = Letra
                    .Llave = "No"
                    .Nombre = CmpName
                    .O_Num = "0"
                    .C_Num = "0"
                    .Oculto = "No"
                    .Plantilla = TemplateId
                    .Tab_Bng = 0
                    .Tipo_Sec = "E"
                    .Valida = ""
                    .Width = 112
                    .Nom_Col = CmpName
                    .ActualizaChecka = True
                    ' The column is added only when the snapshot lacks it. The definition is then
                    ' inserted whether or not the ALTER ran.
                    If .Id_Num = 0 Then
                        Try
                            If Not String.IsNullOrWhiteSpace(CmpDef) AndAlso Not DtSchema.Columns.Contains(CmpName) Then
                                Dim mDAL As New eBook.DataLayer.CLS_MAESTRA
                                mDAL.ConnectionString = ConnectionString
                                Dim HeaderTable As String = mDAL.GetHeaderTableName(BookName)
                                Cadena = String.Format("ALTER TABLE {0} ADD {1}", HeaderTable, CmpDef)
                                SqlHelper.ExecuteNonQuery(Cadena, CONFIG.SystemConnectionString, 9999)
                            End If
                        Catch ex As Exception
                            Throw New Exception(String.Format("Error: Al intentar ejecutar el siguiente script: {0}{1}{2}", Cadena, vbCrLf, ex.Message))
                        End Try
                        .Insert()
                    End If
                End With

            End If

        End If 'Termina la validación del esquema
    End Function
    ''' <summary>
    ''' Returns the column layout of the table that CLS_MAESTRA maps BookName to, as a DataTable
    ''' with no rows. The check functions use only its Columns collection. A null or blank BookName,
    ''' or a null or blank table name, returns Nothing rather than an empty table.
    ''' </summary>
    Public Function GetHeaderTableSchema(ByVal BookName As String) As DataTable
        Dim Cadena As String
        Dim result As DataTable = Nothing

        Try
            GetHeaderTableSchema = Nothing

            If BookName IsNot Nothing AndAlso
               BookName.Trim <> "" Then
                Dim DAL As eBOOK.DataLayer.CLS_MAESTRA
                Dim sHeaderTable As String
                DAL = New eBOOK.DataLayer.CLS_MAESTRA
                sHeaderTable = DAL.GetHeaderTableName(BookName)
                ' A blank name from GetHeaderTableName leaves result as Nothing, which the check
                ' functions treat the same as a missing schema.
                If sHeaderTable IsNot Nothing AndAlso
                   sHeaderTable.Trim <> "" Then
                    ' The condition 1>2 is never true, so the query returns no rows, but the
                    ' DataTable still lists every column of the table, which is all
                    ' Columns.Contains needs. The table name is inserted into the text exactly as
                    ' GetHeaderTableName returned it.
                    Cadena = String.Format("SELECT * FROM {0} WHERE (1>2)", sHeaderTable)
                    result = SqlHelper.ExecuteDatatable(Cadena, CONFIG.SystemConnectionString)
                End If
            End If

            GetHeaderTableSchema = result
        Catch ex As Exception
            ' Any failure, such as a missing table or a failed connection, reaches the caller. The
            ' check functions call this outside any Try, so they stop before touching any field.
            Throw ex
        End Try
    End Function
End Class

End Namespace
