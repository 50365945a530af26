' Serves the CCEUnidadAduana catalog book: it answers whether a unit key exists, defines the
' book's template and structure, and reads catalog rows from a workbook. Lookups fill the
' tblCCEUnidadAduana cache from the data layer once and then filter it in memory. GetBookStructure
' takes its field list from GetTemplateFieldCollection and stamps it with m_Version. VerifyData
' and GetData both stage XMLUnidadAduana.xlsx in the current directory, read the first sheet with
' CLS_Excel and delete the file, so overlapping calls would contend for the same path.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports System.Net
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos

Namespace Business
    Public Class CLS_CCEUnidadAduanaBAL
        Public Const m_Version As String = "4.4.5.9"
        Public Const m_BookName As String = "CCEUnidadAduana"

        ''' <summary>
        ''' Data layer held for the object's lifetime; it provides the catalog and accepts rows for
        ''' verification.
        ''' </summary>
        Private cceUnidadAduanasDAL As New CLS_CCEUnidadAduanaDAL

        ''' <summary>
        ''' Catalog cache, refilled whenever it is Nothing or has no rows.
        ''' </summary>
        Private tblCCEUnidadAduana As DataTable

        Public Function ExisteEnCatalogo(ByVal ClaveUnidad As String) As Boolean

            ' Precarga de datos
            If tblCCEUnidadAduana Is Nothing OrElse tblCCEUnidadAduana.Rows.Count <= 0 Then
                ' Loaded only when the cache is missing or empty, so later lookups avoid the data
                ' layer.
                tblCCEUnidadAduana = cceUnidadAduanasDAL.GetCatalogo()
            End If

            ' Evalúa si coincide con la clave de código
            Dim _DefaultRow As DataRow() = tblCCEUnidadAduana.Select(String.Format("Clave_Unidad='{0}' OR Descripcion='{1}'", If(ClaveUnidad, String.Empty).Replace("'", "''"), "<SIN DATOS>"), String.Empty, DataViewRowState.CurrentRows)

            ' Nothing is treated as an empty key and quotes are doubled, so A'B filters as 'A''B'.
            ' A row described as "<SIN DATOS>" matches any key, so its presence makes every call
            ' return True.
            If _DefaultRow IsNot Nothing AndAlso _DefaultRow.Length > 0 Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Builds two editable fields in order: Descripcion as a 50-character string at Y 5,
        ''' TabIndex 5, then Fecha_Cambio as a date at Y 25, TabIndex 10. Following the same 20 and
        ''' 5 steps, a third field would take Y 45 and TabIndex 15.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection

            Try

                Dim _Tmp As New CLS_Template_Field_Collection

                Dim _TmpFlds As New CLS_Template_Fields

                _TmpFlds = New CLS_Template_Fields

                With _TmpFlds

                    .Coord_X = 5
                    .Coord_Y = 5

                    .Description = "Descripcion"
                    .FieldName = "Descripcion"
                    .FieldType = "System.String"
                    .Hide = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 112
                    .ActualizaChecka = True

                End With

                _Tmp.Add(_TmpFlds)

                _TmpFlds = New CLS_Template_Fields

                With _TmpFlds

                    .Coord_X = 5
                    .Coord_Y = 25

                    .Description = "Fecha_Cambio"
                    .FieldName = "Fecha_Cambio"
                    .FieldType = "System.DateTime"
                    .Hide = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                    .ActualizaChecka = True

                End With

                _Tmp.Add(_TmpFlds)

                Return _Tmp

            Catch ex As Exception

                ' The new exception keeps only the message; the original is not attached as the
                ' inner exception.
                Throw New Exception(ex.Message)

            End Try

        End Function
        ''' <summary>
        ''' Combines book metadata named m_BookName with the template from
        ''' GetTemplateFieldCollection. Failures are rethrown with a Spanish prefix and the original
        ''' exception kept as inner.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure

            GetBookStructure = Nothing

            Try

                Dim _BookInfo As New CLS_BookInfo

                With _BookInfo

                    .Description = "CCE Unidad en Aduana"
                    .IsForModule = True
                    .Name = m_BookName
                    .HeaderTableName = m_BookName

                End With

                Dim _Template As New CLS_Template

                _Template.Description = m_BookName
                _Template.Fields = GetTemplateFieldCollection()
                _Template.Version = m_Version

                ' The series field name is the access layer's shared constant.
                GetBookStructure = New CLS_BookStructure(AssemblyName, _BookInfo, AccessLayer.CLS_Access_Layer.m_FieldSerieName, _Template)

            Catch ex As Exception

                Throw New Exception(String.Format("Ha ocurrido el siguiente error al cargar la estructura del libro: {0}.", ex.Message), ex)

            End Try

        End Function
        ''' <summary>
        ''' Writes the embedded XMLUnidadAduana workbook, reads and deletes it, and passes the first
        ''' sheet to the data layer's VerifyData. Returns True only when that sheet exists and has
        ''' rows.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim dirHelpUsuarios As String = Path.Combine(Environment.CurrentDirectory, "XMLUnidadAduana.xlsx")

            CLS_FileAccess.WriteFile(dirHelpUsuarios, My.Resources.XMLUnidadAduana)

            Dim DStmp As DataSet = CLS_Excel.GetExcelDataXLSX(dirHelpUsuarios)

            ' Removed before the check, so the staged copy never outlives the call on this path.
            If File.Exists(dirHelpUsuarios) Then File.Delete(dirHelpUsuarios)

            If DStmp IsNot Nothing AndAlso DStmp.Tables.Count > 0 AndAlso DStmp.Tables(0) IsNot Nothing AndAlso DStmp.Tables(0).Rows.Count > 0 Then

                Dim dt As DataTable = DStmp.Tables(0)
                cceUnidadAduanasDAL.VerifyData(dt)
                Return True

            End If
            Return False
        End Function
        ''' <summary>
        ''' Tries an HTTP download of the workbook from a fixed catalog server. On any exception it
        ''' writes the embedded copy to the same path, then returns the first sheet of that file.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim _sheetName As String = "XMLUnidadAduana.xlsx"
            Dim _LocalPath As String = Path.Combine(Environment.CurrentDirectory, _sheetName)
            Dim _Url As String = String.Format("{0}://192.168.6.31:8080/Libros/{1}", "http", _sheetName)
            Dim _wc As New WebClient
            Dim _downloaded As Boolean = False

            Try
                ' A failed download leaves _downloaded False, which triggers the embedded
                ' fallback.
                _wc.DownloadFile(New System.Uri(_Url), _LocalPath)
                _downloaded = True
            Catch
            End Try
            _wc.Dispose()

            'Si no existe el catalogo se crea uno
            If Not _downloaded Then
                CLS_FileAccess.WriteFile(_LocalPath, My.Resources.XMLUnidadAduana)
            End If

            Dim DS As DataSet = CLS_Excel.GetExcelDataXLSX(_LocalPath)
            If File.Exists(_LocalPath) Then File.Delete(_LocalPath)

            ' Assumes the reader produced at least one table; no empty-result guard exists here.
            Return DS.Tables(0)
        End Function

        ''' <summary>
        ''' Exits unless the book named by CLS_ComercioExteriorBAL.BookName exists; otherwise it
        ''' asks a new data layer instance for GetCCEUnidadAduanaHelp.
        ''' </summary>
        Public Sub GetOrCreateCCEUnidadAduanaAyuda()

            If New CLS_Book().GetBook(CLS_ComercioExteriorBAL.BookName) Is Nothing Then Exit Sub

            Dim Dummy As New CLS_Template_Fields

            Dim DAL As New CLS_CCEUnidadAduanaDAL()

            DAL.GetCCEUnidadAduanaHelp()

        End Sub
    End Class
End Namespace
