' Serves the SATPeriodicidadPago catalog to the business layer. ExisteEnCatalogo checks a key
' against active rows of a catalog loaded once from CLS_SATPeriodicidadPagoDAL into
' m_PeriodicidadPagoTable. GetBookStructure joins book metadata with a two-field template from
' GetTemplateFieldCollection. VerifyData extracts a bundled spreadsheet and sends its first sheet
' to the same data layer instance.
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
    Public Class CLS_SATPeriodicidadPagoBAL
        Public Const m_Version As String = "4.4.5.8"
        Public Const m_BookName As String = "SATPeriodicidadPago"
        Private m_DataAccess As New CLS_SATPeriodicidadPagoDAL

        ''' <summary>
        ''' Lazy cache set only by ExisteEnCatalogo; once it has rows it is reused for all later
        ''' lookups on the instance and never reloaded.
        ''' </summary>
        Private m_PeriodicidadPagoTable As DataTable
        Public Function ExisteEnCatalogo(ClavePeriodicidadPago As String) As Boolean
            ' A Nothing or zero-row cache is reloaded, so an empty catalog means a fresh
            ' data-layer read each time.
            If m_PeriodicidadPagoTable Is Nothing OrElse m_PeriodicidadPagoTable.Rows.Count <= 0 Then m_PeriodicidadPagoTable = m_DataAccess.GetCatalogo
            ' Single quotes are doubled so the DataTable filter parses, e.g. M'N is matched as
            ' 'M''N'; a Nothing key becomes the empty string. Only current rows whose Status is
            ' g.M240 are counted.
            Dim foundRows As DataRow() = m_PeriodicidadPagoTable.Select($"Clave='{If(ClavePeriodicidadPago, String.Empty).Replace("'", "''")}' and Status='{g.M240}'", String.Empty, DataViewRowState.CurrentRows)
            Return foundRows IsNot Nothing AndAlso foundRows.Length > 0
        End Function

        ''' <summary>
        ''' Two fields placed at X 5, Y 5 and Y 25 with TabIndex 5 and 10 in the same order; the
        ''' first uses FieldType 2 and length 50, the second FieldType 0 and length 100, and both
        ''' have width 112.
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
                ' Passes on only the message, which GetBookStructure then formats through g.M2092.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' g.C2022 names the book, its header table and the template description, and the result
        ''' binds them to AssemblyName with g.M195.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure = Nothing
            Try
                Dim xObjInfo As New CLS_BookInfo
                With xObjInfo
                    .Description = g.M2185
                    .IsForModule = True
                    .Name = g.C2022
                    .HeaderTableName = g.C2022
                End With
                Dim xTemp As New CLS_Template
                With xTemp
                    .Description = g.C2022
                    .Fields = GetTemplateFieldCollection()
                    .Version = g.M2224
                End With
                result = New CLS_BookStructure(AssemblyName, xObjInfo, g.M195, xTemp)
            Catch ex As Exception
                ' Any failure while building the parts is rethrown with the original as inner
                ' exception, so a caller never receives Nothing.
                Throw New Exception(String.Format(g.M2092, ex.Message), ex)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns True only after a non-empty first sheet from the extracted workbook has been
        ''' handed to m_DataAccess.VerifyData; otherwise it returns False and the data layer is not
        ''' called.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim result As Boolean
            Dim xParamFile As String = Path.Combine(Environment.CurrentDirectory, "Param_mdperiodicidadpago.xlsx")
            ' The embedded workbook must exist on disk because CLS_Excel.GetExcelDataXLSX takes a
            ' path; it is written to the current working directory.
            CLS_FileAccess.WriteFile(xParamFile, My.Resources.Param_mdperiodicidadpago)
            Dim xdtsParam As DataSet = CLS_Excel.GetExcelDataXLSX(xParamFile)
            ' The file is deleted right after reading, before the DataSet is inspected.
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
