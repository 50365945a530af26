' Brings one document's header table and its field-definition records up to a fixed set of ten
' extra fields: three text fields and seven decimal fields. For each field it does two separate
' checks: whether the column is in the table schema, and whether a field record already exists for
' the document. A missing record is inserted at once. Missing columns are gathered into one
' comma-separated list, and one ALTER TABLE statement runs at the end using the ConnectionString
' inherited from CLS_BaseDataObject. A field whose column and record both exist is left alone, so
' the method can be called again for the same table and document.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA.DataAccess

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject


#Region "Agrego columnas necesarios"
    ''' <summary>
    ''' cTabla names the table whose header schema is read and altered, and Cve_Doc is the document
    ''' key stamped on every new field record. The ten blocks below run in a fixed order, and that
    ''' order is the order of the columns in the final ADD list. No statement in the body assigns
    ''' the function's result.
    ''' </summary>
    Private Function AgregaCampos(cTabla As String, ByVal Cve_Doc As Integer) As Integer
        ' The schema is used only to test column names with Columns.Contains. Rows in it are never
        ' read.
        Dim dt As DataTable = MOD_Funciones.GetHeaderTableSchema(cTabla)
        Dim cadena As String = String.Empty
        ' If no schema comes back, the method does nothing: it makes no lookups, inserts no
        ' records and runs no ALTER statement.
        If Not dt Is Nothing Then
            ' An empty schema or a Cve_Doc of zero or less also skips all the work. So a positive
            ' Cve_Doc is required before any field record is created or any column is added.
            If dt.Columns.Count > 0 AndAlso Cve_Doc > 0 Then
                ' Each of these arrays is reused by every lookup of its kind. Each block
                ' overwrites it before reading it, so no result carries over from one field to the
                ' next.
                Dim q() As CLS_DOC_GRL01 = Nothing
                Dim qNum() As CLS_Doc_Num03 = Nothing

                ' no_Campo and Cadena_existe are reused by all three text-field blocks. Each block
                ' changes the field name and rebuilds the definition before its own checks.
                Dim no_Campo As String = "Sit_Impresion"
                ' The brackets around the name keep it a plain identifier in the generated SQL.
                ' The VARCHAR length of 200 matches the Longitud of 200 given to the matching
                ' field record below.
                Dim Cadena_existe As String = "[" & no_Campo & "] VARCHAR(200) NULL"
                ' The column check and the record check that follows are independent. A table that
                ' already has the column can still get a new field record, and a table without the
                ' column gets the column even when the record already exists.
                If Not dt.Columns.Contains(no_Campo) Then
                    ' The comma goes in only from the second definition on. Every part
                    ' appended is non-blank, so a blank cadena means nothing has been added
                    ' yet. Example: with Sit_Impresion and OCR both missing, cadena becomes
                    ' "[Sit_Impresion] VARCHAR(200) NULL,[OCR] VARCHAR(200) NULL".
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existe, "," & Cadena_existe)
                End If
                ' The probe object sets only Nombre and Cve_Doc. Those are the values this block
                ' relies on to find an existing record for this field and document.
                Dim campo_datos As New CLS_DOC_GRL01
                campo_datos.Nombre = no_Campo
                campo_datos.Cve_Doc = Cve_Doc
                ' q is treated the same whether the lookup returns Nothing or an empty array.
                ' Either result leads to the insert below.
                q = CLS_DOC_GRL01.SimpleHelp_FindBy(campo_datos)
                If q Is Nothing OrElse q.Length = 0 Then
                    ' The record gets the field's name in both Nombre and Dato_Gen, and Cve_Doc in
                    ' both Cve_Doc and Plantilla. Every other value is a fixed literal shared by
                    ' all three text fields.
                    Dim elDato As New CLS_DOC_GRL01
                    With elDato
                        .C_Dato = 0
                        .Cmp_Binding = String.Empty
                        ' All three text fields get the same position (46, 291), tab index 120 and
                        ' width 700. Their values differ only in the field name.
                        .Coord_X = 46
                        .Coord_Y = 291
                        .Cve_Doc = Cve_Doc
                        .Dato_Gen = "Sit_Impresion"
                        .DefValue = String.Empty
                        .Documentacion = String.Empty
                        .Idx_Tab = 120
                        .Llave = "N"
                        ' This length matches the VARCHAR(200) in the column definition for this
                        ' field.
                        .Longitud = 200
                        .Nombre = no_Campo
                        .O_Dato = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Width = 700
                        ' The insert happens here, before the ALTER statement at the end of the
                        ' method. If that statement fails, the records already inserted by these
                        ' blocks stay in place.
                        .Insert()
                    End With
                End If


                ' Same steps as the Sit_Impresion block, with only the field name changed. If
                ' Sit_Impresion was missing, this definition is appended after a comma.
                no_Campo = "OCR"
                Cadena_existe = "[" & no_Campo & "] VARCHAR(200) NULL"
                If Not dt.Columns.Contains(no_Campo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existe, "," & Cadena_existe)
                End If
                ' A new probe is created, not the previous one reused, so only this field's Nombre
                ' and this Cve_Doc are set on it.
                campo_datos = New CLS_DOC_GRL01
                campo_datos.Nombre = no_Campo
                campo_datos.Cve_Doc = Cve_Doc
                q = CLS_DOC_GRL01.SimpleHelp_FindBy(campo_datos)
                If q Is Nothing OrElse q.Length = 0 Then
                    Dim elDato As New CLS_DOC_GRL01
                    With elDato
                        .C_Dato = 0
                        .Cmp_Binding = String.Empty
                        .Coord_X = 46
                        .Coord_Y = 291
                        .Cve_Doc = Cve_Doc
                        .Dato_Gen = "OCR"
                        .DefValue = String.Empty
                        .Documentacion = String.Empty
                        .Idx_Tab = 120
                        .Llave = "N"
                        .Longitud = 200
                        .Nombre = no_Campo
                        .O_Dato = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Width = 700
                        .Insert()
                    End With
                End If


                ' Last of the three text fields. It follows the same pattern, and its column comes
                ' after OCR in the ADD list.
                no_Campo = "Serie_Acreditacion"
                Cadena_existe = "[" & no_Campo & "] VARCHAR(200) NULL"
                If Not dt.Columns.Contains(no_Campo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existe, "," & Cadena_existe)
                End If
                campo_datos = New CLS_DOC_GRL01
                campo_datos.Nombre = no_Campo
                campo_datos.Cve_Doc = Cve_Doc
                q = CLS_DOC_GRL01.SimpleHelp_FindBy(campo_datos)
                If q Is Nothing OrElse q.Length = 0 Then
                    Dim elDato As New CLS_DOC_GRL01
                    With elDato
                        .C_Dato = 0
                        .Cmp_Binding = String.Empty
                        .Coord_X = 46
                        .Coord_Y = 291
                        .Cve_Doc = Cve_Doc
                        .Dato_Gen = "Serie_Acreditacion"
                        .DefValue = String.Empty
                        .Documentacion = String.Empty
                        .Idx_Tab = 120
                        .Llave = "N"
                        .Longitud = 200
                        .Nombre = no_Campo
                        .O_Dato = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Width = 700
                        .Insert()
                    End With
                End If

                'Checking if we should create new fields
                Dim no_NumCampo As String = "Clave_Otra_Tasa_IVA"
                ' The decimal fields use DECIMAL(15,2) NULL in place of VARCHAR(200) NULL. Like
                ' the text columns, they are added as nullable.
                Dim Cadena_existeNum As String = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                ' Decimal fields are looked up and stored through CLS_Doc_Num03 instead of
                ' CLS_DOC_GRL01, with the same Nombre plus Cve_Doc probe.
                Dim campo_datosNum As New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    ' The decimal record has no Longitud or C_Dato. It sets Letra, Valida and a
                    ' DefValue of "0" in place of the empty default given to the text fields.
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        ' Most decimal fields share position (633, 225), tab index 104 and width
                        ' 112. The Ieps_RetencionP and Serie_Numeros_Acreditados blocks change
                        ' some of these values.
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Clave_Otra_Tasa_IVA"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        ' Valida is "REQUERIDO" only for Clave_Otra_Tasa_IVA, Pago_Cooperativa and
                        ' Total_Impuestos_Trasladados. The other four decimal fields leave it
                        ' empty.
                        .Valida = "REQUERIDO"
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Repeats the Clave_Otra_Tasa_IVA block with a new name. The only other difference
                ' is that Valida is left empty here.
                no_NumCampo = "Iva_RetencionP"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Iva_RetencionP"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = String.Empty
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Another copy of the decimal pattern: new column if missing, new record if
                ' missing, empty Valida.
                no_NumCampo = "IvaRetenido"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "IvaRetenido"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = String.Empty
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Same pattern again. Like Clave_Otra_Tasa_IVA, this field is marked "REQUERIDO".
                no_NumCampo = "Pago_Cooperativa"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Pago_Cooperativa"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = "REQUERIDO"
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Same decimal pattern, with empty Valida and the shared default layout values.
                no_NumCampo = "TasaOCuotaIEPS"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "TasaOCuotaIEPS"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = String.Empty
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Same decimal pattern, with Valida set to "REQUERIDO".
                no_NumCampo = "Total_Impuestos_Trasladados"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Total_Impuestos_Trasladados"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        .Idx_Tab = 104
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = "REQUERIDO"
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Same decimal pattern, except that the record below uses tab index 310 instead of
                ' 104.
                no_NumCampo = "Ieps_RetencionP"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        .Coord_Y = 225
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Ieps_RetencionP"
                        .DefValue = "0"
                        .Documentacion = String.Empty
                        ' This is the one decimal field with tab index 310. Its position and width
                        ' stay the same as the fields above.
                        .Idx_Tab = 310
                        .Letra = "false_"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = String.Empty
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' Last field checked, so when its column is missing its definition is the final
                ' entry in the ADD list.
                no_NumCampo = "Serie_Numeros_Acreditados"
                Cadena_existeNum = "[" & no_NumCampo & "] DECIMAL(15,2) NULL"
                If Not dt.Columns.Contains(no_NumCampo) Then
                    cadena &= IIf(cadena.Trim = String.Empty, Cadena_existeNum, "," & Cadena_existeNum)
                End If
                campo_datosNum = New CLS_Doc_Num03
                campo_datosNum.Nombre = no_NumCampo
                campo_datosNum.Cve_Doc = Cve_Doc
                qNum = CLS_Doc_Num03.SimpleHelp_FindBy(campo_datosNum)
                If qNum Is Nothing OrElse qNum.Length = 0 Then
                    Dim elDatoNum As New CLS_Doc_Num03
                    With elDatoNum
                        .Cmp_Binding = String.Empty
                        .Coord_X = 633
                        ' This field differs from the shared decimal layout in three places:
                        ' Coord_Y 265, tab index 315, and filled-in Documentacion and Letra text.
                        .Coord_Y = 265
                        .Cve_Doc = Cve_Doc
                        .Dato_Num = "Serie_Numeros_Acreditados"
                        .DefValue = "0"
                        .Documentacion = "Numero de Folio Acreditado"
                        .Idx_Tab = 315
                        .Letra = "Folios ala Derecha"
                        .Llave = "N"
                        .Nombre = no_NumCampo
                        .O_Num = "0"c
                        .Oculto = "F"
                        .Plantilla = Cve_Doc
                        .Tab_Bng = 0
                        .Tipo_Sec = "E"c
                        .Valida = String.Empty
                        .Width = 112
                        .Insert()
                    End With
                End If

                ' A blank cadena means every one of the ten columns already exists, so no
                ' statement is sent. Example: if only OCR and IvaRetenido are missing, cadena is
                ' "[OCR] VARCHAR(200) NULL,[IvaRetenido] DECIMAL(15,2) NULL".
                If cadena.Trim <> String.Empty Then
                    ' The CLS_MAESTRA instance is used only to turn cTabla into the table name for
                    ' the statement. It is given this DAO's connection string before that call.
                    Dim maestra As New CLS_MAESTRA
                    maestra.ConnectionString = ConnectionString
                    ' One ALTER TABLE statement adds all the gathered columns at once, on the same
                    ' connection string used to build it. With the example above, it reads "Alter
                    ' Table <name> Add [OCR] VARCHAR(200) NULL,[IvaRetenido] DECIMAL(15,2) NULL".
                    SqlHelper.ExecuteNonQuery("Alter Table " & maestra.GetHeaderTableName(cTabla) & " Add " & cadena, ConnectionString)
                End If
            End If
        End If
    End Function
#End Region


End Class
