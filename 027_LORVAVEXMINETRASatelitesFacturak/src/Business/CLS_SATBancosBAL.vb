' Serves the SATBancos catalog to the business layer. ExisteEnCatalogo checks whether a key is an
' active catalog entry, loading the catalog from CLS_SATBancosDAL on first use and caching it in
' m_BancosTable. GetBookStructure describes the book's metadata and its entry-form template,
' taking the field list from GetTemplateFieldCollection. VerifyData unpacks a bundled spreadsheet
' and hands its first sheet to the same data layer instance.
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
    Public Class CLS_SATBancosBAL
        Public Const m_Version As String = "4.4.5.8"
        Public Const m_BookName As String = "SATBancos"

        Private m_DataAccess As New CLS_SATBancosDAL

        ''' <summary>
        ''' Catalog cache, assigned only in ExisteEnCatalogo; once it holds rows it is kept for the
        ''' life of the instance, so later changes to the stored catalog are not seen here.
        ''' </summary>
        Private m_BancosTable As DataTable

        Public Function ExisteEnCatalogo(ClaveBanco As String) As Boolean
            ' A missing or empty table triggers a reload, so a catalog with no rows is fetched
            ' again on every call.
            If m_BancosTable Is Nothing OrElse m_BancosTable.Rows.Count <= 0 Then m_BancosTable = m_DataAccess.GetCatalogo
            ' Single quotes are doubled to escape them in the DataTable filter, e.g. O'X becomes
            ' 'O''X'; Nothing counts as an empty key. Only current, non-deleted rows whose Status
            ' equals g.M240 match.
            Dim foundRows As DataRow() = m_BancosTable.Select($"Clave='{If(ClaveBanco, String.Empty).Replace("'", "''")}' and Status='{g.M240}'", String.Empty, DataViewRowState.CurrentRows)
            Return foundRows IsNot Nothing AndAlso foundRows.Length > 0
        End Function

        ''' <summary>
        ''' Builds the entry-form field list: every field sits at X 5 and the fields step down 20
        ''' units (Y 5, 25, 45), with TabIndex rising 5, 10, 15 so tabbing follows the vertical
        ''' order.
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
                ' The third field takes the longest input, 500, and is drawn widest, at 400.
                Dim objTempField3 As New CLS_Template_Fields With {.Coord_X = 5, .Coord_Y = 45,
                                                                  .Description = g.M2154,
                                                                  .FieldName = g.M2154,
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
                ' Rethrows with only the message, so GetBookStructure's handler wraps this text
                ' again through g.M2092.
                Throw New Exception(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' g.C2018 supplies Name, HeaderTableName and the template Description alike; the result
        ''' ties this metadata and template to AssemblyName.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure = Nothing
            Try
                Dim xObjInfo As New CLS_BookInfo
                With xObjInfo
                    .Description = g.M2173
                    .IsForModule = True
                    .Name = g.C2018
                    .HeaderTableName = g.C2018
                End With
                Dim xTemp As New CLS_Template
                With xTemp
                    .Description = g.C2018
                    .Fields = GetTemplateFieldCollection()
                    .Version = g.M2224
                End With
                result = New CLS_BookStructure(AssemblyName, xObjInfo, g.M195, xTemp)
            Catch ex As Exception
                Throw New Exception(String.Format(g.M2092, ex.Message), ex)
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns True only when the bundled spreadsheet yields a first sheet with at least one
        ''' row, after that sheet is passed to m_DataAccess.VerifyData; otherwise it returns False
        ''' and the data layer is not called.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim result As Boolean
            Dim xParamFile As String = Path.Combine(Environment.CurrentDirectory, "Param_mdbancos.xlsx")
            ' The resource is written to disk because the Excel reader takes a file path; the file
            ' goes in the current working directory.
            CLS_FileAccess.WriteFile(xParamFile, My.Resources.Param_mdbancos)
            Dim xdtsParam As DataSet = CLS_Excel.GetExcelDataXLSX(xParamFile)
            ' The temporary file is deleted right after reading, before the sheet is examined.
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
