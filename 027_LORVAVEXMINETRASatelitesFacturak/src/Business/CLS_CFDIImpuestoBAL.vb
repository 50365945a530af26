' Loads and checks a tax catalogue for invoices. ExisteEnCatalogo looks up a tax key in a
' catalogue table that is fetched through CLS_CFDIImpuestoDAL and cached in m_Catalogo.
' GetBookStructure wraps the five header fields from GetTemplateFieldCollection into a book
' definition for the eBook layer. VerifyData and GetData each write a workbook to the current
' directory, read it as XLSX, delete it and use its first sheet. VerifyData always uses the
' embedded workbook, while GetData tries an HTTP download first and falls back to the embedded
' one.
Imports System.IO
Imports System.Net
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
Public Class CLS_CFDIImpuestoBAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    ' The catalogue's built-in workbook, which the first commit lacks: a blank placeholder.
    Private Shared Function GetCFDIImpuestoFile() As Byte()
        Return {}
    End Function
    Private Const ALIAS_ESTADO_DESCARGA As String = "ALIAS_ESTADO_DESCARGA"
    Private Const CFDI_IMPUESTO As String = "CFDI_IMPUESTO"
    Private Const CFDI_IMPUESTO_FILE As String = "CFDI_IMPUESTO_FILE"
    Private Const DESCRIPCION_ABRV As String = "DESCRIPCION_ABRV"
    Private Const ENCABEZADO_ABVR As String = "ENCABEZADO_ABVR"
    Private Const ESTADO_DESCARGA_NO_VIGENTE As String = "ESTADO_DESCARGA_NO_VIGENTE"
    Private Const ESTADO_DESCARGA_VALUE As String = "ESTADO_DESCARGA_VALUE"
    Private Const EXTERNAL As String = "EXTERNAL"
    Private Const MSG_ERROR_VERIFICATE_BOOK_STRUCTURE As String = "MSG_ERROR_VERIFICATE_BOOK_STRUCTURE"
    Private Const MX_FACTURAS_CatChat As String = "MX_FACTURAS_CatChat"
    Private Const MX_FACTURAS_PROTOCOLO_HTTP As String = "MX_FACTURAS_PROTOCOLO_HTTP"
    Private Const M_BOOK_NAME As String = "M_BOOK_NAME"
    Private Const M_TEMPLATE_NAME As String = "M_TEMPLATE_NAME"
    Private Const RETENCION As String = "RETENCION"
    Public Const m_Version As String = "4.4.5.9"
    Public Const m_BookName As String = "CFDIImpuesto"

    ''' <summary>
    ''' Shared by the catalogue lookup and VerifyData, so both go through the same data-access
    ''' instance.
    ''' </summary>
    Private m_DAL As New CLS_CFDIImpuestoDAL
    ''' <summary>
    ''' Lazily filled cache; because it is refetched whenever it has no rows, an empty catalogue
    ''' causes a data-layer call on every lookup.
    ''' </summary>
    Private m_Catalogo As DataTable

    Public Function ExisteEnCatalogo(ClaveImpuesto As String) As Boolean

        If m_Catalogo Is Nothing OrElse m_Catalogo.Rows.Count <= 0 Then
            m_Catalogo = m_DAL.GetCatalogo()
        End If

        ' {1} is the key column and {0} the key with single quotes doubled so it stays a valid
        ' Select literal, e.g. A'B becomes 'A''B'. Rows whose status column equals the not-current
        ' value are excluded, and CurrentRows skips deleted rows.
        Dim res As DataRow() = m_Catalogo.Select(String.Format("{1}='{0}' AND " & ALIAS_ESTADO_DESCARGA & "<>'" & ESTADO_DESCARGA_NO_VIGENTE & "'", Replace(ClaveImpuesto, "'", "''"), ENCABEZADO_ABVR), String.Empty, DataViewRowState.CurrentRows)

        ' True only when at least one matching, current row is found.
        Return (res IsNot Nothing AndAlso res.Length > 0)

    End Function

    ''' <summary>
    ''' Builds five header ("E") fields stacked down one column at Y = 5, 25, 45, 65 and 85, each
    ''' 112 wide. The first has TabIndex 5 and the other four share 10. It is Overridable, and
    ''' GetBookStructure calls it, so an override changes the template the book is built from.
    ''' </summary>
    Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim result As New CLS_Template_Field_Collection
            Dim field As New CLS_Template_Fields
            With field
                .Coord_X = 5
                .Coord_Y = 5
                .Description = ENCABEZADO_ABVR
                .FieldName = ENCABEZADO_ABVR
                .FieldType = TiposCampoTexto.Char
                .Hide = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 5
                .Width = 112
                .ActualizaChecka = True
            End With
            result.Add(field)

            Dim field1 As New CLS_Template_Fields
            With field1
                .Coord_X = 5
                .Coord_Y = 25
                .Description = DESCRIPCION_ABRV
                .FieldName = DESCRIPCION_ABRV
                .FieldType = TiposCampoTexto.Text
                .Hide = False
                .Length = 500
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            result.Add(field1)

            Dim field2 As New CLS_Template_Fields
            With field2
                .Coord_X = 5
                .Coord_Y = 45
                .Description = EXTERNAL
                .FieldName = EXTERNAL
                .FieldType = TiposCampoTexto.Text
                .Hide = False
                .Length = 5
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            result.Add(field2)

            Dim field3 As New CLS_Template_Fields
            With field3
                .Coord_X = 5
                .Coord_Y = 65
                .Description = RETENCION
                .FieldName = RETENCION
                .FieldType = TiposCampoTexto.Text
                .Hide = False
                .Length = 5
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            result.Add(field3)

            Dim field4 As New CLS_Template_Fields
            With field4
                .Coord_X = 5
                .Coord_Y = 85
                .Description = ESTADO_DESCARGA_VALUE
                .FieldName = ESTADO_DESCARGA_VALUE
                .FieldType = TiposCampoTexto.Text
                .Hide = False
                .Length = 20
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"c
                .TabIndex = 10
                .Width = 112
                .ActualizaChecka = True
            End With
            result.Add(field4)

            Return result


        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Pairs the book info, named by M_BOOK_NAME, with a template versioned m_Version whose fields
    ''' come from GetTemplateFieldCollection. Any failure is rethrown with a formatted message and
    ''' the original exception kept as the inner one.
    ''' </summary>
    Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Dim ret As CLS_BookStructure = Nothing
        Try
            Dim info As New CLS_BookInfo
            With info
                .Description = CFDI_IMPUESTO
                .IsForModule = True
                .Name = M_BOOK_NAME
                .HeaderTableName = M_BOOK_NAME
            End With
            Dim temp As New CLS_Template
            With temp
                .Description = M_BOOK_NAME
                .Fields = GetTemplateFieldCollection()
                .Version = m_Version
                ret = New CLS_BookStructure(AssemblyName, info, M_TEMPLATE_NAME, temp)
            End With
        Catch ex As Exception
            Throw New Exception(String.Format(MSG_ERROR_VERIFICATE_BOOK_STRUCTURE, ex.Message), ex)
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' The result stays at the function's default of False unless the first sheet has at least one
    ''' row; in that case the rows go to the data layer's VerifyData.
    ''' </summary>
    Public Function VerifyData() As Boolean

        Dim file As String = IO.Path.Combine(Environment.CurrentDirectory, CFDI_IMPUESTO_FILE)
        ' Writes over any existing file of the same name in the current directory.
        CLS_FileAccess.WriteFile(file, GetCFDIImpuestoFile())

        Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(file)
        ' The temporary file is removed before the data is checked, so it is gone whether or not
        ' rows were found, as long as reading the workbook did not throw.
        If IO.File.Exists(file) Then
            IO.File.Delete(file)
        End If

        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0) IsNot Nothing AndAlso ds.Tables(0).Rows.Count > 0 Then

            Dim dt As DataTable = ds.Tables(0)
            m_DAL.VerifyData(dt)
            ' Assigning to the function name sets the value returned below.
            VerifyData = True
        End If

        Return VerifyData
    End Function

    Public Function GetData() As DataTable

        Dim FileMxFacturas As String = CFDI_IMPUESTO_FILE

        Dim file As String = IO.Path.Combine(Environment.CurrentDirectory, FileMxFacturas)


        ' The URL comes from formatting the protocol constant with the host constant and the file
        ' name.
        Dim Link As String = String.Format(MX_FACTURAS_PROTOCOLO_HTTP, MX_FACTURAS_CatChat, FileMxFacturas)

        Dim Client As New WebClient

        Dim Downloaded As Boolean

        Downloaded = False

        ' Any download error is swallowed, and Downloaded stays False so the embedded workbook is
        ' used instead.
        Try
            Client.DownloadFile(New Uri(Link), file)
            Downloaded = True

        Catch

        End Try

        If Downloaded = False Then
            ' Overwrites whatever a failed download may have left at the same path.
            CLS_FileAccess.WriteFile(file, GetCFDIImpuestoFile())
        End If

        Dim ds As DataSet = CLS_Excel.GetExcelDataXLSX(file)
        If IO.File.Exists(file) Then
            IO.File.Delete(file)
        End If

        ' Returns the first sheet without checking that the workbook produced a DataSet with any
        ' tables.
        Return ds.Tables(0)

    End Function


End Class
End Namespace
