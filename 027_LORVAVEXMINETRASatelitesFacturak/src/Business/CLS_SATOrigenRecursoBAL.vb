' Serves the SATOrigenRecurso catalog to the business layer. ExisteEnCatalogo tests a key against
' active rows of a catalog cached from CLS_SATOrigenRecursoDAL. GetBookStructure pairs book
' metadata with a two-field entry template from GetTemplateFieldCollection. VerifyData unpacks a
' bundled spreadsheet and passes its first sheet to the same data layer instance.
Imports System.IO
Imports System.Transactions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Logging.ExceptionManagement
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer

Namespace Business
    Public Class CLS_SATOrigenRecursoBAL
        Public Const m_Version As String = "4.4.5.8"
        Public Const m_BookName As String = "SATOrigenRecurso"
        Private m_DataAccess As New CLS_SATOrigenRecursoDAL

        ''' <summary>
        ''' Holds the catalog after the first non-empty load; it is only set inside ExisteEnCatalogo
        ''' and stays for the instance's lifetime.
        ''' </summary>
        Private m_OrigenRecursoTable As DataTable
        Public Function ExisteEnCatalogo(ClaveOrigenRecurso As String) As Boolean
            ' Reloads when the cache is Nothing or empty, so a catalog with no rows is requested
            ' again on every lookup.
            If m_OrigenRecursoTable Is Nothing OrElse m_OrigenRecursoTable.Rows.Count <= 0 Then m_OrigenRecursoTable = m_DataAccess.GetCatalogo
            ' Quotes in the key are doubled for the filter syntax, e.g. X'Y becomes 'X''Y';
            ' Nothing is searched as an empty string. A match must be a current row with Status
            ' equal to g.M240.
            Dim foundRows As DataRow() = m_OrigenRecursoTable.Select($"Clave='{If(ClaveOrigenRecurso, String.Empty).Replace("'", "''")}' and Status='{g.M240}'", String.Empty, DataViewRowState.CurrentRows)
            Return foundRows IsNot Nothing AndAlso foundRows.Length > 0
        End Function

        ''' <summary>
        ''' Two fields stacked at X 5, Y 5 and Y 25, with TabIndex 5 then 10 so tabbing runs top to
        ''' bottom; the first is FieldType 2 with length 50, the second FieldType 0 with length 100,
        ''' and both are 112 wide.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim result As New CLS_Template_Field_Collection
                Dim objTempField As New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 5,
                                                                  .Description = g.M240,
                                                                  .FieldName = g.M240,
                                                                  .FieldType = 2,
                                                                  .Hide = False,
                                                                  .Length = 50,
                                                                  .Letter = String.Empty,
                                                                  .Read_Only = False,
                                                                  .SectionType = "E"c,
                                                                  .TabIndex = 5,
                                                                  .Width = 112}
                result.Add(objTempField)
                Dim objTempField2 As New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 25,
                                                                  .Description = g.M955,
                                                                  .FieldName = g.M955,
                                                                  .FieldType = 0,
                                                                  .Hide = False,
                                                                  .Length = 100,
                                                                  .Letter = String.Empty,
                                                                  .Read_Only = False,
                                                                  .SectionType = "E"c,
                                                                  .TabIndex = 10,
                                                                  .Width = 112}
                result.Add(objTempField2)

                Return result
            Catch ex As Exception
                ' Rethrows with the message only; GetBookStructure wraps it again with g.M2092.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' g.C2003 serves as Name, HeaderTableName and template Description, and the structure is
        ''' tied to AssemblyName.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure = Nothing
            Try
                Dim xObjInfo As New CLS_BookInfo
                With xObjInfo
                    .Description = g.M2180
                    .IsForModule = True
                    .Name = g.C2003
                    .HeaderTableName = g.C2003
                End With
                Dim xTemp As New CLS_Template
                With xTemp
                    .Description = g.C2003
                    .Fields = GetTemplateFieldCollection()
                    .Version = g.M2224
                End With
                result = New CLS_BookStructure(AssemblyName, xObjInfo, g.M195, xTemp)
            Catch ex As Exception
                ' Exceptions from building the info, the fields or the structure all end here with
                ' the original kept as inner exception, so Nothing is never returned.
                Throw New Exception(String.Format(g.M2092, ex.Message), ex)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Gives True only if the extracted workbook's first sheet has rows and has been passed to
        ''' m_DataAccess.VerifyData; any other outcome returns False without calling it.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim result As Boolean
            Dim xParamFile As String = Path.Combine(Environment.CurrentDirectory, "Param_mdorigenrecurso.xlsx")
            ' The resource bytes go to a file in the current directory because the Excel reader
            ' works from a path.
            CLS_FileAccess.WriteFile(xParamFile, My.Resources.Param_mdorigenrecurso)
            Dim xdtsParam As DataSet = CLS_Excel.GetExcelDataXLSX(xParamFile)
            ' The temporary workbook is removed before its contents are checked.
            If File.Exists(xParamFile) Then File.Delete(xParamFile)
            If xdtsParam IsNot Nothing AndAlso xdtsParam.Tables.Count > 0 AndAlso xdtsParam.Tables(0) IsNot Nothing AndAlso xdtsParam.Tables(0).Rows.Count > 0 Then
                Dim dtTableParam As DataTable = xdtsParam.Tables(0)
                m_DataAccess.VerifyData(dtTableParam)
                result = True
            End If
            Return result
        End Function
    End Class
End Namespace
