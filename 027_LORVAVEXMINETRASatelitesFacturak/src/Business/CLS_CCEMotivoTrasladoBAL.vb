' Manages the transfer-reason catalogue of the foreign-trade module: it describes the book's
' on-screen template, checks reason keys against a catalogue table, and loads catalogue rows from
' a spreadsheet. The constructor creates the single data access object, which feeds the lookup and
' receives the rows checked by VerifyData. The lookup keeps the catalogue in m_dtCatalogo once it
' has rows. GetBookStructure relies on GetTemplateFieldCollection for the layout, so overriding
' that method alters the built book. Both GetData and VerifyData write cce_motivotraslado.xlsx in
' the current directory and remove it once it has been read.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Namespace Business
    Public Class CLS_CCEMotivoTrasladoBAL

#Region " Version "

        Public Const m_Version As String = "4.4.5.9"

#End Region

#Region " Private Consts "

        ''' <summary>
        ''' Same text as the Name and HeaderTableName literals in GetBookStructure, and both must
        ''' change together.
        ''' </summary>
        Public Const m_BookName As String = "CCEMotivoTraslado"

#End Region

#Region " Variables "

        ''' <summary>
        ''' Single data access instance, made in the constructor and used by ExisteEnCatalogo and
        ''' VerifyData.
        ''' </summary>
        Private m_dal As CLS_CCEMotivoTrasladoDAL
        ''' <summary>
        ''' Filled on the first lookup and reused afterwards. A table with zero rows counts as not
        ''' loaded, so an empty catalogue is fetched again each call.
        ''' </summary>
        Private m_dtCatalogo As DataTable

#End Region

#Region " Constructors "

        Public Sub New()
            m_dal = New CLS_CCEMotivoTrasladoDAL
        End Sub

#End Region

#Region " Private Methods "

#Region " Catalogos "

        ''' <summary>
        ''' Filters the cached catalogue on the Constantes.ClaveMotivo column and returns True when
        ''' a current row matches. Single quotes in the key are doubled, so for example A'B becomes
        ''' 'A''B' inside the Select expression and cannot break out of the literal.
        ''' </summary>
        Public Function ExisteEnCatalogo(ClaveMotivo As String) As Boolean
            If m_dtCatalogo Is Nothing OrElse m_dtCatalogo.Rows.Count <= 0 Then
                m_dtCatalogo = m_dal.GetCatalogo
            End If
            Dim colDR As DataRow() = m_dtCatalogo.Select(String.Format("{1}='{0}'", Replace(ClaveMotivo, "'", "''"), Constantes.ClaveMotivo), String.Empty, DataViewRowState.CurrentRows)

            Return (Not colDR Is Nothing AndAlso colDR.Length > 0)
        End Function

#End Region

#Region " GetTemplateFieldCollection "

        ''' <summary>
        ''' Creates two editable fields in section "E" at X 5, spaced 20 units apart (Y 5 and 25),
        ''' with tab order 5 then 10: a 50-character text key and a 500-character memo description.
        ''' Any failure is rethrown as a new Exception with only the message, so the original type
        ''' and stack trace are lost.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Try
                Dim colFields As New CLS_Template_Field_Collection
                Dim fldHeader As New CLS_Template_Fields

                ' Header
                fldHeader = New CLS_Template_Fields
                With fldHeader
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = Constantes.ClaveMotivo
                    .FieldName = Constantes.ClaveMotivo
                    .FieldType = Constantes.FieldTypeText
                    .Hide = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                    .ActualizaChecka = True
                End With
                colFields.Add(fldHeader)

                Dim fldF As New CLS_Template_Fields
                ' Description
                With fldF
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = Constantes.Descripcion
                    .FieldName = Constantes.Descripcion
                    .FieldType = Constantes.FieldTypeMemo
                    .Hide = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                    .ActualizaChecka = True
                End With
                colFields.Add(fldF)


                Return colFields
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function

#End Region

