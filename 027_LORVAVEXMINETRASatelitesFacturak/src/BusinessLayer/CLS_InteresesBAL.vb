' Defines the generic book for bank interest records: its header fields, their screen layout and
' the book's metadata. GetTemplateFieldCollection builds eight field definitions from fixed
' values. GetBookStructure calls it, puts the fields in a template stamped with mVersion, pairs
' that template with a CLS_BookInfo, and returns both wrapped in a CLS_BookStructure. Apart from
' that one internal call, the methods need no call order and keep no state between calls, so each
' call returns new objects. The only outside input is the global gUsuario, read for the last-user
' login.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.EVRERA.GLOBAL
Imports CFDFisico
Imports System.Xml.XPath
Namespace BusinessLayer
Public Class CLS_InteresesBAL

    ' Definen el nombre del libro generico asociado al modulo funcional
    Private Const mBookName As String = "Intereses"
    ''' <summary>
    ''' Version text copied onto the template on every GetBookStructure call.
    ''' </summary>
    Private mVersion As String = "13.0.0.121"
    ''' <summary>
    ''' Reused as the book's Name and HeaderTableName and as the template Description, so these
    ''' three always match.
    ''' </summary>
    Private mHeaderTableName As String = "InteresesBanamex"

    ''' <summary>
    ''' Returns the same text as mHeaderTableName, not mBookName, and can be read without an
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly Property BookName() As String
        Get
            Return "InteresesBanamex"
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

        ' The hidden integer key. Its DefaultValue is the text of a sequence call rather than a
        ' number, and it is stored as given.
        l_TemplateRow.Coord_X = 1050
        l_TemplateRow.Coord_Y = 14
        l_TemplateRow.Description = "id_intereses"
        l_TemplateRow.FieldName = "id_intereses"
        l_TemplateRow.FieldType = "I"
        l_TemplateRow.Hide = True
        l_TemplateRow.DefaultValue = "seq_InteresesBanamex.nextval"
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        ' Hidden fields get TabIndex 0; visible ones step by 4 (8, 12, 16, 20, 24, 28), which
        ' leaves room to insert fields between them.
        l_TemplateRow.TabIndex = 0
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' A new instance is assigned before each block sets its values. If the previous object
        ' were reused, the entry already added would be changed and the collection would hold the
        ' same object several times.
        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 56
        l_TemplateRow.Coord_Y = 27
        l_TemplateRow.Description = "Folio"
        l_TemplateRow.FieldName = "Folio"
        l_TemplateRow.FieldType = "C"
        l_TemplateRow.Documentation = "Son las iniciales de nombre que se pondrá al archivo de las company’s.  EJ: ACTCOELEC"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 8
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 53
        l_TemplateRow.Coord_Y = 59
        l_TemplateRow.Description = "Nombre de la empresa"
        l_TemplateRow.FieldName = "nombre_empresa"
        l_TemplateRow.FieldType = "C"
        l_TemplateRow.Documentation = "Nombre de la empresa según la constancia fiscal."
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 12
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 51
        l_TemplateRow.Coord_Y = 92
        l_TemplateRow.Description = "Cta"
        l_TemplateRow.FieldName = "CTA"
        l_TemplateRow.FieldType = "C"
        l_TemplateRow.Documentation = "CTA es el número que cada usuario del banco tiene asignada para sus firmas electrónicas"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 16
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 911
        l_TemplateRow.Coord_Y = 27
        l_TemplateRow.Description = "Id_Usuario"
        ' The stored name is Id_Sesion while Description says Id_Usuario; code that reads this
        ' field must use Id_Sesion.
        l_TemplateRow.FieldName = "Id_Sesion"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Hide = True
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Usuario"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 0
        l_TemplateRow.Width = 112
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 379
        l_TemplateRow.Coord_Y = 29
        l_TemplateRow.Description = "Recepción"
        l_TemplateRow.FieldName = "Recepcion"
        ' Dates are declared with FieldType "N", the same as the numeric session field. Only
        ' DisplayFormat dd/MM/yyyy marks them as dates.
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Fecha en que acreditan el interés a nuestra cuenta"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Fecha"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 20
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 379
        l_TemplateRow.Coord_Y = 60
        l_TemplateRow.Description = "Desde"
        l_TemplateRow.FieldName = "Desde"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Fecha inicial que cubre el interés"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Importe"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 24
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        l_TemplateRow = New CLS_Template_Fields
        l_TemplateRow.Coord_X = 379
        l_TemplateRow.Coord_Y = 93
        l_TemplateRow.Description = "Hasta"
        l_TemplateRow.FieldName = "Hasta"
        l_TemplateRow.FieldType = "N"
        l_TemplateRow.Documentation = "Fecha final que cubre el interés"
        l_TemplateRow.Hide = False
        l_TemplateRow.Length = 50
        l_TemplateRow.Letter = "Debido"
        l_TemplateRow.SectionType = "E"
        l_TemplateRow.Read_Only = False
        l_TemplateRow.TabIndex = 28
        l_TemplateRow.Width = 112
        l_TemplateRow.DisplayFormat = "dd/MM/yyyy"
        l_TemplateFieldCollection.Add(l_TemplateRow)

        ' Entries come back in the order they were added: id_intereses, Folio, nombre_empresa,
        ' CTA, Id_Sesion, Recepcion, Desde, Hasta.
        Return l_TemplateFieldCollection
    End Function


    ''' <summary>
    ''' Este Metedo construye La estructura del libro generico, el Template y sus campos.
    ''' </summary>
    ''' <returns>La Estructura del libro generico necesaya para inicializar y configurar un libro generico</returns>
    ''' <remarks></remarks>
    Public Function GetBookStructure(ByVal assamblyName As String) As CLS_BookStructure
        ' Builds the metadata first and then the template, and creates the structure only after
        ' both are complete.
        Dim l_BookInfo As CLS_BookInfo
        Dim l_Template As CLS_Template
        ' Starts as Nothing, but any failure is rethrown below, so a returned value is always a
        ' fully built structure.
        Dim l_BookStructure As CLS_BookStructure = Nothing
        Try


            l_BookInfo = New CLS_BookInfo
            With l_BookInfo

                ' Both folio counters start at 1 for a new book.
                .ActualFolio = 1
                .InitialFolio = 1
                ' If gUsuario is Nothing, the resulting exception is caught and wrapped below like
                ' any other failure.
                .LastUser = gUsuario.Login
                .Status = CLS_BookInfo.eStatus.ABIERTO_DIGITALIZACION
                .Description = mBookName
                .HeaderTableName = mHeaderTableName
                .IsForModule = True
                .Name = mHeaderTableName

            End With

            l_Template = New CLS_Template
            With l_Template
                .Description = mHeaderTableName
                ' The field collection is rebuilt on each call, so two structures never share
                ' field objects.
                .Fields = GetTemplateFieldCollection()
                .Version = mVersion
            End With

            ' "INTERESES" is a separate literal that differs from mBookName and from the table
            ' name. Changing it changes only this argument.
            l_BookStructure = New CLS_BookStructure(assamblyName, l_BookInfo, "INTERESES", l_Template)

        Catch ex As Exception
            ' Prefixes the message with the method and module name and keeps the original
            ' exception as InnerException.
            Throw New Exception(String.Format("Error en GetBookStructure(), metodo sin documentar del modulo [InteresesBAL]: {0}", ex.Message), ex)
        End Try

        Return l_BookStructure
    End Function

End Class
End Namespace
