' Defines the generic book for mortgage interest records, in the same form as the bank interest
' book but with its own table, keys and fields. GetTemplateFieldCollection builds nine field
' definitions from fixed values. GetBookStructure wraps them in a template stamped with mVersion,
' adds a CLS_BookInfo for the INTERESES_HIPOTECARIOS table, and returns both in a
' CLS_BookStructure. Apart from GetBookStructure calling the field builder itself, no call order
' is needed and no state is kept between calls. The global gUsuario supplies the last-user login.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports CFDFisico
Imports System.Xml.XPath
Namespace BusinessLayer
Public Class CLS_InteresesHipotecariosBAL

    ' Definen el nombre del libro generico asociado al modulo funcional
    Private Const mBookName As String = "Intereses_Hipotecarios"
    ''' <summary>
    ''' Version text set on the template; it is the same value used by the bank interest book.
    ''' </summary>
    Private mVersion As String = "13.0.0.121"
    ''' <summary>
    ''' Reused as the book Name and HeaderTableName and as the template Description.
    ''' </summary>
    Private mHeaderTableName As String = "INTERESES_HIPOTECARIOS"

    ''' <summary>
    ''' Returns the table name, in upper case, rather than mBookName, and can be read without an
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "INTERESES_HIPOTECARIOS"
        End Get
    End Property

    ''' <summary>
    ''' Este metodo contruye la estructura de campos del libro generico
    ''' </summary>
    ''' <returns>Una coleccion de campos que conforman el template</returns>
    ''' <remarks></remarks>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim L_Row As CLS_Template_Fields
        Dim l_TemplateFieldCollection As New CLS_Template_Field_Collection

        L_Row = New CLS_Template_Fields
        Dim l_TemplateRow As New CLS_Template_Fields

        ' The hidden integer key. Its FieldName ID_INTERESES_HIPO differs from its Description,
        ' and unlike the bank book it sets no DefaultValue.
        l_TemplateRow.Coord_X = 944
        l_TemplateRow.Coord_Y = 8
        l_TemplateRow.Description = "id_intereses"
        l_TemplateRow.FieldName = "ID_INTERESES_HIPO"
        l_TemplateRow.FieldType = "I"
        l_TemplateRow.Hide = True
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 0
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' A new instance is assigned before each block, so entries already added to the collection
        ' are not changed by later assignments.
        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 68
        l_TemplateRow.Coord_Y = 23
        l_TemplateRow.Description = "FOLIO_AUTORIZACION"
        l_TemplateRow.FieldName = "FOLIO_AUTORIZACION"
        l_TemplateRow.FieldType = "C"
        l_TemplateRow.Documentation = "Son las iniciales de nombre que se pondrá al archivo de las company’s. EJ:ACTCOELEC"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 12
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        ' This field is added third but placed lowest on the form (Y 168) and last in tab order
        ' (36). It has a wider box (400) and a longer length (300) than the other fields, which
        ' use 112 and 50.
        l_TemplateRow.Coord_X = 68
        l_TemplateRow.Coord_Y = 168
        l_TemplateRow.Description = "NOMBRE_EMPRESA"
        l_TemplateRow.FieldName = "NOMBRE_EMPRESA"
        l_TemplateRow.FieldType = "C"
        l_TemplateRow.Documentation = "Nombre de la empresa según la constancia fiscal."
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 300
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 36
        l_TemplateRow.Width = 400
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' Hidden session field stored as Id_Sesion under the description Id_Usuario. It uses
        ' TabIndex 4, where the bank book uses 0.
        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 944
        l_TemplateRow.Coord_Y = 33
        l_TemplateRow.Description = "Id_Usuario"
        l_TemplateRow.FieldName = "Id_Sesion"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Hide = True
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Usuario"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 4
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' Visible fields step TabIndex by 4 from 12 to 36, following their vertical order on the
        ' form.
        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 66
        l_TemplateRow.Coord_Y = 48
        l_TemplateRow.Description = "FECHA"
        l_TemplateRow.FieldName = "FECHA"
        ' Like the other date fields it is declared "N", and DisplayFormat dd/MM/yyyy is what
        ' marks it as a date.
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Es la fecha de facturación mensual archivo"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Fecha"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 16
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 66
        l_TemplateRow.Coord_Y = 71
        l_TemplateRow.Description = "FECHA_VENCIMIENTO"
        l_TemplateRow.FieldName = "FECHA_VENCIMIENTO"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "FECHA_VENCIMIENTO de pago.- "
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Importe"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 20
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 43
        l_TemplateRow.Coord_Y = 95
        l_TemplateRow.Description = "FECHA_PERIODO_INICIAL"
        l_TemplateRow.FieldName = "FECHA_PERIODO_INICIAL"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Fecha inicial que cubre el interés"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Debido"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 24
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 14
        l_TemplateRow.Coord_Y = 118
        l_TemplateRow.Description = "FECHA_PERIODO_FINAL"
        l_TemplateRow.FieldName = "FECHA_PERIODO_FINAL"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Fecha final que cubre el interés"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Acumulado"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 28
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' Numeric comprobante number from the monthly file. DisplayFormat is set explicitly to
        ' empty so that no date pattern is applied, unlike the date fields before it.
        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 39
        l_TemplateRow.Coord_Y = 141
        l_TemplateRow.Description = "NO Comprobante de INTERESES"
        l_TemplateRow.FieldName = "NO_DE_COMPROBANTE_INTERESES"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Folio del archivo mensual"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Retenido"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 32
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = String.Empty
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' Returns nine entries in the order they were added; NOMBRE_EMPRESA is third here even
        ' though it is last on the form.
        Return l_TemplateFieldCollection
    End Function


    ''' <summary>
    ''' Este Metedo construye La estructura del libro generico, el Template y sus campos.
    ''' </summary>
    ''' <returns>La Estructura del libro generico necesaya para inicializar y configurar un libro generico</returns>
    ''' <remarks></remarks>
    Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
        ' Builds the book metadata and then the template, and creates the structure only when both
        ' are done.
        Dim l_BookInfo As CLS_BookInfo
        Dim l_Template As CLS_Template
        ' Any exception below is rethrown, so the Return only ever passes back a constructed
        ' structure.
        Dim l_BookStructure As CLS_BookStructure = Nothing
        Try


            l_BookInfo = New CLS_BookInfo
            With l_BookInfo

                ' A new book starts at folio 1 for both its initial and current counters.
                .ActualFolio = 1
                .InitialFolio = 1
                ' If gUsuario is Nothing, the resulting exception is wrapped by the Catch below.
                .LastUser = gUsuario.Login
                .Status = CLS_BookInfo.eStatus.ABIERTO_DIGITALIZACION
                ' The description comes from mBookName, while the name and table come from
                ' mHeaderTableName, so the two texts differ.
                .Description = mBookName
                .HeaderTableName = mHeaderTableName
                .IsForModule = True
                .Name = mHeaderTableName

            End With

            l_Template = New CLS_Template
            With l_Template
                .Description = mHeaderTableName
                ' The fields are rebuilt on each call, so every returned structure owns its own
                ' collection.
                .Fields = GetTemplateFieldCollection()
                .Version = mVersion
            End With

            ' The third argument is the literal "INTERESE_HIPOTECARIO", which is a different text
            ' from both mBookName and the table name.
            l_BookStructure = New CLS_BookStructure(assamblyName, l_BookInfo, "INTERESE_HIPOTECARIO", l_Template)

        Catch ex As Exception
            ' The message carries the module tag [InteresesBAL], the same as the bank book's. The
            ' original exception is kept as InnerException, which can be used to tell which book
            ' failed.
            Throw New Exception(String.Format("Error en GetBookStructure(), metodo sin documentar del modulo [InteresesBAL]: {0}", ex.Message), ex)
        End Try

        Return l_BookStructure
    End Function

End Class
End Namespace