#Region " GetBookStructure "

        ''' <summary>
        ''' Builds the book metadata, whose description differs from its name, together with a
        ''' template from GetTemplateFieldCollection. It passes both, with the assembly name and the
        ''' fixed owner text, to CLS_BookStructure. Errors are rewrapped with the method name, and
        ''' the original is kept as InnerException.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim objReturnValue As CLS_BookStructure = Nothing
            Try

                ' Constructor
                Dim objBookInfo As New CLS_BookInfo
                ' Setting
                With objBookInfo
                    .Description = "Motivo del Traslado"
                    .IsForModule = True
                    .Name = "CCEMotivoTraslado"
                    .HeaderTableName = "CCEMotivoTraslado"
                End With
                'Constructor de un nuevo Template
                Dim objTemplate As New CLS_Template
                With objTemplate
                    .Description = "CCEMotivoTraslado"
                    .Fields = Me.GetTemplateFieldCollection
                    .Version = "003.000.000"
                End With

                ' Constructor de Estructura de Libro
                objReturnValue = New CLS_BookStructure(AssemblyName, _
                                                       objBookInfo, _
                                                       "LORVAVEX", _
                                                       objTemplate)
            Catch ex As Exception
                Throw New Exception(String.Format("Metodo: BAL GetBookStructure. Mensaje: {0}", ex.Message), ex)
            End Try
            Return objReturnValue
        End Function

#End Region

#End Region

#Region " Public Methods "

#Region " VerifyData "

        ''' <summary>
        ''' Writes the embedded cce_motivotraslado workbook into the current directory, overwriting
        ''' any earlier file, then reads it and deletes it before inspecting the result. When the
        ''' first table exists and has rows, it is sent to the data layer's VerifyData and True is
        ''' returned. Otherwise the method returns False without calling the data layer.
        ''' </summary>
        Public Function VerifyData() As Boolean
            Dim fileNamePartial As String = "cce_motivotraslado.xlsx"
            Dim filename As String = Path.Combine(Environment.CurrentDirectory, fileNamePartial)

            CLS_FileAccess.WriteFile(filename, My.Resources.cce_motivotraslado)

            Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(filename)
            If File.Exists(filename) Then
                File.Delete(filename)
            End If

            If Not ds Is Nothing AndAlso ds.Tables.Count > 0 AndAlso Not ds.Tables(0) Is Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then
                Dim dt As DataTable = ds.Tables(0)

                m_dal.VerifyData(dt)
                Return True
            End If
            Return False
        End Function

#End Region

#Region " GetXMLData "

        ''' <summary>
        ''' Attempts a download of the workbook into the current directory, writing the embedded
        ''' resource when that fails. It then reads the file, deletes it and returns the first
        ''' table.
        ''' </summary>
        Public Function GetData() As DataTable
            Dim fileName As String
            Dim fileNamePartial As String = "cce_motivotraslado.xlsx"
            fileName = Path.Combine(Environment.CurrentDirectory, fileNamePartial)
            Dim source As New StringBuilder
            ' The empty first argument leaves the address as only the file name.
            source.AppendFormat("{0}{1}", "", fileNamePartial)
            Dim wUp As System.Net.WebClient = New System.Net.WebClient()
            Dim copyOK As Boolean = False
            ' The empty Catch absorbs any exception from constructing the Uri or from
            ' DownloadFile. copyOK remains False, which selects the resource fallback.
            Try
                wUp.DownloadFile(New Uri(source.ToString), fileName)
                copyOK = True
            Catch
            End Try
            ' Runs on both outcomes, because the Try block above never rethrows.
            wUp.Dispose()
            If Not copyOK Then
                ' Si no hay conexión a la la red, se copia el archivo de los recursos
                CLS_FileAccess.WriteFile(fileName, My.Resources.cce_motivotraslado)
            End If

            Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(fileName)
            If File.Exists(fileName) Then
                File.Delete(fileName)
            End If
            Return ds.Tables(0)
        End Function

#End Region

#End Region

#Region " Functions "

        ''' <summary>
        ''' Exits early unless the foreign-trade book named by CLS_ComercioExteriorBAL.BookName
        ''' exists. It then requests the transfer-reason help from a fresh data access object
        ''' instead of m_dal and discards the result.
        ''' </summary>
        Sub GetOrCreateCCEMotivoTrasladoAyuda()
            Dim objBook As New CLS_Book
            Dim book As CLS_BookInfo = objBook.GetBook(CLS_ComercioExteriorBAL.BookName)
            If book Is Nothing Then
                Exit Sub
            End If

            Dim tf As New CLS_Template_Fields
            Dim objDALHelp As New CLS_CCEMotivoTrasladoDAL

            objDALHelp.GetCCEMotivoTrasladoHelp()
        End Sub

#End Region

    End Class
End Namespace
