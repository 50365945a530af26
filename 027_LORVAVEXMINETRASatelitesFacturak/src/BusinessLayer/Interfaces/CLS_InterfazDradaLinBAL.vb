Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Interfaces
Imports LORVAVEX.EVRERA

Namespace BusinessLayer.Interfaces
''' <summary>
''' Provides the eBook layout for the DradaLin connection: server, user, password, database,
''' database type and export folder.
''' </summary>
Public Class CLS_InterfazDradaLinBAL

    ''' <summary>
    ''' GetBookStructure hides this with a local "GeneralConfig", and that is the name passed to
    ''' CLS_BookStructure.
    ''' </summary>
    Public Const BookName As String = "InterfazDradaLinCfg"

#Region "HOMOLOGAR ESTRUCTURA EBOOK EN DAO DE CADA INTERFAZ PARA QUE AL INSTALAR SE TENGA LA ESTRUCTURA DE LOS EBOOKS PARA LA INTERFAZ"


    ''' <summary>
    ''' Any failure, including an unset [GLOBAL].gUsuario, becomes a plain Exception that carries
    ''' only the original message. The original exception is not attached.
    ''' </summary>
    Public Shared Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            ' This hides the class constant, so this value, not "InterfazDradaLinCfg", goes to
            ' CLS_BookStructure.
            Dim BookName As String = "GeneralConfig"
            Dim BookInfo As New CLS_BookInfo
            With BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = [GLOBAL].gUsuario.Login
                .Name = LNG_Consts.eBook.BookName.InterfazDradaLinCfg
                .Description = "Interfaz DradaLin - Config Interfaz"
                .Status = CLS_BookInfo.eStatus.Open
            End With
            Dim Template As New CLS_Template
            With Template
                .Description = LNG_Consts.eBook.BookName.InterfazDradaLinCfg
                .Fields = GetFieldCollectionStructure()
            End With
            Return New CLS_BookStructure(AssemblyName, BookInfo, BookName, Template)
        Catch ex As Exception
            Dim strMensaje As String = String.Format("No se pudo cargar la estrutura del Ebook de Configuracion de la Interfaz. Motivo: {0}", ex.Message)
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try
    End Function

    ''' <summary>
    ''' Six mandatory text fields at X 5. Y runs 5, 25, 45, 65, 85 and then jumps to 125, which
    ''' leaves an empty row above the export folder. TabIndex 0, 10, 15, 20, 25, 30 keeps the same
    ''' top-to-bottom order. A new field needs a Y and a TabIndex that fit both sequences.
    ''' </summary>
    Public Shared Function GetFieldCollectionStructure() As CLS_Template_Field_Collection
        Try
            Dim _fields As New CLS_Template_Field_Collection
            Dim _field As New CLS_Template_Fields
            With _field
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 5
                '' Nombre del campo de la hoja
                .Description = "SQL Server"
                .Documentation = "Direction del Servidor de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DBServer"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                ' Only DBServer and DBType set Letter; the other fields leave it empty.
                .Letter = LNG_Consts.eBook.AccessType.Editable
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 0
                _fields.Add(_field)

            End With
            Dim _field1 As New CLS_Template_Fields
            With _field1
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 25
                ' Unlike the MsDynamicsGP layout, user, password, database and type come with
                ' preset defaults. None of these fields is read-only, so each preset can be
                ' overwritten.
                .DefaultValue = "sa"
                '' Nombre del campo de la hoja
                .Description = "SQL User"
                .Documentation = "Usuario de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DBUser"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 10
                _fields.Add(_field1)

            End With
            Dim _field2 As New CLS_Template_Fields
            With _field2
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 45
                .DefaultValue = "<DB_PASSWORD>"
                '' Nombre del campo de la hoja
                .Description = "SQL Password"
                .Documentation = "Password de Usuario Sql Server"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DBPassword"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 15
                _fields.Add(_field2)

            End With
            Dim _field3 As New CLS_Template_Fields
            With _field3
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 65
                .DefaultValue = "dbprod"
                '' Nombre del campo de la hoja
                .Description = "Database"
                .Documentation = "Nombre de la Base de Datos"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DBName"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 20
                _fields.Add(_field3)

            End With
            Dim _field4 As New CLS_Template_Fields
            With _field4
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 85
                .DefaultValue = "SAP"
                '' Nombre del campo de la hoja
                .Description = "DradaLin Database Type"
                .Documentation = "Tipo de la Base de Datos DradaLin"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "DBType"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                .Length = 50
                .Letter = LNG_Consts.eBook.AccessType.Editable
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 25
                _fields.Add(_field4)

            End With
            Dim _field5 As New CLS_Template_Fields
            With _field5
                '' Coordenadas X-Y en la hoja para ubicar el campo
                .Coord_X = 5
                .Coord_Y = 125
                ' The folder has no preset, unlike the fields above it, even though isMandatory is
                ' True.
                .DefaultValue = ""
                '' Nombre del campo de la hoja
                .Description = "File Path Export to EDI"
                .Documentation = "Carpeta de Exportación a EDI"
                '' Nombre del Control en el llenado de la Hoja
                .FieldName = "EDI_FilePath"
                '' Tipo de Dato del Campo
                .FieldType = LNG_Consts.eBook.FieldTypes.String

                '' Longitud - Letra - Ceros a la Izquierda para el campo.
                .isMandatory = True 'True = Obligatorio - False = No obligatorio
                ' Folder paths can exceed the 50-character limit used above, so this field allows
                ' 250. It is also the only field here given a Width.
                .Length = 250
                .Letter = String.Empty
                .Read_Only = False ''True = Solo de lectura - False = Escribir
                '' Tipo de Informacion que capturan los campos E:Editable, T:Titulos
                '' D:Detalle, P:Pie de Pagina
                .SectionType = "E"
                .TabIndex = 30
                .Width = 300
                _fields.Add(_field5)

            End With

            Return _fields
        Catch ex As Exception
            Dim strMensaje As String = String.Format("No se pudo cargar la estructura del Ebook de Configuración para DradaLin. Motivo: {0}", ex.Message)
            Console.WriteLine(strMensaje)
            Throw New Exception(strMensaje)
        End Try
    End Function

#End Region

    Public Function GetDocumentId() As Integer
        ' This class keeps no DAO field, so each call builds a new one.
        Dim _InterfazDradaLinDAO As New CLS_InterfazDradaLinDAO

        Return _InterfazDradaLinDAO.GetDocumentId()
    End Function

End Class
End Namespace
