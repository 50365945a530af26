' Registers a document-digitisation structure as a subclass of CLS_AssemblyStructure. It defines
' five books and returns them in a fixed order from GetDefaultBookStruct: configuration, parent
' documents, document types, document types per application, and notes. Each Get…BookStructure
' method fills a CLS_BookInfo, builds a field collection, wraps the fields in a CLS_Template
' stamped with TemplateVersion, and returns a CLS_BookStructure tagged with the assembly name.
' ExecuteAssemblyBookStructure first runs the base routine and then adds extra columns to the
' table that CLS_MAESTRA reports for the ENT_DOC_PADRE book, using a guarded SQL batch.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace BusinessLayer.AssemblyStructures


    ''' <summary>
    ''' Every book this class builds carries the assembly name that was passed to its only
    ''' constructor.
    ''' </summary>
    Public Class CLS_Digitalizador
        Inherits CoreFoundation.eBook.BusinessLayer.CLS_AssemblyStructure

        Private m_AssemblyName As String = "@M"

        ''' <summary>
        ''' All five templates built below take this value as their Version, so changing it changes
        ''' the version of every book at once.
        ''' </summary>
        Public Const TemplateVersion As String = "4.0.2.2"
        ''' <summary>
        ''' MyBase.New() runs before the name is stored, so the base constructor never sees the name
        ''' passed in here.
        ''' </summary>
        Public Sub New(AssemblyName As String)
            MyBase.New()
            m_AssemblyName = AssemblyName
        End Sub
        ''' <summary>
        ''' Runs the inherited routine and then alters the parent-document table. Both steps share
        ''' one Try, so a failure in either surfaces as the same wrapped message.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer

            Try

                ' The base call comes first, so whatever it sets up is in place before the ALTER
                ' batch asks CLS_MAESTRA for the ENT_DOC_PADRE table name.
                MyBase.ExecuteAssemblyBookStructure()
                ' This step runs only after the base call returns without throwing. An exception
                ' from the base skips the column changes entirely.
                Me.AlterTableDocumentos()
            Catch ex As Exception
                ' Only the inner exception's message is copied into the new Spanish text. Its type
                ' and stack are not attached as an InnerException.
                Throw New Exception(String.Format("Error al crear la Estructura 'Gestion de Documentos': {0}", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Returns a fixed display text that does not depend on the assembly name.
        ''' </summary>
        Public Overrides Function GetAssemblyDescription() As String
            Return "Estructura para Gestión de Documentos (Funcionario Digitalizador)"
        End Function

        ''' <summary>
        ''' The icon comes from the project's embedded resources, not from any per-instance state.
        ''' </summary>
        Public Overrides Function GetAssemblyIcon() As System.Drawing.Image
            Return My.Resources.MinetraLogo
        End Function

        ''' <summary>
        ''' Returns the name given to the constructor, which is the same value passed to every
        ''' Get…BookStructure call in GetDefaultBookStruct.
        ''' </summary>
        Public Overrides Function GetAssemblyName() As String
            Return m_AssemblyName
        End Function

        Public Overrides Function GetAssemblyUrl() As String
            Return "http://www.vendor.example/"
        End Function

        ''' <summary>
        ''' Builds a new list on every call. Callers therefore get fresh CLS_BookStructure objects
        ''' each time, not shared instances.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of CoreFoundation.eBook.BusinessLayer.CLS_BookStructure)
            Dim l_List As New List(Of CLS_BookStructure)
            Try


                ' The order here is the order of the returned list: configuration, parent
                ' documents, document types, per-application types, notes. Code that indexes the
                ' list by position depends on it.
                l_List.Add(GetDigitalConfiguracionBookStructure(m_AssemblyName))
                l_List.Add(GetDocumentosPadreBookStructure(m_AssemblyName))
                l_List.Add(GetTipoDocumentosBookStructure(m_AssemblyName))
                l_List.Add(GetDigitalDocumentosBookStructure(m_AssemblyName))
                l_List.Add(GetNotasObservacionesBookStructure(m_AssemblyName))

                Return l_List
            Catch ex As Exception
                ' If any builder throws, the partly filled list is dropped and the builder's own
                ' message is wrapped a second time. The final text therefore nests two Spanish
                ' prefixes.
                Throw New Exception(String.Format("Error al construir la Estructura de datos 'Digitalizacion de Documentos': {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Builds the configuration book, which has two free-text fields and no mandatory field.
        ''' </summary>
        Public Function GetDigitalConfiguracionBookStructure(_AssemblyName As String) As CLS_BookStructure
            Try

                Dim l_BookDescription As String = "Configuracion de Digitalizacion"
                Dim l_BookInfo As New CLS_BookInfo

                ' The folio counters both start at 1. This is the same in every book in this
                ' class.
                l_BookInfo.ActualFolio = 1
                l_BookInfo.InitialFolio = 1
                ' The book is stamped with the login of the global gUsuario current at build time,
                ' so building needs that global to be set.
                l_BookInfo.LastUser = gUsuario.Login
                l_BookInfo.Name = "ENT_CONF_DIGITAL"
                l_BookInfo.Description = "Configuracion de Digitalizacion"
                ' The book is created open and linked to the module identified by the global
                ' gnOPCION_OBJETO_CONTRATO. Four of the five books here do this.
                l_BookInfo.Status = CLS_BookInfo.eStatus.ABIERTO
                l_BookInfo.IsForModule = True
                l_BookInfo.ModuleName = gnOPCION_OBJETO_CONTRATO

                ' Fields are added in display order. The same local variable is reassigned to a
                ' fresh CLS_Template_Fields before each field is filled.
                Dim l_Fields As New CLS_Template_Field_Collection
                Dim l_TemplateFields As New CLS_Template_Fields

                With l_TemplateFields

                    ' Fields sit in a single column at X = 0, and Y steps by 20 per field. Here
                    ' the fields are at 0 and 20; in the per-application book the eighth field
                    ' lands at 140.
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Nombre Configuracion digitalizacion"
                    .Documentation = "Nombre Configuracion digitalizacion"
                    ' Unlike the other books, this field name contains spaces and repeats its
                    ' description word for word.
                    .FieldName = "Nombre Configuracion digitalizacion"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    ' Both configuration fields are optional, so an empty configuration record
                    ' passes the mandatory check.
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' Both fields here share TabIndex 0. In the other books the tab index rises
                    ' with each field.
                    .TabIndex = 0
                    ' Width matches Length (500) for these fixed-text fields.
                    .Width = 500
                End With
                l_Fields.Add(l_TemplateFields)

                ' A new instance is made before the second field is filled, so setting its
                ' properties does not change the first field.
                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Path configuracion digitalizacion"
                    .Documentation = "Path configuracion digitalizador"
                    ' The field is named just "Path", while its description and documentation
                    ' carry the longer wording.
                    .FieldName = "Path"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    .isMandatory = False
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 500
                End With
                l_Fields.Add(l_TemplateFields)


                Dim l_Template As New CLS_Template
                ' The template is described by the book's internal name (ENT_CONF_DIGITAL), not by
                ' the Spanish display text in l_BookDescription.
                l_Template.Description = l_BookInfo.Name
                l_Template.Fields = l_Fields
                l_Template.Version = TemplateVersion

                ' The display description goes to the CLS_BookStructure constructor, separately
                ' from l_BookInfo.Description, even though both hold the same text here.
                Return New CLS_BookStructure(_AssemblyName, l_BookInfo, l_BookDescription, l_Template)
            Catch ex As Exception
                ' The method name is put into the message so the failing builder can be seen once
                ' GetDefaultBookStruct wraps it again.
                Throw New Exception("Error al construir la Estructura de datos GetDigitalConfiguracionBookStructure: " & ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Builds the parent-document book. Its internal name ENT_DOC_PADRE is also the key
        ''' AlterTableDocumentos uses to find the table to alter.
        ''' </summary>
        Public Function GetDocumentosPadreBookStructure(_AssemblyName As String) As CLS_BookStructure
            Try
                Dim l_BookDescription As String = "Documentos Padre"
                Dim l_BookInfo As New CLS_BookInfo

                l_BookInfo.ActualFolio = 1
                l_BookInfo.InitialFolio = 1
                l_BookInfo.LastUser = gUsuario.Login
                l_BookInfo.Name = "ENT_DOC_PADRE"
                l_BookInfo.Description = "Documentos Padre"
                l_BookInfo.Status = CLS_BookInfo.eStatus.ABIERTO
                l_BookInfo.IsForModule = True
                l_BookInfo.ModuleName = gnOPCION_OBJETO_CONTRATO

                Dim l_Fields As New CLS_Template_Field_Collection
                Dim l_TemplateFields As New CLS_Template_Fields

                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 0
                    ' The accented "Código" is used as both description and field name. Code that
                    ' looks the field up by name must match the accent exactly.
                    .Description = "Código"
                    .Documentation = "Código del Documento Padre"
                    .FieldName = "Código"
                    ' The code uses the CharacterDynamicChangeCase type and is mandatory. The
                    ' description below uses CharacterFixed.
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    ' The on-screen width (112) is much smaller than the 50-character length. All
                    ' 50-length codes in this class use this pairing.
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Descripcion"
                    .Documentation = "Descripcion Documento Padre"
                    .FieldName = "Descripcion"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    .isMandatory = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' The tab index steps by 10, giving 0 then 10.
                    .TabIndex = 10
                    .Width = 500
                End With
                l_Fields.Add(l_TemplateFields)

                Dim l_Template As New CLS_Template
                l_Template.Description = l_BookInfo.Name
                l_Template.Fields = l_Fields
                l_Template.Version = TemplateVersion

                Return New CLS_BookStructure(_AssemblyName, l_BookInfo, l_BookDescription, l_Template)
            Catch ex As Exception
                Throw New Exception("Error al construir la Estructura de datos GetDocumentosPadreBookStructure: " & ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Builds the document-type book. Each type points back to a parent document through its
        ''' Padre_Documento field.
        ''' </summary>
        Public Function GetTipoDocumentosBookStructure(_AssemblyName As String) As CLS_BookStructure
            Try
                Dim l_BookDescription As String = "Tipos de Documentos"
                Dim l_BookInfo As New CLS_BookInfo

                l_BookInfo.ActualFolio = 1
                l_BookInfo.InitialFolio = 1
                l_BookInfo.LastUser = gUsuario.Login
                l_BookInfo.Name = "ENT_TIPO_DOCUMENTO"
                ' This BookInfo description differs from l_BookDescription, so the two texts shown
                ' for this book are not the same.
                l_BookInfo.Description = "Descripcion Tipos Documento"
                l_BookInfo.Status = CLS_BookInfo.eStatus.ABIERTO
                l_BookInfo.IsForModule = True
                l_BookInfo.ModuleName = gnOPCION_OBJETO_CONTRATO

                Dim l_Fields As New CLS_Template_Field_Collection
                Dim l_TemplateFields As New CLS_Template_Fields

                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Código Tipo Documento"
                    .Documentation = "Código Tipo Documento"
                    ' This field name reappears in the per-application book with the same length
                    ' 50 and the same type, which lets values line up between the two books.
                    .FieldName = "Código Tipo Documento"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Nombre"
                    .Documentation = "Nombre Tipo Documento"
                    .FieldName = "Nombre"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    ' The type name is limited to 50 characters, unlike the 500-character
                    ' description that follows it.
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Descripcion"
                    ' The documentation text mentions the parent document although the field sits
                    ' in the type book. Only Description and FieldName set what the field is
                    ' called.
                    .Documentation = "Descripcion Documento Padre"
                    .FieldName = "Descripcion"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    .isMandatory = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 500
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "Padre_Documento"
                    .Documentation = "Código del Documento Padre"
                    ' Its length (50) and documentation match the parent book's Código field, so a
                    ' parent code fits here without truncation.
                    .FieldName = "Padre_Documento"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' With four fields, the tab indexes run 0, 10, 20, 30 and the Y coordinates
                    ' run 0, 20, 40, 60.
                    .TabIndex = 30
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                Dim l_Template As New CLS_Template
                l_Template.Description = l_BookInfo.Name
                l_Template.Fields = l_Fields
                l_Template.Version = TemplateVersion

                Return New CLS_BookStructure(_AssemblyName, l_BookInfo, l_BookDescription, l_Template)
            Catch ex As Exception
                Throw New Exception("Error al construir la Estructura de datos GetTipoDocumentosBookStructure: " & ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Builds the per-application document-type book. At eight fields it is the largest book
        ''' here, and every one of its fields is mandatory.
        ''' </summary>
        Public Function GetDigitalDocumentosBookStructure(_AssemblyName As String) As CLS_BookStructure
            Try
                ' The display description speaks of types per application, while the internal name
                ' is ENT_TIPO_DOCU_APP.
                Dim l_BookDescription As String = "Tipos de Documentos por Aplicacion"
                Dim l_BookInfo As New CLS_BookInfo

                l_BookInfo.ActualFolio = 1
                l_BookInfo.InitialFolio = 1
                l_BookInfo.LastUser = gUsuario.Login
                l_BookInfo.Name = "ENT_TIPO_DOCU_APP"
                l_BookInfo.Description = "Tipo de Documetos por Aplicacion"
                l_BookInfo.Status = CLS_BookInfo.eStatus.ABIERTO
                l_BookInfo.IsForModule = True
                l_BookInfo.ModuleName = gnOPCION_OBJETO_CONTRATO

                Dim l_Fields As New CLS_Template_Field_Collection
                Dim l_TemplateFields As New CLS_Template_Fields

                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Código_App"
                    .Documentation = "Código Aplicacion"
                    ' This field name and the next one (Nombre_App) are defined the same way in
                    ' the notes book, so both books use the same application key.
                    .FieldName = "Código_App"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Nombre Aplicacion"
                    .Documentation = "Nombre Aplicacion"
                    .FieldName = "Nombre_App"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    ' In this book the tab indexes step by 5 for the first five fields (0 to 20),
                    ' then by 10 (30, 40, 50).
                    .TabIndex = 5
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)


                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Tipo de Documento por App"
                    .Documentation = "Tipo de Documento por App"
                    .FieldName = "Tipo_Documento_App"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)


                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "Digitalizador APP"
                    .Documentation = "Digitalizador APP"
                    .FieldName = "Digitalizador_App"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "Nombre"
                    .Documentation = "Nombre Tipo Documento"
                    ' These values repeat the "Nombre" field of the type book: same name, length
                    ' 50, same type.
                    .FieldName = "Nombre"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "Código Tipo Documento"
                    ' The documentation lists the kinds of structure this code may refer to, while
                    ' the field name matches the type book's code field.
                    .Documentation = "Estructura (Entidad, Liquidacion, Accion)"
                    .FieldName = "Código Tipo Documento"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                    .isMandatory = True
                    .Length = 50
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                l_Fields.Add(l_TemplateFields)

                'Observacion 
                l_TemplateFields = New CLS_Template_Fields
                With l_TemplateFields

                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "Observacion"
                    .Documentation = "Observacion"
                    .FieldName = "Observacion"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    ' Observacion is mandatory and allows 500 characters. The Nota_Observacion
                    ' field below allows 4000.
                    .isMandatory = True
                    .Length = 500
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 500
                End With
                l_Fields.Add(l_TemplateFields)

                l_TemplateFields = New CLS_Template_Fields

                With l_TemplateFields
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = "Nota_Observacion"
                    .Documentation = "Nota_Observacion"
                    .FieldName = "Nota_Observacion"
                    .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                    .isMandatory = True
                    ' At 4000 characters and width 700, this is the longest and widest kind of
                    ' field in the class. The notes book uses the same definition.
                    .Length = 4000
                    .Letter = String.Empty
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Width = 700
                End With
                l_Fields.Add(l_TemplateFields)

                Dim l_Template As New CLS_Template
                ' As in the other builders, the template takes the internal book name as its
                ' description and the shared TemplateVersion.
                l_Template.Description = l_BookInfo.Name
                l_Template.Fields = l_Fields
                l_Template.Version = TemplateVersion
                Return New CLS_BookStructure(_AssemblyName, l_BookInfo, l_BookDescription, l_Template)

            Catch ex As Exception
                ' The per-application name in this message does not match the method's own name,
                ' so searches by method name will not find it.
                Throw New Exception("Error al construir la Estructura de datos GetTipoDocumentosAplicacionBookStructure: " & ex.Message)
            End Try

        End Function
        ''' <summary>
        ''' Unlike the other four books, this one never sets IsForModule or ModuleName, so both keep
        ''' CLS_BookInfo's defaults. Its error text is the same as that of the per-application
        ''' book, so the two cannot be told apart from the message alone.
        ''' </summary>
        Public Function GetNotasObservacionesBookStructure(_AssemblyName As String) As CLS_BookStructure
            Try
                Try
                    ' The display description and BookInfo.Description are identical here, as in
                    ' the configuration and parent books.
                    Dim l_BookDescription As String = "Notas Observaciones Digitalizacion"
                    Dim l_BookInfo As New CLS_BookInfo

                    l_BookInfo.ActualFolio = 1
                    l_BookInfo.InitialFolio = 1
                    l_BookInfo.LastUser = gUsuario.Login
                    ' The internal name ENT_NOTA_OBSERVACIONES is also the template description
                    ' set further down.
                    l_BookInfo.Name = "ENT_NOTA_OBSERVACIONES"
                    l_BookInfo.Description = "Notas Observaciones Digitalizacion"
                    l_BookInfo.Status = CLS_BookInfo.eStatus.ABIERTO

                    Dim l_Fields As New CLS_Template_Field_Collection
                    Dim l_TemplateFields As New CLS_Template_Fields

                    With l_TemplateFields

                        .Coord_X = 0
                        .Coord_Y = 0
                        .Description = "Código_App"
                        .Documentation = "Código Aplicacion"
                        ' This matches the Código_App field of the per-application book in name,
                        ' type and length.
                        .FieldName = "Código_App"
                        .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                        .isMandatory = True
                        .Length = 50
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 0
                        .Width = 112
                    End With
                    l_Fields.Add(l_TemplateFields)

                    l_TemplateFields = New CLS_Template_Fields
                    With l_TemplateFields

                        .Coord_X = 0
                        .Coord_Y = 20
                        .Description = "Nombre Aplicacion"
                        .Documentation = "Nombre Aplicacion"
                        .FieldName = "Nombre_App"
                        .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChangeCase
                        .isMandatory = True
                        .Length = 50
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 5
                        .Width = 112
                    End With
                    l_Fields.Add(l_TemplateFields)

                    l_TemplateFields = New CLS_Template_Fields

                    With l_TemplateFields
                        .Coord_X = 0
                        .Coord_Y = 40
                        ' This is the only field in the class that is optional in a book whose
                        ' other fields are mandatory.
                        .Description = "Nombre Usuario"
                        .Documentation = "Este nombre se actualiza de acuerdo al catalogo de usuarios creado en ValidaNET"
                        .FieldName = "Nombre_Usuario"
                        ' It uses CharacterDynamicChange instead of the ChangeCase variant used by
                        ' the other dynamic fields.
                        .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterDynamicChange
                        .isMandatory = False
                        .Length = 50
                        ' This is the only field in the class with a non-empty Letter value.
                        .Letter = "N"
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 10
                        .Width = 112
                    End With
                    l_Fields.Add(l_TemplateFields)

                    l_TemplateFields = New CLS_Template_Fields
                    With l_TemplateFields

                        .Coord_X = 0
                        .Coord_Y = 60
                        .Description = "Nota_Observacion"
                        .Documentation = "Nota_Observacion"
                        .FieldName = "Nota_Observacion"
                        .FieldType = CoreFoundation.BusinessLayer.eFieldType.CharacterFixed
                        .isMandatory = True
                        ' This has the same 4000-character limit and 700 width as the note field
                        ' in the per-application book, so a note fits in either book.
                        .Length = 4000
                        .Letter = String.Empty
                        .Read_Only = False
                        .SectionType = "E"
                        ' The tab indexes here run 0, 5, 10, 15, and the Y coordinates run 0, 20,
                        ' 40, 60.
                        .TabIndex = 15
                        .Width = 700
                    End With
                    l_Fields.Add(l_TemplateFields)

                    Dim l_Template As New CLS_Template
                    l_Template.Description = l_BookInfo.Name
                    l_Template.Fields = l_Fields
                    l_Template.Version = TemplateVersion

                    ' This is built like the other four structures, but its BookInfo has no module
                    ' link.
                    Return New CLS_BookStructure(_AssemblyName, l_BookInfo, l_BookDescription, l_Template)
                Catch ex As Exception
                    Throw New Exception("Error al construir la Estructura de datos GetTipoDocumentosAplicacionBookStructure: " & ex.Message)
                End Try
            Catch ex As Exception
                Throw ex
            End Try
        End Function
        ''' <summary>
        ''' Adds columns to the parent-document table in one T-SQL batch. Every ALTER is guarded, so
        ''' running the method again leaves existing columns untouched.
        ''' </summary>
        Public Sub AlterTableDocumentos()
            Try
                ' The physical table name comes from CLS_MAESTRA for the ENT_DOC_PADRE book
                ' defined above. If that book's Name changes, this lookup key must change with it.
                Dim l_TableNameMaestra As String = New CLS_MAESTRA().GetHeaderTableName("ENT_DOC_PADRE")

                Dim l_SB As New System.Text.StringBuilder

                ' COL_LENGTH returns NULL when the column or the table is missing, so the ALTER
                ' inside BEGIN…End runs only then.
                l_SB.AppendLine(String.Format("IF COL_LENGTH( '{0}', '{1}') is null", l_TableNameMaestra, "AUDIO_UBICATION"))
                l_SB.AppendLine("BEGIN")
                ' The column is added as nullable CHAR(254), so existing rows get NULL and no
                ' default value is needed.
                l_SB.AppendLine(String.Format("Alter Table {0} add {1} CHAR(254) Null", l_TableNameMaestra, "AUDIO_UBICATION"))
                l_SB.AppendLine("End")

                ' The same guard pattern is used for TRAZADO, so each column is checked on its own
                ' and one column can already exist while the other is added.
                l_SB.AppendLine(String.Format("IF COL_LENGTH( '{0}', '{1}') is null", l_TableNameMaestra, "TRAZADO"))
                l_SB.AppendLine("BEGIN")
                l_SB.AppendLine(String.Format("Alter Table {0} add {1} CHAR(254) Null", l_TableNameMaestra, "TRAZADO"))
                l_SB.AppendLine("End")

                l_SB.AppendLine(String.Format("IF COL_LENGTH( '{0}', '{1}') is null", l_TableNameMaestra, "AUDIO_UBICATION"))
                l_SB.AppendLine("BEGIN")
                l_SB.AppendLine(String.Format("Alter Table {0} add {1} CHAR(254) Null", l_TableNameMaestra, "AUDIO_UBICATION"))
                l_SB.AppendLine("End")

                ' The whole text is sent as one batch on the system connection. If the table is
                ' missing, the guard passes and the ALTER raises an error, which reaches the
                ' caller.
                SqlHelper.ExecuteNonQuery(l_SB.ToString, CONFIG.SystemConnectionString)
            Catch ex As Exception
                Throw ex
            End Try
        End Sub

    End Class

End Namespace
