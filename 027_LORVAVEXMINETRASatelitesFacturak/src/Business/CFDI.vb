' Three business classes wrap catalog data-layer objects, and all three follow one pattern.
' ExisteEnCatalogo loads the catalog table from the DAL into a field on first use and filters it
' by key. GetTemplateFieldCollection builds the field list that GetBookStructure packs into an
' eBook book definition. VerifyData and GetData write or download a workbook into the current
' directory, read its first sheet and delete the file. The payment-method and currency classes
' also link their catalog's help entry to a field on each series book's template. No call order is
' required, but a loaded catalog table is reused for the life of the instance while it has rows.
Imports LORVAVEX.MINETRA.CoreFoundation

Namespace Business

    Public Class CLS_CFDIMetodoPagoBAL
        ''' <summary>
        ''' Passed as the book version to the CLS_BookStructure constructor. It is separate from the
        ''' template's own Version string set in GetBookStructure.
        ''' </summary>
        Public Const m_Version As String = "4.4.5.9"
        ''' <summary>
        ''' Used both as the book's header table name and as the template description. BookInfo.Name
        ''' repeats the same text as a literal, so renaming one without the other makes them differ.
        ''' </summary>
        Public Const m_BookName As String = "CFDIMetodoPago"

        ''' <summary>
        ''' Shared by ExisteEnCatalogo, VerifyData and GetSimpleHelpTable.
        ''' GetOrCreateMetodoPagoAyuda builds its own DAL instead.
        ''' </summary>
        Private m_MetodoPagoDAL As DataLayer.CLS_CFDIMetodoPagoDAL = New DataLayer.CLS_CFDIMetodoPagoDAL()
        ''' <summary>
        ''' Nothing until the first ExisteEnCatalogo call fills it from the DAL.
        ''' </summary>
        Private m_CFDIMetodoPago As DataTable


        Public Function ExisteEnCatalogo(ByVal ClaveMetodoPago As String) As Boolean
            ' Reloads when the table was never loaded or came back empty. A non-empty table is
            ' never refreshed, so catalog changes made after the first load are not seen by this
            ' instance.
            If m_CFDIMetodoPago Is Nothing OrElse m_CFDIMetodoPago.Rows.Count <= 0 Then
                m_CFDIMetodoPago = m_MetodoPagoDAL.GetCatalogo()
            End If

            ' Both conditions must hold. For example, key "X" matches only a row whose
            ' id_metodo_pago is X and whose tipo is PPD; a row with id X and any other tipo does
            ' not count. The empty sort string and CurrentRows leave rows in table order and skip
            ' deleted rows.
            Dim ResultFilter As DataRow() = m_CFDIMetodoPago.[Select]([String].Format("id_metodo_pago = '{0}' AND tipo = '{1}' ", ClaveMetodoPago, "PPD"), [String].Empty,
                DataViewRowState.CurrentRows)

            ' DataTable.Select returns an empty array when nothing matches, so the result is True
            ' only for at least one matching row.
            Return ResultFilter IsNot Nothing AndAlso ResultFilter.Length > 0
        End Function

        ''' <summary>
        ''' Defines two editable fields in section E, Id and Nombre, laid out in one column. Any
        ''' failure is rethrown as a plain Exception that carries only the original message.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As eBook.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim Fields As New eBook.BusinessLayer.CLS_Template_Field_Collection()
                Dim lTemplateField As New eBook.BusinessLayer.CLS_Template_Fields()

                Dim vId As New eBook.BusinessLayer.CLS_Template_Fields()
                ' Id sits at (5,5) and Nombre at (5,25), 20 units lower. TabIndex 5 then 10 puts
                ' Id first in tab order.
                vId.Coord_X = 5
                vId.Coord_Y = 5
                vId.Description = "Id"
                vId.FieldName = "Id"
                vId.FieldType = "LongInteger"
                vId.Hide = False
                vId.Length = 50
                vId.Letter = [String].Empty
                vId.Read_Only = False
                vId.SectionType = "E"
                vId.TabIndex = 5
                vId.Width = 112
                vId.ActualizaChecka = True
                Fields.Add(vId)

                Dim vNombre As New eBook.BusinessLayer.CLS_Template_Fields()
                vNombre.Coord_X = 5
                vNombre.Coord_Y = 25
                vNombre.Description = "Nombre"
                vNombre.FieldName = "Nombre"
                vNombre.FieldType = "String"
                vNombre.Hide = False
                vNombre.Length = 100
                vNombre.Letter = [String].Empty
                vNombre.Read_Only = False
                vNombre.SectionType = "E"
                vNombre.TabIndex = 10
                vNombre.Width = 112
                vNombre.ActualizaChecka = True
                Fields.Add(vNombre)

                Return Fields

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Combines a BookInfo and a user template, whose fields come from the overridable
        ''' GetTemplateFieldCollection, with the assembly name and m_Version into one
        ''' CLS_BookStructure. A subclass that overrides the field list changes the template built
        ''' here.
        ''' </summary>
        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Dim ResultBookStructure As eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo()
                BookInfo.Description = "Catalogo de Metodos de Pago SAT"
                ' Descripcion del libro
                BookInfo.IsForModule = True
                ' Libro usado por modulos
                BookInfo.Name = "CFDIMetodoPago"
                ' Nombre del libro
                BookInfo.HeaderTableName = m_BookName

                'Definiendo plantilla del usuario
                Dim UserTemplate As New eBook.BusinessLayer.CLS_Template()
                ' The template is described by m_BookName, the same value used for the header
                ' table name.
                UserTemplate.Description = m_BookName
                ' Descripcion de la plantilla
                UserTemplate.Fields = GetTemplateFieldCollection()
                ' Fields de la plantilla
                UserTemplate.Version = "0.0.1.1"
                ' Vesion de la plantilla, debe actualizarse con cada modificacion, esta se maneja automaticamente cuando se utilizan metodos de actualizacion

                ResultBookStructure = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, m_Version, UserTemplate)
                'Creando Libro
            Catch ex As Exception
                ' The inner exception's message fills the {0} placeholder and the inner exception
                ' is kept, so the original type and stack remain reachable.
                Throw New Exception([String].Format("No se pudo crear existosamente el libro {0}" & vbCrLf & "Archivo BAL/CFDI.vb", ex.Message), ex)
            End Try

            Return ResultBookStructure
        End Function

        ''' <summary>
        ''' Writes the embedded resource bytes to a fixed file in the current directory, reads the
        ''' workbook back and gives its first sheet to the DAL. The path is fixed, so two calls
        ''' running at once use the same file.
        ''' </summary>
        Public Function VerifyData() As Boolean

            Dim fileName As String = IO.Path.Combine(System.Environment.CurrentDirectory, "CFDIMetodoPago.XLSX")
            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fileName, My.Resources.CFDIMetodoPago)
            Dim Info As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(fileName)
            ' The sheet is already in memory as a DataSet, so the file can be removed before the
            ' DAL runs.
            If System.IO.File.Exists(fileName) Then System.IO.File.Delete(fileName)

            ' Each check guards the next one. If there is no DataSet, no table, or a first sheet
            ' with zero rows, the result is False and the DAL is not called.
            If Info IsNot Nothing AndAlso Info.Tables.Count > 0 AndAlso Info.Tables(0) IsNot Nothing AndAlso Info.Tables(0).Rows.Count > 0 Then
                Dim dt As DataTable = Info.Tables(0)
                ' True reports only that a non-empty sheet reached the DAL. The DAL's outcome is
                ' not inspected here, and an exception from it propagates to the caller.
                m_MetodoPagoDAL.VerifyData(dt)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Prefers a freshly downloaded workbook and falls back to the embedded copy when the
        ''' download throws for any reason. Either way, the first sheet is returned and the file is
        ''' deleted.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim fileName As String = "CFDIMetodoPago.XLSX"
            Dim path As String = IO.Path.Combine(System.Environment.CurrentDirectory, fileName)

            ' The download address is built from a fixed base, a key segment and the same file
            ' name used for the local copy.
            Dim url As String = [String].Format("https://descargas.example/{0}/{1}", "DOWNLOAD_KEY_PLACEHOLDER", fileName)
            Dim webClient As System.Net.WebClient = New System.Net.WebClient()
            ' Stays False whenever DownloadFile throws, because the empty Catch swallows the
            ' error.
            Dim Descargado As Boolean = False
            Try
                webClient.DownloadFile(New Uri(url), path)
                Descargado = True
            Catch
            Finally
                ' The client is released whether or not the download succeeded.
                webClient.Dispose()
            End Try

            If Descargado = False Then

                ' This is the same embedded workbook that VerifyData writes, so the caller still
                ' gets a table when offline.
                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(path, My.Resources.CFDIMetodoPago)
            End If

            Dim Info As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(path)
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
            ' Only the first sheet is returned, and the code expects the reader to produce at
            ' least one table.
            Return Info.Tables(0)
        End Function

        ''' <summary>
        ''' For every series, it looks up the series book, gets the payment-method help key from a
        ''' new DAL, finds the IdCFDIMetodoPago field in section E of that book's template, and
        ''' marks it mandatory with default PPD and that help key before saving.
        ''' </summary>
        Public Function GetOrCreateMetodoPagoAyuda()
            Dim l_Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book()
            Dim l_SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()

            For Each serie In l_SerieBAL.GetSeries
                Dim l_book_serie As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = l_Book.GetBook(serie.BookId)
                Dim templateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Dim l_cfdimetodopagoDal As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_CFDIMetodoPagoDAL()
                Dim l_help_key As Integer = 0

                ' The key is fetched again for each series even though the call takes no series
                ' argument. A key of zero or less skips the update for that series.
                l_help_key = l_cfdimetodopagoDal.GetMetodoPagoHelp

                Try
                    If l_help_key > 0 Then
                        templateField.FieldName = "IdCFDIMetodoPago"
                        templateField.SectionType = "E"
                        templateField.TemplateId = l_book_serie.TemplateId
                        ' The partly filled templateField acts as the search example: field name,
                        ' section and template id.
                        Dim TemplateFields As eBook.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(templateField)
                        If TemplateFields IsNot Nothing AndAlso TemplateFields.Count > 0 Then
                            ' Only the first match is updated. Other fields that also match the
                            ' criteria are left unchanged.
                            templateField = TemplateFields.Item(0)
                            templateField.isMandatory = True
                            templateField.DefaultValue = "PPD"
                            templateField.HelpId = l_help_key
                            templateField.Save()
                        End If
                    End If
                Catch ex As Exception
                    ' An exception ends the loop. Series processed earlier keep their saved
                    ' changes.
                    Throw ex
                End Try

            Next

        End Function

        Public Function GetSimpleHelpTable() As DataTable
            ' Assigning to the function name sets its return value, which is the DAL's table
            ' passed through unchanged.
            GetSimpleHelpTable = m_MetodoPagoDAL.GetSimpleHelpTable()
        End Function
    End Class

    ''' <summary>
    ''' Follows the same pattern as the payment-method class for the currency catalog. It adds
    ''' GetMonedas and Decimales for per-currency decimal places.
    ''' </summary>
    Public Class CLS_CFDIMonedaBAL
        Public Const m_Version As String = "4.4.6.0"
        Public Const m_BookName As String = "CFDIMoneda"

        Private m_MonedaDAL As New DataLayer.CLS_CFDIMonedaDAL()
        Private m_Moneda As DataTable

        Public Function ExisteEnCatalogo(ByVal ClaveMoneda As String) As Boolean
            ' Same lazy-load rule as the payment-method class: it loads only when the table is
            ' Nothing or has zero rows.
            If m_Moneda Is Nothing OrElse m_Moneda.Rows.Count <= 0 Then
                m_Moneda = m_MonedaDAL.GetCatalogo()
            End If

            ' A currency counts only if its Moneda column equals the key and its Estatus is
            ' Vigente. For example, a key whose row has any other status returns False.
            Dim ResultFilter As DataRow() = m_Moneda.[Select]([String].Format("Moneda = '{0}' AND Estatus = '{1}' ", ClaveMoneda, "Vigente"), [String].Empty,
                DataViewRowState.CurrentRows)

            Return ResultFilter IsNot Nothing AndAlso ResultFilter.Length > 0
        End Function

        ''' <summary>
        ''' Adds a third field, Clave_Moneda, at (5,50) below Id and Nombre. It shares TabIndex 10
        ''' with Nombre.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As eBook.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim Fields As New eBook.BusinessLayer.CLS_Template_Field_Collection()
                Dim lTemplateField As New eBook.BusinessLayer.CLS_Template_Fields()

                Dim vId As New eBook.BusinessLayer.CLS_Template_Fields()
                vId.Coord_X = 5
                vId.Coord_Y = 5
                vId.Description = "Id"
                vId.FieldName = "Id"
                vId.FieldType = "LongInteger"
                vId.Hide = False
                vId.Length = 50
                vId.Letter = [String].Empty
                vId.Read_Only = False
                vId.SectionType = "E"
                vId.TabIndex = 5
                vId.Width = 112
                vId.ActualizaChecka = True
                Fields.Add(vId)

                Dim vNombre As New eBook.BusinessLayer.CLS_Template_Fields()
                vNombre.Coord_X = 5
                vNombre.Coord_Y = 25
                vNombre.Description = "Nombre"
                vNombre.FieldName = "Nombre"
                vNombre.FieldType = "String"
                vNombre.Hide = False
                vNombre.Length = 100
                vNombre.Letter = [String].Empty
                vNombre.Read_Only = False
                vNombre.SectionType = "E"
                vNombre.TabIndex = 10
                vNombre.Width = 112
                vNombre.ActualizaChecka = True
                Fields.Add(vNombre)

                Dim vMoneda As New eBook.BusinessLayer.CLS_Template_Fields()
                vMoneda.Coord_X = 5
                vMoneda.Coord_Y = 50
                vMoneda.Description = "Clave_Moneda"
                vMoneda.FieldName = "Clave_Moneda"
                vMoneda.FieldType = "String"
                vMoneda.Hide = False
                vMoneda.Length = 100
                vMoneda.Letter = [String].Empty
                vMoneda.Read_Only = False
                vMoneda.SectionType = "E"
                vMoneda.TabIndex = 10
                vMoneda.Width = 112
                vMoneda.ActualizaChecka = True
                Fields.Add(vMoneda)

                Return Fields

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Dim ResultBookStructure As eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo()
                BookInfo.Description = "Catalogo de Moneda SAT"
                ' Descripcion del libro
                BookInfo.IsForModule = True
                ' Libro usado por modulos
                BookInfo.Name = "CFDIMoneda"
                ' Nombre del libro
                BookInfo.HeaderTableName = m_BookName

                'Definiendo plantilla del usuario
                Dim UserTemplate As New eBook.BusinessLayer.CLS_Template()
                UserTemplate.Description = m_BookName
                ' Descripcion de la plantilla
                UserTemplate.Fields = GetTemplateFieldCollection()
                ' Fields de la plantilla
                UserTemplate.Version = "0.0.1.0"
                ' Vesion de la plantilla, debe actualizarse con cada modificacion, esta se maneja automaticamente cuando se utilizan metodos de actualizacion

                ResultBookStructure = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, m_Version, UserTemplate)
                'Creando Libro
            Catch ex As Exception
                ' Same wrapping as the payment-method class. The file label in the message is
                ' identical for both classes.
                Throw New Exception([String].Format("No se pudo crear existosamente el libro {0}" & vbCrLf & "Archivo BAL/CFDI.vb", ex.Message), ex)
            End Try

            Return ResultBookStructure
        End Function

        ''' <summary>
        ''' Same flow as the payment-method VerifyData, using the CFDIMoneda resource and the
        ''' currency DAL.
        ''' </summary>
        Public Function VerifyData() As Boolean

            Dim fileName As String = IO.Path.Combine(System.Environment.CurrentDirectory, "CFDIMoneda.XLSX")
            PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(fileName, My.Resources.CFDIMoneda)
            Dim Info As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(fileName)
            If System.IO.File.Exists(fileName) Then System.IO.File.Delete(fileName)

            If Info IsNot Nothing AndAlso Info.Tables.Count > 0 AndAlso Info.Tables(0) IsNot Nothing AndAlso Info.Tables(0).Rows.Count > 0 Then
                Dim dt As DataTable = Info.Tables(0)
                m_MonedaDAL.VerifyData(dt)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same flow as the payment-method GetData: it downloads CFDIMoneda.XLSX and falls back to
        ''' the embedded resource if the download throws.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim fileName As String = "CFDIMoneda.XLSX"
            Dim path As String = IO.Path.Combine(System.Environment.CurrentDirectory, fileName)

            Dim url As String = [String].Format("https://descargas.example/{0}/{1}", "DOWNLOAD_KEY_PLACEHOLDER", fileName)
            Dim webClient As System.Net.WebClient = New System.Net.WebClient()
            Dim Descargado As Boolean = False
            Try
                webClient.DownloadFile(New Uri(url), path)
                Descargado = True
            Catch
            Finally
                webClient.Dispose()
            End Try

            If Descargado = False Then

                PROCNASA.BusinessLayer.CLS_FileAccess.WriteFile(path, My.Resources.CFDIMoneda)
            End If

            Dim Info As DataSet = PROCNASA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(path)
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
            Return Info.Tables(0)
        End Function

        ''' <summary>
        ''' Creates a new DAL on every call rather than using m_MonedaDAL, and returns whatever list
        ''' that DAL produces.
        ''' </summary>
        Public Function GetMonedas() As List(Of EntityObjects.CLS_CFDIMonedaInfo)
            Dim l_CFDIMonedaDAL As New DataLayer.CLS_CFDIMonedaDAL
            Return l_CFDIMonedaDAL.GetMonedas
        End Function

        ''' <summary>
        ''' Returns the decimal places for the currency whose Clave equals the argument, or 2 when
        ''' none matches. For example, an unknown key gives 2, and a matching entry with Decimales 0
        ''' gives 0.
        ''' </summary>
        Public Function Decimales(ByVal Moneda As String) As Integer
            ' Consulta en LINQ
            Dim l_Decimales As Integer = 2

            ' The new instance is replaced at once by the query result, which is Nothing when no
            ' entry matches.
            Dim l_Moneda As New EntityObjects.CLS_CFDIMonedaInfo
            ' GetMonedas runs on every call, so each lookup reads the full list again through the
            ' DAL. Only the first match is used.
            l_Moneda = (From Mda As EntityObjects.CLS_CFDIMonedaInfo In GetMonedas Where Mda.Clave = Moneda).FirstOrDefault
            If l_Moneda IsNot Nothing Then
                l_Decimales = l_Moneda.Decimales
            End If

            Return l_Decimales
        End Function

        ''' <summary>
        ''' Links the currency help key to the IdCFDIMoneda field of each series template. Unlike
        ''' the payment-method version, it sets only HelpId, with no mandatory flag and no default
        ''' value.
        ''' </summary>
        Public Function GetOrCreateMonedaAyuda()
            Dim l_Book As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book()
            Dim l_SerieBAL As New LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.CLS_SerieBAL()

            For Each serie In l_SerieBAL.GetSeries
                Dim l_book_serie As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_BookInfo = l_Book.GetBook(serie.BookId)
                Dim templateField = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Dim l_cfdimonedaDAL As New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_CFDIMonedaDAL()
                Dim l_help_key As Integer = 0

                ' A key of zero or less leaves that series' template untouched.
                l_help_key = l_cfdimonedaDAL.GetMonedaHelp

                Try
                    If l_help_key > 0 Then
                        templateField.FieldName = "IdCFDIMoneda"
                        templateField.SectionType = "E"
                        templateField.TemplateId = l_book_serie.TemplateId
                        Dim TemplateFields As eBook.BusinessLayer.CLS_Template_Field_Collection = eBook.BusinessLayer.CLS_Template_Fields.FindBy(templateField)
                        If TemplateFields IsNot Nothing AndAlso TemplateFields.Count > 0 Then
                            templateField = TemplateFields.Item(0)
                            templateField.HelpId = l_help_key
                            ' Only the first field found is saved. An exception in a later series
                            ' leaves the earlier saves in place.
                            templateField.Save()
                        End If
                    End If
                Catch ex As Exception
                    Throw ex
                End Try

            Next

        End Function
    End Class

    ' Catalogo Num Pedido Aduana
    Public Class CLS_CFDINumPedimentoAduanaBAL
        Public Const m_Version As String = "4.4.5.9"
        Public Const m_BookName As String = "CFDINumPedimentoAduana"

        ''' <summary>
        ''' The DAL is held under a name that differs from the table field below. ExisteEnCatalogo
        ''' and VerifyData both use it.
        ''' </summary>
        Private m_CFDINumPedimentoAduana As LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_CFDINumPedimentoAduanaDAL = New LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.CLS_CFDINumPedimentoAduanaDAL()
        Private m_NumPedimentoAduana As DataTable

        Public Function ExisteEnCatalogo(ByVal ClaveNumPedimentoAduana As String) As Boolean
            If m_NumPedimentoAduana Is Nothing OrElse m_NumPedimentoAduana.Rows.Count <= 0 Then
                ' Same lazy-load rule as the other catalogs.
                m_NumPedimentoAduana = m_CFDINumPedimentoAduana.GetCatalogo()
            End If

            ' A match needs Id_NumPedimentoAduana equal to the key and Estatus equal to Vigente.
            Dim ResultFilter As DataRow() = m_NumPedimentoAduana.[Select]([String].Format("Id_NumPedimentoAduana = '{0}' AND Estatus = '{1}' ", ClaveNumPedimentoAduana, "Vigente"), [String].Empty,
                DataViewRowState.CurrentRows)

            Return ResultFilter IsNot Nothing AndAlso ResultFilter.Length > 0
        End Function

        ''' <summary>
        ''' Defines four section-E fields in one column, each 20 units below the previous one: Y is
        ''' 5, 25, 45 and 65. Every field after Id shares TabIndex 10.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As eBook.BusinessLayer.CLS_Template_Field_Collection
            Try
                Dim Fields As New eBook.BusinessLayer.CLS_Template_Field_Collection()
                Dim lTemplateField As New eBook.BusinessLayer.CLS_Template_Fields()

                Dim vId As New eBook.BusinessLayer.CLS_Template_Fields()
                vId.Coord_X = 5
                vId.Coord_Y = 5
                vId.Description = "Id"
                vId.FieldName = "Id"
                vId.FieldType = "LongInteger"
                vId.Hide = False
                vId.Length = 50
                vId.Letter = [String].Empty
                vId.Read_Only = False
                vId.SectionType = "E"
                vId.TabIndex = 5
                vId.Width = 112
                vId.ActualizaChecka = True
                Fields.Add(vId)

                Dim vNombre As New eBook.BusinessLayer.CLS_Template_Fields()
                vNombre.Coord_X = 5
                vNombre.Coord_Y = 25
                vNombre.Description = "Nombre"
                vNombre.FieldName = "Nombre"
                vNombre.FieldType = "String"
                vNombre.Hide = False
                vNombre.Length = 100
                vNombre.Letter = [String].Empty
                vNombre.Read_Only = False
                vNombre.SectionType = "E"
                vNombre.TabIndex = 10
                vNombre.Width = 112
                vNombre.ActualizaChecka = True
                Fields.Add(vNombre)

                Dim vFechaVigenciaTermino As New eBook.BusinessLayer.CLS_Template_Fields()
                vFechaVigenciaTermino.Coord_X = 5
                vFechaVigenciaTermino.Coord_Y = 45
                vFechaVigenciaTermino.Description = "FechaVigenciaFin"
                vFechaVigenciaTermino.FieldName = "FechaVigenciaFin"
                vFechaVigenciaTermino.FieldType = "String"
                vFechaVigenciaTermino.Hide = False
                vFechaVigenciaTermino.Length = 100
                vFechaVigenciaTermino.Letter = [String].Empty
                vFechaVigenciaTermino.Read_Only = False
                vFechaVigenciaTermino.SectionType = "E"
                vFechaVigenciaTermino.TabIndex = 10
                vFechaVigenciaTermino.Width = 112
                vFechaVigenciaTermino.ActualizaChecka = True
                Fields.Add(vFechaVigenciaTermino)

                Dim vEstatus As New eBook.BusinessLayer.CLS_Template_Fields()
                vEstatus.Coord_X = 5
                vEstatus.Coord_Y = 65
                vEstatus.Description = "Estatus"
                vEstatus.FieldName = "Estatus"
                vEstatus.FieldType = "String"
                vEstatus.Hide = False
                vEstatus.Length = 100
                vEstatus.Letter = [String].Empty
                vEstatus.Read_Only = False
                vEstatus.SectionType = "E"
                vEstatus.TabIndex = 10
                vEstatus.Width = 112
                vEstatus.ActualizaChecka = True
                Fields.Add(vEstatus)
                Return Fields

            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As eBook.BusinessLayer.CLS_BookStructure
            Dim ResultBookStructure As eBook.BusinessLayer.CLS_BookStructure = Nothing

            Try
                Dim BookInfo As New eBook.EntityObjects.CLS_BookInfo()
                ' The book name, header table and template description all use the same text as
                ' m_BookName.
                BookInfo.Description = "Catalogo de Numero de Pedimento Aduanal SAT"
                ' Descripcion del libro
                BookInfo.IsForModule = True
                ' Libro usado por modulos
                BookInfo.Name = "CFDINumPedimentoAduana"
                ' Nombre del libro
                BookInfo.HeaderTableName = m_BookName

                'Definiendo plantilla del usuario
                Dim UserTemplate As New eBook.BusinessLayer.CLS_Template()
                UserTemplate.Description = m_BookName
                ' Descripcion de la plantilla
                UserTemplate.Fields = GetTemplateFieldCollection()
                ' Fields de la plantilla
                UserTemplate.Version = "0.0.1.1"
                ' Vesion de la plantilla, debe actualizarse con cada modificacion, esta se manea automaticamente cuando se utilizan metodos de actualizacion

                ResultBookStructure = New eBook.BusinessLayer.CLS_BookStructure(AssemblyName, BookInfo, m_Version, UserTemplate)
                'Creando Libro
            Catch ex As Exception
                ' Unlike the other two classes, the message names a separate file label.
                Throw New Exception([String].Format("No se pudo crear existosamente el libro {0}" & vbCrLf & "Archivo BAL/CFDINumPedimentoAduana.vb", ex.Message), ex)
            End Try

            Return ResultBookStructure
        End Function

        ''' <summary>
        ''' This check loads from the download, not from an embedded resource, and ignores a failed
        ''' download. Only a workbook whose first sheet has rows reaches the DAL.
        ''' </summary>
        Public Function VerifyData() As Boolean

            ' The lowercase extension is used both for the local file name and for the download
            ' address.
            Dim fileName As String = "CFDINumPedimentoAduana.xlsx"
            Dim path As String = IO.Path.Combine(System.Environment.CurrentDirectory, fileName)

            Dim url As String = [String].Format("https://descargas.example/{0}/{1}", "DOWNLOAD_KEY_PLACEHOLDER", fileName)
            Dim webClient As System.Net.WebClient = New System.Net.WebClient()
            Try
                webClient.DownloadFile(New Uri(url), path)
            Catch
            Finally
                webClient.Dispose()
            End Try
            ' The workbook is read with CLS_Excel from a different namespace than the other two
            ' classes use.
            Dim Info As DataSet = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(path)
            ' The file is deleted before the row check, so a workbook that yields no rows still
            ' leaves nothing behind.
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)

            If Info IsNot Nothing AndAlso Info.Tables.Count > 0 AndAlso Info.Tables(0) IsNot Nothing AndAlso Info.Tables(0).Rows.Count > 0 Then
                Dim dt As DataTable = Info.Tables(0)
                ' The DAL receives the downloaded sheet, so the data checked depends on what the
                ' server currently serves.
                m_CFDINumPedimentoAduana.VerifyData(dt)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' This catalog has no embedded copy to fall back on. If the download fails, an exception
        ''' is raised and no workbook is read.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim fileName As String = "CFDINumPedimentoAduana.xlsx"
            Dim path As String = IO.Path.Combine(System.Environment.CurrentDirectory, fileName)

            Dim url As String = [String].Format("https://descargas.example/{0}/{1}", "DOWNLOAD_KEY_PLACEHOLDER", fileName)
            Dim webClient As System.Net.WebClient = New System.Net.WebClient()
            Try
                webClient.DownloadFile(New Uri(url), path)
            Catch ex As Exception
                ' The wrapping message names the catalog file and keeps the network error as the
                ' inner exception.
                Throw New Exception([String].Format("No se pudo descargar el catalogo {0}", fileName), ex)
            Finally
                webClient.Dispose()
            End Try
            ' Reached only after a successful download, because a failure has already thrown.
            Dim Info As DataSet = LORVAVEX.EVRERA.BusinessLayer.CLS_Excel.GetExcelDataXLSX(path)
            If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
            ' Only the first sheet is returned, and the code expects the reader to produce at
            ' least one table.
            Return Info.Tables(0)
        End Function
    End Class

End Namespace
