' Builds the definition of a book for the EM_SECTOR_FINANCIERO table: one method lists its fields
' with screen position, type, length, visibility and tab order, and the other wraps that list in a
' template and book information to produce a book structure. GetBookStructure calls
' GetTemplateFieldCollection on every call, so each structure gets its own newly built field
' collection. The only shared state is the two private constants used for the version and table
' name.
Imports LORVAVEX.MINETRA.BusinessEntities
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.Configuration
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessEntities
Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Utilities
Imports System.IO.FileAccess
Imports System.Math
Imports System.String
Imports DevExpress.XtraReports.UI
Imports EN = LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports BN = LORVAVEX.EVRERA.Satelites.eFacturas.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.MostradorFacturak
Imports System.Drawing.Printing
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports System.Data.SqlClient

Namespace BusinessLayer
    Public Class CLS_SectorFinacieroBAL
        Private mc_Version As String = "1.0"
        ''' <summary>
        ''' Used as the header table name, the book name and the template description, and it
        ''' matches the literal returned by BookName, so renaming one without the other makes them
        ''' disagree.
        ''' </summary>
        Private mc_Tabla_Header As String = "EM_SECTOR_FINANCIERO"

        ''' <summary>
        ''' Exposes the book name without an instance, returning the same text as mc_Tabla_Header.
        ''' </summary>
        Public Shared ReadOnly Property BookName As String
            Get
                Return "EM_SECTOR_FINANCIERO"
            End Get
        End Property

        Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            Dim oFields As New CLS_Template_Field_Collection()
            Dim oField As New CLS_Template_Fields()
            Dim Header As New CLS_Template_Fields()

            '02022021 : Se modificaron las dimensiones de los campos porque se veían muy pequeños
            Header.Coord_X = 1050 : Header.Coord_Y = 14 : Header.Description = "NUMERO" : Header.FieldName = "NUMERO" : Header.FieldType = ENUM_FieldType.Alphanumeric : Header.Hide = True : Header.Length = 50 : Header.SectionType = ENUM_Section.Empresa : Header.Read_Only = False : Header.TabIndex = 0 : Header.Width = 112
            ' NUMERO is hidden and takes TabIndex 0; like ACTIVO it sits at X around 1050, apart
            ' from the visible fields at X 56.
            oFields.Add(Header)

            ' A new CLS_Template_Fields is created before each field is filled, so each entry
            ' added to the collection is its own object.
            Header = New CLS_Template_Fields()
            ' The three visible fields stack at X 56 and Y 36, 58 and 83, with TabIndex 8, 12 and
            ' 16 following the same top-to-bottom order.
            Header.Coord_X = 56 : Header.Coord_Y = 36 : Header.Description = "COD_GLOBAL" : Header.FieldName = "COD_GLOBAL" : Header.FieldType = ENUM_FieldType.Alphanumeric : Header.Documentation = "Clasificación del sector financiero. Ver tabla General Valores Tabla 230 y Tabla 231." : Header.Hide = False : Header.Length = 50 : Header.SectionType = ENUM_Section.Empresa : Header.Read_Only = False : Header.TabIndex = 8 : Header.Width = 112
            oFields.Add(Header)

            Header = New CLS_Template_Fields()
            Header.Coord_X = 56 : Header.Coord_Y = 58 : Header.Description = "SUBCODIGO" : Header.FieldName = "SUBCODIGO" : Header.FieldType = ENUM_FieldType.Alphanumeric : Header.Documentation = "Definición del sub-grupo o subclasificación del sector financiero. Ver tabla General Valores Tabla 232." : Header.Hide = False : Header.Length = 100 : Header.SectionType = ENUM_Section.Empresa : Header.Read_Only = False : Header.TabIndex = 12 : Header.Width = 300
            oFields.Add(Header)

            Header = New CLS_Template_Fields()
            Header.Coord_X = 56 : Header.Coord_Y = 83 : Header.Description = "SUBCONTIENE" : Header.FieldName = "SUBCONTIENE" : Header.FieldType = ENUM_FieldType.Alphanumeric : Header.Documentation = "Describe el subgrupo o subclasificación que se va a utilizar en la clave del Catálogo Contable." : Header.Hide = False : Header.Length = 200 : Header.SectionType = ENUM_Section.Empresa : Header.Read_Only = False : Header.TabIndex = 16 : Header.Width = 500
            oFields.Add(Header)

            Header = New CLS_Template_Fields()
            ' ACTIVO is a Logic field whose Letter text maps the stored values 1 and 0 to the
            ' labels "Sí" and "No".
            Header.Coord_X = 1047 : Header.Coord_Y = 33 : Header.Description = "Activo" : Header.FieldName = "ACTIVO" : Header.FieldType = ENUM_FieldType.Logic : Header.Hide = True : Header.Length = 50 : Header.Letter = "1=Sí;0=No" : Header.SectionType = ENUM_Section.Empresa : Header.Read_Only = False : Header.TabIndex = 16 : Header.Width = 112
            oFields.Add(Header)

            Return oFields
        End Function

        Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
            Dim objBookStructure As CLS_BookStructure = Nothing

            Try
                ' The book starts at folio 1 for both initial and current folio, is marked
                ' Published, and records the login of the global current user.
                Dim oBook_in As New CLS_BookInfo
                With oBook_in
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.EVRERA.[GLOBAL].gUsuario.Login
                    .Status = CLS_BookInfo.eStatus.Published
                    .Description = "<EM_SECTOR_FINANCIERO>"
                    .HeaderTableName = mc_Tabla_Header
                    .IsForModule = True
                    .Name = mc_Tabla_Header
                End With

                Dim template As New CLS_Template
                With template
                    .Description = mc_Tabla_Header
                    .Fields = GetTemplateFieldCollection()
                    .Version = mc_Version
                End With

                ' The caller's assembly name and the fixed logo file name "Logo.bmp" are passed
                ' straight into the structure.
                objBookStructure = New CLS_BookStructure(assamblyName, oBook_in, "Logo.bmp", template)
            Catch ex As Exception
                ' Any failure while building is rethrown with a Spanish message and the original
                ' exception kept as the inner exception, so the method never returns Nothing after
                ' an error.
                Throw New System.Exception(String.Format("Error al obtener la estructura del libro. Mensaje: {0}", ex.Message), ex)
            End Try

            Return objBookStructure
        End Function
    End Class
End Namespace
