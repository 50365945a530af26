' Makes the SAT TipoOtroPago catalog usable for key lookups, for the eBook framework and for
' loading. ExisteEnCatalogo looks keys up in a table it caches after the first non-empty fetch.
' GetBookStructure wraps a two-field template, whose description field is wider than in the
' sibling catalogs, into a book description. VerifyData reads the embedded spreadsheet through a
' temporary file and passes its first sheet to the same data-layer object. VerifyData leaves the
' lookup cache untouched.
Imports CLS = LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.My.Resources
Imports System.IO
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace Business
    Public Class CLS_SATTipoOtroPagoBAL
        '<--MODIFICADO--->
        '<VERSION> 4.4.5.8

        '<TITULO>MODIFICACIÓN CATALOGOS DEL SAT</TITULO>
        '<TIPO FECHA="20231008"/>

        '<Datos IdAccion="0" DESCR="Modificación de catalogos de las cafes de regimen el elemento TipoOtroPago"/>
        '--->

        Public Const m_Version As String = "4.4.5.8"
        Public Const m_BookName As String = "SATTipoOtroPago"

        ''' <summary>
        ''' The one data-layer instance, behind both catalog lookups and the spreadsheet load.
        ''' </summary>
        Private m_TipoOtroPagoDAL As New CLS.CLS_SATTipoOtroPagoDAL
        ''' <summary>
        ''' Lookup cache for ExisteEnCatalogo, empty (Nothing) until first used.
        ''' </summary>
        Private m_DtCatalogo As DataTable

        Public Function ExisteEnCatalogo(ByVal ClaveTipoOtroPago As String) As Boolean

            ' Fetches only while the cache is absent or has no rows. A catalog with no rows is
            ' re-fetched on every call, and a filled cache stays in place for the life of the
            ' instance.
            If m_DtCatalogo Is Nothing OrElse m_DtCatalogo.Rows.Count <= 0 Then m_DtCatalogo = m_TipoOtroPagoDAL.GetCatalogo

            ' The key and the key column name are inserted into a resource format string to form
            ' the filter. It runs over current rows without sorting.
            Dim drCat As DataRow() = m_DtCatalogo.Select(String.Format(My.eFacturasCore.Resources.eFacturas_FrmtWS_FiltroDTVerShowMostrarTableroConFecha, ClaveTipoOtroPago, My.eFacturasCore.Resources.Strings_Clave), String.Empty, DataViewRowState.CurrentRows)

            ' Any match at all gives True, even when the key is repeated.
            Return drCat IsNot Nothing AndAlso drCat.Length > 0
        End Function

        ''' <summary>
        ''' Template fields for GetBookStructure; an override here changes the book it builds.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As cls_Template_Field_Collection

            Try

                Dim myCLS_Template_Fields As New cls_Template_Field_Collection()
                Dim Template_Field As New cls_Template_Fields


                ' Key field: string, 50 characters, at 5,5, with tab index 5 so it is first.
                Template_Field = New cls_Template_Fields
                With Template_Field
                    .Coord_X = 5
                    .Coord_Y = 5
                    .Description = My.eFacturasCore.Resources.Strings_Clave
                    .FieldName = My.eFacturasCore.Resources.Strings_Clave
                    .FieldType = My.eFacturasCore.Resources.Strings_FieldTypeString
                    .Hide = False
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 5
                    .Width = 112
                End With
                myCLS_Template_Fields.Add(Template_Field)


                ' Description field: text, 20 units below the key (Y 25 against 5), width 112,
                ' after the key in tab order (10 after 5). It allows 600 characters, against 100
                ' in the other catalogs' templates.
                Template_Field = New cls_Template_Fields
                With Template_Field
                    .Coord_X = 5
                    .Coord_Y = 25
                    .Description = My.eFacturasCore.Resources.Strings_Descripcion
                    .FieldName = My.eFacturasCore.Resources.Strings_Descripcion
                    .FieldType = My.eFacturasCore.Resources.Strings_FieldTypeText
                    .Hide = False
                    .Length = 600
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"c
                    .TabIndex = 10
                    .Width = 112
                End With
                myCLS_Template_Fields.Add(Template_Field)


                Return myCLS_Template_Fields

            Catch ex As Exception
                ' Only the caught message is kept in the rethrown Exception.
                Throw New Exception(ex.Message)
            End Try

        End Function

        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure


            Try

                Dim info As New CLS_BookInfo()

                With info
                    .Description = My.eFacturasCore.Resources.BookDescTipoOtroPago
                    .IsForModule = True
                    ' Name and header table name are set from one resource string.
                    .Name = My.eFacturasCore.Strings.xSATTipoOtroPago
                    .HeaderTableName = My.eFacturasCore.Strings.xSATTipoOtroPago
                End With

                Dim template As New CLS_Template
                template.Description = My.eFacturasCore.Strings.xSATTipoOtroPago
                template.Fields = GetTemplateFieldCollection()
                template.Version = CFD33.Cls_BoxsDefaultTemplate.Integration_Version

                ' Assembled with the default integration section from resources and the default
                ' template class's version.
                Return New CLS_BookStructure(AssemblyName, info, My.eFacturasCore.Resources.Integration_DefaultSection, template)
            Catch ex As Exception
                ' A resource format string wraps the message, and the original exception is kept
                ' as inner.
                Throw New Exception(String.Format(My.eFacturasCore.Resources.ErrOnExecuteSpr, ex.Message), ex)
            End Try

        End Function

        ''' <summary>
        ''' False when no table or no rows come back from the spreadsheet. True only after the data
        ''' layer has consumed the first table.
        ''' </summary>
        Public Function VerifyData() As Boolean

            Dim VerifyDataOK As Boolean
            ' The embedded spreadsheet is written to the current working directory, parsed into a
            ' DataSet, and the file is deleted right after parsing.
            Dim Path As String = System.IO.Path.Combine(Environment.CurrentDirectory, My.eFacturasCore.Strings.b0xSATTipoOtroPago_xlsx)
            CLS_FileAccess.WriteFile(Path, My.eFacturasCore.Resources.SATTipoOtroPago)

            Dim dsExcel As DataSet = CLS_Excel.GetExcelDataXLSX(Path)
            If File.Exists(Path) Then File.Delete(Path)

            ' Both empty checks return the default False without calling the data layer.
            If dsExcel Is Nothing OrElse dsExcel.Tables.Count <= 0 Then
                Return VerifyDataOK
            Else
                If dsExcel.Tables(0) Is Nothing OrElse dsExcel.Tables(0).Rows.Count <= 0 Then
                    Return VerifyDataOK
                End If
            End If
            Dim dtExcel As DataTable = dsExcel.Tables(0)


            ' Only the first table goes to the data layer; any other sheets are ignored.
            m_TipoOtroPagoDAL.VerifyData(dtExcel)
            VerifyDataOK = True

            Return VerifyDataOK

        End Function


    End Class
End Namespace
