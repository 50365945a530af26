' Declares a plug-in assembly structure for a paperless document digitizer. Through overrides of
' its base class it reports a name, description and icon, and it supplies five book definitions,
' each a CLS_BookInfo paired with a CLS_Template whose fields carry layout coordinates and tab
' indexes. GetDefaultBookStruct collects the five builders' results in a fixed order and passes
' each the name the constructor stored. ExecuteAssemblyBookStructure runs the base-class work and
' then AlterTableDocumentos, which adds three columns to the documents header table when they are
' missing. Every template is stamped with TemplateVersion, and failures are rethrown as plain
' exceptions whose messages carry a method prefix.
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer

Namespace BusinessLayer.AssemblyStructures
    Public Class CLS_Digitalizador
        Inherits LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_AssemblyStructure

        ''' <summary>
        ''' Holds the name given to the constructor. The only constructor overwrites this initial
        ''' value. The stored name is what GetAssemblyName returns and what GetDefaultBookStruct
        ''' hands to every builder.
        ''' </summary>
        Dim _AssemblyName As String = "Facturak"
        ''' <summary>
        ''' Returned unchanged by GetAssemblyDescription.
        ''' </summary>
        Const _AssemblyDescription As String = "Complemento Digitalizador [Paperless] para almacenamiento de documentos."
        Const mDefaultFacturakExe As String = "eFacturas.exe"
        ''' <summary>
        ''' Written into the Version of each of the five templates, so changing it changes the
        ''' version every book definition reports at once.
        ''' </summary>
        Public Const TemplateVersion As String = "4.0.2.2"
        '-
        Const CppInstaller As String = "vcredist_x86.exe"
        Const OpenSSLInstaller As String = "Win32OpenSSL_Light-0_9_8i.exe"
        Const OpenSSLExecutablePath As String = "C:\OpenSSL\bin\openssl.exe"
        '-
        Const FacturakDefaultImageFile As String = "FondoFacturak.jpg"

        ''' <summary>
        ''' Calls the base constructor first, then stores the argument as is. No check is made, so
        ''' an empty or Nothing name flows into GetAssemblyName and into every CLS_BookStructure
        ''' built through GetDefaultBookStruct.
        ''' </summary>
        Public Sub New(ByVal AssemblyName As String)
            MyBase.New()
            '-
            _AssemblyName = AssemblyName

        End Sub

        ''' <summary>
        ''' Runs the base implementation and then AlterTableDocumentos, in that order; if the base
        ''' call throws, the column changes are never attempted. A failure from either step is
        ''' rethrown as a plain Exception whose message is prefixed with this class and method name.
        ''' Callers see only that message text, not the original exception type.
        ''' </summary>
        Public Overrides Function ExecuteAssemblyBookStructure() As Integer
            Try
                MyBase.ExecuteAssemblyBookStructure()
                AlterTableDocumentos()

            Catch ex As Exception
                Dim msg As String = String.Format("CLS_Digitalizador.ExecuteAssemblyBookStructure: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        Public Overrides Function GetAssemblyDescription() As String
            Return _AssemblyDescription
        End Function

        ''' <summary>
        ''' The icon comes from the project's embedded resources, not from a file on disk.
        ''' </summary>
        Public Overrides Function GetAssemblyIcon() As Image
            Return My.Resources.Resources.facturak_02
        End Function

        Public Overrides Function GetAssemblyName() As String
            Return _AssemblyName
        End Function

        ''' <summary>
        ''' Fixed value; no setting or resource stands behind it.
        ''' </summary>
        Public Overrides Function GetAssemblyUrl() As String
            Return "http://www.producto.example"
        End Function

        ''' <summary>
        ''' Builds a new list with new objects on each call, so callers can change the result
        ''' without affecting later calls. The order is configuration, parent documents, document
        ''' types, digital documents, then notes.
        ''' </summary>
        Public Overrides Function GetDefaultBookStruct() As System.Collections.Generic.List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure)
            Dim oRetVal As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure)
            oRetVal = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure)
            '-
            Try
                ' Each builder receives the stored assembly name. If any builder throws, no
                ' partial list is returned, because the exception leaves before the Return.
                oRetVal.Add(GetDigitalConfiguracionBookStructure(_AssemblyName))
                oRetVal.Add(GetDocumentosPadreBookStructure(_AssemblyName))
                oRetVal.Add(GetTipoDocumentosBookStructure(_AssemblyName))
                oRetVal.Add(GetDigitalDocumentosBookStructure(_AssemblyName))
                oRetVal.Add(GetNotasObservacionesBookStructure(_AssemblyName))
                Return oRetVal

            Catch ex As Exception
                ' The prefix reads CLS_AssemblyStructure rather than this class's name, so
                ' searching logs for CLS_Digitalizador will not find failures raised here. Builder
                ' prefixes nest inside it, for example
                ' "CLS_AssemblyStructure.GetDefaultBookStruct:
                ' Digital.GetTipoDocumentosBookStructure: <original message>".
                Dim msg As String = String.Format("CLS_AssemblyStructure.GetDefaultBookStruct: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Defines the configuration book DIGITAL_Config with two optional text fields of Length
        ''' 500. The parameter shadows the field of the same name, so the returned structure carries
        ''' whatever name the caller passes, not necessarily the instance's own.
        ''' </summary>
        Public Function GetDigitalConfiguracionBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                '-
                Dim BookDesc As String = "Book para almacenar configuracion de Digitalizador."
                ' Each builder creates its own CLS_BookInfo, template and field collection, so no
                ' object is shared between the five books.
                Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo
                Dim oTemplate As CLS_Template
                Dim oTemplateFieldCollection As CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields
                '-
                With oBookInfo
                    ' Actual and initial folio both start at 1 in every book this class defines.
                    .ActualFolio = 1
                    .InitialFolio = 1
                    ' Read from the global user at build time, so the definition records whoever
                    ' is signed in when it is built; every builder does the same read.
                    .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                    .Name = "DIGITAL_Config"
                    .Description = "Digitalizador Configuracion"
                    .Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.vgActive
                    .IsForModule = True
                    ' ModuleName comes from the resource string, not from the assembly name passed
                    ' in, so the two values can differ.
                    .ModuleName = My.Resources.Resources.AssemblyName
                End With

                '-
                oTemplateFieldCollection = New CLS_Template_Field_Collection
                '-
                oTemplateField = New CLS_Template_Fields
                ' Fields are stacked vertically: Coord_X stays 0 and Coord_Y grows by 20 per
                ' field, so the next field here sits at Y 20.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Directorio [Entrada]"
                    .Documentation = "Directorio de entrada de la Interfaz"
                    .FieldName = "DirectorioEntrada"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    ' Every field in the class uses SectionType "E"; no field uses another section
                    ' value.
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 500
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                ' Shares TabIndex 0 with the previous field, so this value alone does not settle
                ' the tab order between the two.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Tipo archivo [Extencion]"
                    .Documentation = "Extencion de los archivos a procesar"
                    .FieldName = "FileExtension"
                    .FieldType = "TEXTO"
                    .isMandatory = False
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 500
                End With
                oTemplateFieldCollection.Add(oTemplateField)

                '-
                oTemplate = New CLS_Template
                ' The template description is copied from the book name, which ties each template
                ' to its book by that string.
                With oTemplate
                    .Description = oBookInfo.Name
                    .Fields = oTemplateFieldCollection
                    .Version = TemplateVersion
                End With
                '-
                Return New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, BookDesc, oTemplate)


            Catch ex As Exception
                ' Wraps the original message. The prefix reads
                ' Digital.GetDigitalConfigBookStructure, which is shorter than the method's actual
                ' name.
                Dim msg As String = String.Format("Digital.GetDigitalConfigBookStructure: {0}", ex.Message)
                Throw New Exception(msg)
            End Try

        End Function

        ''' <summary>
        ''' Defines DIGITAL_DoctosPadre with two mandatory fields: a key at Y 0 with tab index 0 and
        ''' a 500-character description at Y 20 with tab index 10.
        ''' </summary>
        Public Function GetDocumentosPadreBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                '-
                Dim BookDesc As String = "Book para almacenar la configuración de Documentos padre."
                Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo
                Dim oTemplate As CLS_Template
                Dim oTemplateFieldCollection As CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields
                '-
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                    .Name = "DIGITAL_DoctosPadre"
                    .Description = "Digitalizador Documentos Padre"
                    .Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.vgActive
                    .IsForModule = True
                    .ModuleName = My.Resources.Resources.AssemblyName
                End With

                '-
                oTemplateFieldCollection = New CLS_Template_Field_Collection
                '-
                oTemplateField = New CLS_Template_Fields
                ' Every CLAVE field in the class uses Length 50 and Width 112. Text fields get
                ' Width 500 or 700.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "Clave"
                    .Documentation = "Clave del Documento"
                    .FieldName = "Clave"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "Descripcion"
                    .Documentation = "Descripcion del Documento"
                    .FieldName = "Descripcion"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 500
                End With
                oTemplateFieldCollection.Add(oTemplateField)

                '-
                oTemplate = New CLS_Template
                With oTemplate
                    .Description = oBookInfo.Name
                    .Fields = oTemplateFieldCollection
                    .Version = TemplateVersion
                End With
                '-
                Return New CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, BookDesc, oTemplate)

            Catch ex As Exception
                Dim msg As String = String.Format("Digital.GetDocumentosPadreBookStructure: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Defines DIGITAL_DoctosTipos with four mandatory fields. Its ClavePadre and ClaveDocto
        ''' field names also appear in DIGITAL_Documentos. ClaveEquivalenc holds a further key,
        ''' which its documentation text describes as an ERP equivalence.
        ''' </summary>
        Public Function GetTipoDocumentosBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                '-
                Dim BookDesc As String = "Book para almacenar la configuración de Tipos de Dctos"
                Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo
                Dim oTemplate As CLS_Template
                Dim oTemplateFieldCollection As CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields
                '-
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                    .Name = "DIGITAL_DoctosTipos"
                    .Description = "Digitalizador Tipos de Documentos"
                    .Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.vgActive
                    .IsForModule = True
                    .ModuleName = My.Resources.Resources.AssemblyName
                End With

                '-
                oTemplateFieldCollection = New CLS_Template_Field_Collection
                '-
                oTemplateField = New CLS_Template_Fields
                ' Tab indexes rise by 10 here (0, 10, 20, 30) while Coord_Y rises by 20 (0, 20,
                ' 40, 60), so each field's tab position follows its vertical position.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "ClavePadre"
                    .Documentation = "Clave Docto Padre"
                    .FieldName = "ClavePadre"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "ClaveDocto"
                    .Documentation = "Clave Docto"
                    .FieldName = "ClaveDocto"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "Descripcion"
                    .Documentation = "Descripcion del Documento"
                    .FieldName = "Descripcion"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 500
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                ' The field name is spelled ClaveEquivalenc. Any code that reads this field by
                ' name must use that exact string.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "ClaveEquivalenc"
                    .Documentation = "Clave Equivalencia ERP"
                    .FieldName = "ClaveEquivalenc"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplate = New CLS_Template
                With oTemplate
                    .Description = oBookInfo.Name
                    .Fields = oTemplateFieldCollection
                    .Version = TemplateVersion
                End With
                '-
                Return New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, BookDesc, oTemplate)

            Catch ex As Exception
                Dim msg As String = String.Format("Digital.GetTipoDocumentosBookStructure: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Defines DIGITAL_Documentos, the largest book. It has eight mandatory fields running from
        ''' Coord_Y 0 to 140 in steps of 20, with tab indexes 0, 5, 10, 15, 20, 30, 40 and 50.
        ''' </summary>
        Public Function GetDigitalDocumentosBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                '-
                Dim BookDesc As String = "Book para almacenar los Documentos digitales"
                Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo
                Dim oTemplate As CLS_Template
                Dim oTemplateFieldCollection As CLS_Template_Field_Collection
                Dim oTemplateField As CLS_Template_Fields
                '-
                With oBookInfo
                    .ActualFolio = 1
                    .InitialFolio = 1
                    .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                    .Name = "DIGITAL_Documentos"
                    .Description = "Digitalizador de Documentos"
                    .Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.vgActive
                    .IsForModule = True
                    .ModuleName = My.Resources.Resources.AssemblyName
                End With

                '-
                oTemplateFieldCollection = New CLS_Template_Field_Collection
                '-
                oTemplateField = New CLS_Template_Fields
                ' ClavePropietario and NoControl open both this book and DIGITAL_Notes with
                ' identical settings, so the two layouts match on their first two fields.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 0
                    .Description = "ClavePropietario"
                    .Documentation = "Clave [RFC] del Emisor"
                    .FieldName = "ClavePropietario"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 0
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 20
                    .Description = "No. de Control"
                    .Documentation = "Numero de Control del Documento."
                    .FieldName = "NoControl"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 5
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 40
                    .Description = "No. de Orden"
                    .Documentation = "Numero de Orden del Documento."
                    .FieldName = "NoOrden"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 10
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 60
                    .Description = "No. de Remision"
                    .Documentation = "Numero de Remision del Documento."
                    .FieldName = "NoRemision"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 15
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                ' ClaveDocto and ClavePadre close the key block. They use the same field names
                ' defined in DIGITAL_DoctosTipos.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 80
                    .Description = "ClaveDocto"
                    .Documentation = "Clave Docto"
                    .FieldName = "ClaveDocto"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 20
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 100
                    .Description = "ClavePadre"
                    .Documentation = "Clave Padre"
                    .FieldName = "ClavePadre"
                    .FieldType = "CLAVE"
                    .isMandatory = True
                    .Length = 50
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 30
                    .Width = 112
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplateField = New CLS_Template_Fields
                ' Stores the path as text with Length 500. FileSize, FileData and IsChecked are
                ' not template fields; AlterTableDocumentos adds them directly as table columns.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 120
                    .Description = "FileFullName"
                    .Documentation = "Ruta completa del archivo digitalizado."
                    .FieldName = "FileFullName"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 500
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 40
                    .Width = 500
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                oTemplateField = New CLS_Template_Fields
                ' Observaciones uses Length 4000 and Width 700, the largest values in the class.
                ' DIGITAL_Notes repeats the same settings.
                With oTemplateField
                    .Coord_X = 0
                    .Coord_Y = 140
                    .Description = "Observaciones"
                    .Documentation = "Observaciones"
                    .FieldName = "Observaciones"
                    .FieldType = "TEXTO"
                    .isMandatory = True
                    .Length = 4000
                    .Letter = ""
                    .Read_Only = False
                    .SectionType = "E"
                    .TabIndex = 50
                    .Width = 700
                End With
                oTemplateFieldCollection.Add(oTemplateField)
                '-
                oTemplate = New CLS_Template
                With oTemplate
                    .Description = oBookInfo.Name
                    .Fields = oTemplateFieldCollection
                    .Version = TemplateVersion
                End With
                '-
                Return New CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, BookDesc, oTemplate)

            Catch ex As Exception
                Dim msg As String = String.Format("Digital.GetDigitalDocumentosBookStructure: {0}", ex.Message)
                Throw New Exception(msg)
            End Try
        End Function

        ''' <summary>
        ''' Defines DIGITAL_Notes with four fields. Unlike the other builders, it wraps its body in
        ''' two Try blocks.
        ''' </summary>
        Public Function GetNotasObservacionesBookStructure(ByVal _AssemblyName As String) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure
            Try
                ' The inner handler adds the method prefix. The outer handler rethrows that
                ' already wrapped exception, so callers see one prefix, not two.
                Try
                    '-
                    Dim BookDesc As String = "Book para almacenar las Notas/Observaciones de cada Documentos"
                    Dim oBookInfo As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo
                    Dim oTemplate As CLS_Template
                    Dim oTemplateFieldCollection As CLS_Template_Field_Collection
                    Dim oTemplateField As CLS_Template_Fields
                    '-
                    With oBookInfo
                        .ActualFolio = 1
                        .InitialFolio = 1
                        .LastUser = LORVAVEX.EVRERA.GLOBAL.gUsuario.Login
                        .Name = "DIGITAL_Notes"
                        .Description = "Notas de Documentos"
                        .Status = CoreFoundation.eBOOK.EntityObjects.CLS_BookInfo.eStatus.vgActive
                        .IsForModule = True
                        .ModuleName = My.Resources.Resources.AssemblyName
                    End With

                    '-
                    oTemplateFieldCollection = New CLS_Template_Field_Collection
                    '-
                    oTemplateField = New CLS_Template_Fields
                    With oTemplateField
                        .Coord_X = 0
                        .Coord_Y = 0
                        .Description = "ClavePropietario"
                        .Documentation = "Clave [RFC] del Emisor"
                        .FieldName = "ClavePropietario"
                        .FieldType = "CLAVE"
                        .isMandatory = True
                        .Length = 50
                        .Letter = ""
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 0
                        .Width = 112
                    End With
                    oTemplateFieldCollection.Add(oTemplateField)
                    '-
                    oTemplateField = New CLS_Template_Fields
                    With oTemplateField
                        .Coord_X = 0
                        .Coord_Y = 20
                        .Description = "No. de Control"
                        .Documentation = "Numero de Control del Documento."
                        .FieldName = "NoControl"
                        .FieldType = "CLAVE"
                        .isMandatory = True
                        .Length = 50
                        .Letter = ""
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 5
                        .Width = 112
                    End With
                    oTemplateFieldCollection.Add(oTemplateField)
                    '-
                    oTemplateField = New CLS_Template_Fields
                    ' DocumentoId is the only NUMERO field in the class, the only one whose Letter
                    ' is "A", and the only optional field in this book; every other field leaves
                    ' Letter empty.
                    With oTemplateField
                        .Coord_X = 0
                        .Coord_Y = 40
                        .Description = "Id (NUM_DOC) del Documento"
                        .Documentation = "Id del Documento."
                        .FieldName = "DocumentoId"
                        .FieldType = "NUMERO"
                        .isMandatory = False
                        .Length = 50
                        .Letter = "A"
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 10
                        .Width = 112
                    End With
                    oTemplateFieldCollection.Add(oTemplateField)
                    '-
                    oTemplateField = New CLS_Template_Fields
                    ' Tab index 15 follows 0, 5 and 10, so this book steps its tab order by 5
                    ' rather than by 10.
                    With oTemplateField
                        .Coord_X = 0
                        .Coord_Y = 60
                        .Description = "Observaciones"
                        .Documentation = "Observaciones"
                        .FieldName = "Observaciones"
                        .FieldType = "TEXTO"
                        .isMandatory = True
                        .Length = 4000
                        .Letter = ""
                        .Read_Only = False
                        .SectionType = "E"
                        .TabIndex = 15
                        .Width = 700
                    End With
                    oTemplateFieldCollection.Add(oTemplateField)
                    '-
                    oTemplate = New CLS_Template
                    With oTemplate
                        .Description = oBookInfo.Name
                        .Fields = oTemplateFieldCollection
                        .Version = TemplateVersion
                    End With
                    '-
                    Return New CoreFoundation.eBOOK.BusinessLayer.CLS_BookStructure(_AssemblyName, oBookInfo, BookDesc, oTemplate)

                Catch ex As Exception
                    Dim msg As String = String.Format("Digital.GetNotasObservacionesBookStructure: {0}", ex.Message)
                    Throw New Exception(msg)
                End Try
            Catch ex As Exception
                ' Rethrows the same exception object, so its message and type are unchanged from
                ' the inner handler.
                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Adds FileSize (float), FileData (image) and IsChecked (bit, default 0) to the header
        ''' table of the documents book. Each column is added only when INFORMATION_SCHEMA.COLUMNS
        ''' shows no column of that name for the table, so a second run after success changes
        ''' nothing. The three checks and ALTERs go to the server as one batch through
        ''' ExecuteNonQuery on the system connection string.
        ''' </summary>
        Public Sub AlterTableDocumentos()
            Try
                Dim cMAESTRA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
                ' CLS_MAESTRA supplies the header table name for the given book name. The result
                ' is inserted into the SQL twice: as a quoted literal in the existence check and
                ' as a bare identifier in ALTER TABLE.
                Dim tablename As String = cMAESTRA.GetHeaderTableName("Digital_Documentos")
                Dim sSQL As New System.Text.StringBuilder
                '-
                sSQL.AppendLine(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) ", tablename, "FileSize"))
                sSQL.AppendLine("begin ")
                sSQL.AppendLine(String.Format("     ALTER TABLE {0} ADD {1} float ", tablename, "FileSize"))
                sSQL.AppendLine("end")
                ' Each block stands on its own. If FileSize already exists but FileData does not,
                ' only the FileData ALTER runs.
                sSQL.AppendLine(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) ", tablename, "FileData"))
                sSQL.AppendLine("begin ")
                ' Code that reads these columns must expect the SQL types used here: image for
                ' FileData and float for FileSize.
                sSQL.AppendLine(String.Format("     ALTER TABLE {0} ADD {1} image ", tablename, "FileData"))
                sSQL.AppendLine("end")
                sSQL.AppendLine(String.Format("if (not exists(select top 1 data_type from INFORMATION_SCHEMA.COLUMNS where (table_name='{0}')and(column_name='{1}'))) ", tablename, "IsChecked"))
                sSQL.AppendLine("begin ")
                ' In SQL Server, adding a nullable column with a DEFAULT leaves existing rows NULL
                ' unless WITH VALUES is given. Only rows inserted afterward get 0.
                sSQL.AppendLine(String.Format("     ALTER TABLE {0} ADD {1} bit DEFAULT 0", tablename, "IsChecked"))
                sSQL.AppendLine("end")
                '-
                CoreFoundation.Common.DataLayer.DataAccess.SQL.SQLDisconectedSchema.ExecuteNonQuery(sSQL.ToString, LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)
            Catch ex As Exception
                ' Rethrows without adding a prefix, so failures here reach
                ' ExecuteAssemblyBookStructure with their original message and are wrapped only
                ' there.
                Throw ex
            End Try
        End Sub

    End Class
End Namespace
