' Serves the SATEstados catalog to the business layer. ExisteEnCatalogo checks a key against the
' active rows of a catalog read once from CLS_SATEstadosDAL and cached in m_EstadosTable.
' GetBookStructure combines book metadata with an entry template built by
' GetTemplateFieldCollection. VerifyData extracts a bundled spreadsheet and passes its first sheet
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
    Public Class CLS_SATEstadosBAL
        Public Const m_Version As String = "4.4.5.8"
        Public Const m_BookName As String = "SATEstados"
        Private m_DataAccess As New CLS_SATEstadosDAL

        ''' <summary>
        ''' Cache filled lazily by ExisteEnCatalogo and never cleared while it has rows, so the
        ''' first successful load is reused by every later lookup on this instance.
        ''' </summary>
        Private m_EstadosTable As DataTable
        Public Function ExisteEnCatalogo(ClaveEstado As String) As Boolean
            ' Reloads whenever the cached table is Nothing or has zero rows; an empty catalog
            ' therefore causes a data-layer read on each call.
            If m_EstadosTable Is Nothing OrElse m_EstadosTable.Rows.Count <= 0 Then m_EstadosTable = m_DataAccess.GetCatalogo
            ' Embedded single quotes are doubled so the filter expression stays valid, e.g. a key
            ' of A'B is searched as 'A''B'; a Nothing key searches for the empty string. Deleted
            ' rows are excluded and Status must equal g.M240.
            Dim foundRows As DataRow() = m_EstadosTable.Select($"Clave='{If(ClaveEstado, String.Empty).Replace("'", "''")}' and Status='{g.M240}'", String.Empty, DataViewRowState.CurrentRows)
            Return foundRows IsNot Nothing AndAlso foundRows.Length > 0
        End Function
        ''' <summary>
        ''' Produces the template fields in a column at X 5, spaced 20 units apart (Y 5, 25, 45);
        ''' TabIndex values 5, 10 and 15 keep the tab order top to bottom.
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
                                                                  .Description = g.M208,
                                                                  .FieldName = g.M208,
                                                                  .FieldType = 0,
                                                                  .Hide = False,
                                                                  .Length = 100,
                                                                  .Letter = String.Empty,
                                                                  .Read_Only = False,
                                                                  .SectionType = "E"c,
                                                                  .TabIndex = 10,
                                                                  .Width = 112}
                result.Add(objTempField2)
                ' The third field allows 500 characters and is 400 wide, against 100 and 112 for
                ' the field above it.
                Dim objTempField3 As New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 45,
                                                                  .Description = g.M209,
                                                                  .FieldName = g.M209,
                                                                  .FieldType = 0,
                                                                  .Hide = False,
                                                                  .Length = 500,
                                                                  .Letter = String.Empty,
                                                                  .Read_Only = False,
                                                                  .SectionType = "E"c,
                                                                  .TabIndex = 15,
                                                                  .Width = 400}
                result.Add(objTempField3)

                Return result
            Catch ex As Exception
                ' Only the message is carried forward; the caller's handler then formats it with
                ' g.M2092.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' g.M2175 is reused as Name, HeaderTableName and template Description, and the finished
        ''' structure is bound to AssemblyName with g.M195.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure = Nothing
            Try
                Dim xObjInfo As New CLS_BookInfo
                With xObjInfo
                    .Description = g.M2174
                    .IsForModule = True
                    .Name = g.M2175
                    .HeaderTableName = g.M2175
                End With
                Dim xTemp As New CLS_Template
                With xTemp
                    .Description = g.M2175
                    .Fields = GetTemplateFieldCollection()
                    .Version = g.M2224
                End With
                result = New CLS_BookStructure(AssemblyName, xObjInfo, g.M195, xTemp)
            Catch ex As Exception
                ' Covers failures from GetTemplateFieldCollection as well, keeping the original
                ' exception as inner, so the method returns only a built structure.
                Throw New Exception(String.Format(g.M2092, ex.Message), ex)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' True means a non-empty first sheet was handed to m_DataAccess.VerifyData; a missing
        ''' DataSet, no tables or zero rows gives False without calling the data layer.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim result As Boolean
            Dim xParamFile As String = Path.Combine(Environment.CurrentDirectory, "Param_mdestados.xlsx")
            ' The embedded workbook is written out as a real file in the current directory,
            ' because CLS_Excel.GetExcelDataXLSX reads from a path.
            CLS_FileAccess.WriteFile(xParamFile, My.Resources.Param_mdestados)
            Dim xdtsParam As DataSet = CLS_Excel.GetExcelDataXLSX(xParamFile)
            ' The file is deleted before the read result is checked, whatever that result is.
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
