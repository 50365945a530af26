' Defines the template for a book of transfer-operation data. GetTemplateFieldCollection builds a
' fixed, ordered list of field definitions. GetBookStructure wraps that list, the book name in
' m_BookName and the version string in m_TemplateVersion into a CLS_BookStructure for the assembly
' the caller names. The fields do not depend on any input, so every call yields a fresh collection
' with the same content. Both methods rethrow any failure as a new Exception.
Imports Oracle.ManagedDataAccess.Client
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Public Class CLS_DatosOperacionBAL
    Private m_Data As CLS_DatosOperacionDAL
    ''' <summary>
    ''' Template version written onto the CLS_Template in GetBookStructure; this is the only place
    ''' the class sets a version.
    ''' </summary>
    Private m_TemplateVersion As String = "5.1.0.37"
    ''' <summary>
    ''' Public and writable. A caller that changes it before GetBookStructure changes the book name,
    ''' book description, template description and the name argument of the structure together.
    ''' </summary>
    Public m_BookName As String = "Datos de la Operación Traslativa de Dominio"

    ''' <summary>
    ''' Creates the data-layer object kept in m_Data for the life of this instance.
    ''' </summary>
    Public Sub New()
        m_Data = New CLS_DatosOperacionDAL()
    End Sub

    ''' <summary>
    ''' Builds six field definitions, all CHAR, length 100, width 112, Coord_X 5, in section 'E'c.
    ''' The five visible fields are mandatory and stacked 20 units apart, so TabIndex n sits at
    ''' Coord_Y 5 + 20n: TabIndex 1 at 25 and TabIndex 5 at 105. Collection order follows the order
    ''' of the Add calls below.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            Dim _result As New CLS_Template_Field_Collection
            Dim _Template_Fields As New CLS_Template_Fields

            ' Each field gets a fresh CLS_Template_Fields instance before its properties are set,
            ' so the entries added to the collection stay separate from one another.
            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 25

            _Template_Fields.Description = "TimbreFiscalDigital"
            _Template_Fields.Documentation = "TimbreFiscalDigital"
            _Template_Fields.FieldName = "TimbreFiscalDigital"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = "TimbreFiscalDigital"
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 1
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 45


            _Template_Fields.Description = "NombreEmisor"
            _Template_Fields.Documentation = "Nombre del Emisor"
            _Template_Fields.FieldName = "NombreEmisor"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            ' NombreEmisor and IdArchivo leave Letter empty, while the other fields set Letter to
            ' their own field name.
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 2
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 65


            _Template_Fields.Description = "NumeroFolioOriginal"
            _Template_Fields.Documentation = "Número del Folio Original"
            _Template_Fields.FieldName = "NumeroFolioOriginal"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = "NumeroFolioOriginal"
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 3
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 85


            _Template_Fields.Description = "NumeroFolio"
            _Template_Fields.Documentation = "Número del Folio"
            _Template_Fields.FieldName = "NumeroFolio"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = "NumeroFolio"
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 4
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            _Template_Fields.Coord_Y = 105


            _Template_Fields.Description = "Entidad_Federativa"
            _Template_Fields.Documentation = "Entidad Federativa en la que se ubica el inmueble sujeto a la operacion."
            _Template_Fields.FieldName = "Entidad_Federativa"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = False
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = True
            _Template_Fields.Letter = "Entidad_Federativa"
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 5
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)


            _Template_Fields = New CLS_Template_Fields
            _Template_Fields.Coord_X = 5
            ' IdArchivo is hidden and not mandatory, and it is placed at TabIndex 7 and Coord_Y
            ' 165, outside the 20-unit run of the visible fields.
            _Template_Fields.Coord_Y = 165


            _Template_Fields.Description = "IdArchivo"
            _Template_Fields.Documentation = "IdArchivo"
            _Template_Fields.FieldName = "IdArchivo"
            _Template_Fields.FieldType = "CHAR"
            _Template_Fields.Hide = True
            _Template_Fields.Length = 100
            _Template_Fields.isMandatory = False
            _Template_Fields.Letter = String.Empty
            _Template_Fields.Read_Only = False
            _Template_Fields.SectionType = "E"c
            _Template_Fields.TabIndex = 7
            _Template_Fields.Width = 112
            _result.Add(_Template_Fields)


            Return _result
        Catch ex As Exception
            ' Only the message is carried over, and the original exception is not attached as an
            ' inner exception.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' AssemblyName goes straight into the CLS_BookStructure constructor. The field list is rebuilt
    ''' on each call, so an error from GetTemplateFieldCollection arrives here already rewrapped. It
    ''' is then wrapped again with the message below, this time keeping the inner exception.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim _BookInfo As New CLS_BookInfo

            _BookInfo.Description = m_BookName
            _BookInfo.IsForModule = True
            _BookInfo.Name = m_BookName
            Dim _Template As New CLS_Template
            _Template.Description = m_BookName
            _Template.Fields = Me.GetTemplateFieldCollection()
            _Template.Version = m_TemplateVersion
            Dim _CLS_BookStructure As CLS_BookStructure
            _CLS_BookStructure = New CLS_BookStructure(AssemblyName, _BookInfo, m_BookName, _Template)
            Return _CLS_BookStructure
        Catch ex As Exception
            Throw New Exception(String.Format("Error al obtener la estructura del libro. Ex:{0}", ex.Message), ex)
        End Try
    End Function
End Class
