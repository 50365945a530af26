' Builds book structures, each pairing a book description with a template of field definitions and
' a version, for a master table and for an Aud_Sucursales book. GetBookStructure takes its name
' and version from the class fields m_BookName and m_Version, and its fields from the overridable
' GetTemplateFieldCollection, so a subclass that overrides that method changes the built template
' too. GetBookStructureAud_suc follows the same steps with its own one-field list and a version
' read from a new CLS_gMaestraBAL. Failures in either builder are rethrown with a
' "GetBookStructure:" prefix, and the original is kept as the inner exception.
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreBusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreDataLayer
Imports LORVAVEX.MINETRA.CFDLIB
Imports LORVAVEX.MINETRA.CoreFoundation.eBookEntryPoint
Imports System.Xml
Imports LORVAVEX.MINETRA.FILTER.SatForm
Imports LORVAVEX.MINETRA.Interfaces
Imports LORVAVEX.MINETRA.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.eFacturas.BL
Imports LORVAVEX.MINETRA.Presentacion.UI.eNOM.Controls


Namespace BusinessLayer

    Partial Public Class CLS_gMaestraBAL
        ''' <summary>
        ''' The gMaestra book's fields, as eFacturasCore's CLS_gMaestraBAL builds them for Guardata's installer;
        ''' AuditaNET's SAT master adds its own to them.
        ''' </summary>
        Public Overridable Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
            ' The fields come from a new instance of the Facturak business class that is given
            ' nothing from this instance.
            Return New Facturak.Business.CLS_gMaestraBAL().GetTemplateFieldCollection()
        End Function
        Public Overridable Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructureItem As CLS_BookStructure = Nothing

            Try
                Dim BookInfoItem As New CLS_BookInfo()
                Dim Template As CLS_Template
                With BookInfoItem
                    ' The same Spanish text is used again as the structure's description when the
                    ' book structure is built below.
                    .Description = "Tabla maestra de guardata"
                    .IsForModule = True
                    .Name = m_BookName
                End With

                Template = New CLS_Template()
                With Template
                    .Description = m_BookName
                    .Fields = GetTemplateFieldCollection()
                    .Version = m_Version
                End With

                BookStructureItem = New CLS_BookStructure(AssemblyName, BookInfoItem, "Tabla maestra de guardata", Template)


            Catch ex As Exception
                Dim description As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(description, ex)
            End Try
            Return BookStructureItem
        End Function

        '---------BOOK PARA Aud_Sucursales-------
        Public Overridable Function GetTemplateFieldCollectionAud_Suc() As CLS_Template_Field_Collection
            Try
                ' The collection holds exactly one visible, editable text field: it sits at X 0, Y
                ' 300, is 112 wide, takes up to 300 characters, and is in section "E" at tab index
                ' 1.
                Dim FieldCollection As New CLS_Template_Field_Collection
                Dim Field As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

                Field = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields()
                Field.Coord_X = 0
                Field.Coord_Y = 300
                Field.Description = "ImportFilePathCancel"
                Field.FieldName = "ImportFilePathCancel"
                Field.FieldType = "TEXTO"
                Field.Hide = False
                Field.Length = 300
                Field.Letter = "A"
                Field.Read_Only = False
                Field.SectionType = "E"
                Field.TabIndex = 1
                Field.Width = 112
                FieldCollection.Add(Field)

                Return FieldCollection
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Function
        Public Overridable Function GetBookStructureAud_suc(ByVal AssemblyName As String) As CLS_BookStructure
            Dim BookStructureItem As CLS_BookStructure = Nothing

            Try
                ' Both the book info and the template use the name Aud_Sucursales, while the
                ' structure below is built with the fixed assembly name "AuditaNet".
                Dim BookInfoItem As New CLS_BookInfo()
                With BookInfoItem
                    .Description = "Sucursales"
                    .IsForModule = True
                    .Name = "Aud_Sucursales"
                End With

                Dim B_gmaestra As New CLS_gMaestraBAL
                Dim VersionTab As String = B_gmaestra.getVersionAud_Sucursal()

                Dim Template As New CLS_Template()

                With Template
                    .Description = "Aud_Sucursales"
                    .Fields = GetTemplateFieldCollectionAud_Suc()
                    ' The version is joined as text, not added as a number. A stored version "3"
                    ' becomes "31", and every build from that same stored value gives "31" again.
                    .Version = VersionTab + "1"
                End With

                BookStructureItem = New CLS_BookStructure("AuditaNet", BookInfoItem, "Book para almacenar los datos de la compania.", Template)


            Catch ex As Exception
                Dim description As String = String.Format("GetBookStructure: {0}", ex.Message)
                Throw New Exception(description, ex)
            End Try
            Return BookStructureItem
        End Function

    End Class

End Namespace
