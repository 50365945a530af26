' Keeps the single general-configuration row for the XML invoice import and describes it to the
' eBook layer as a template. GetGeneralConfig reads the row through the shared data-access object,
' inside Transaction when one is set. When no usable row comes back it calls FillDefaulDataBase,
' which creates the import folders, builds a default record and stores it through Save. Save picks
' insert or update by asking whether the table is empty. GetBookStructure joins the book info, the
' field list from GetTemplateFieldCollection and m_Version into one book structure.
' ConnectionString is not stored here; it is forwarded to the data-access object that every method
' shares.
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
''' <summary>
''' Business layer for the general-configuration record of the XML invoice import: folders, tax
''' accounts, date type and automatic import switches. m_Version is the template version given to
''' the book.
''' </summary>
Public Class CLS_GeneralConfigBAL
    Public Const m_BookDescription As String = ""
    ''' <summary>
    ''' The value is passed as is to CLS_Template.Version in GetBookStructure and is not parsed or
    ''' compared anywhere in this class.
    ''' </summary>
    Public Const m_Version As String = "4.1.7.3" '' Version
    ''' <summary>
    ''' One constant serves as both the book info Name and the template Description, so renaming the
    ''' book also renames its template.
    ''' </summary>
    Public Const m_BookName As String = "gGeneralConfig"
    ''' <summary>
    ''' When set, GetGeneralConfig reads inside this transaction. The default-filling path and Save
    ''' do not use it.
    ''' </summary>
    Public Property Transaction() As CLS_SqlCommandWithTransaction

    ''' <summary>
    ''' Despite the name, this holds the data-access object. It is one instance shared by every
    ''' method, so a connection string set through ConnectionString applies to all later reads,
    ''' saves and deletes.
    ''' </summary>
    Private m_GeneralConfigBAL As CLS_GeneralConfigDAL

    ''' <summary>
    ''' Both accessors go straight to the data-access object. They work right after construction
    ''' because the constructor always creates that object.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_GeneralConfigBAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_GeneralConfigBAL.ConnectionString = value
        End Set
    End Property

#Region "Constructores"
    ''' <summary>
    ''' The data-access object is created here, before any property or method can be used.
    ''' </summary>
    Public Sub New()
        m_GeneralConfigBAL = New CLS_GeneralConfigDAL

        m_GeneralConfigBAL = New CLS_GeneralConfigDAL
    End Sub
#End Region 'Constructores

#Region "Metodos Generales"
    ''' <summary>
    ''' Always returns a record. If none is stored, or its Id is not above 0, defaults are built,
    ''' saved and returned, so the first read writes to the database and creates folders. Errors are
    ''' rethrown as a new exception carrying only the message.
    ''' </summary>
    Public Function GetGeneralConfig() As CLS_GeneralConfigInfo
        Try
            ' An object made here is a new instance, so a connection string set on an earlier
            ' instance does not carry over to it.
            If IsNothing(m_GeneralConfigBAL) Then m_GeneralConfigBAL = New CLS_GeneralConfigDAL
            Dim m_GeneralConfig As CLS_GeneralConfigInfo
            ' The Transaction overload makes the read part of the caller's transaction. Without a
            ' transaction the plain overload uses the data-access object's own connection.
            If IsNothing(Transaction) Then
                m_GeneralConfig = m_GeneralConfigBAL.GetEntityObjects()
            Else
                m_GeneralConfig = m_GeneralConfigBAL.GetEntityObjects(Transaction)
            End If
            ' A returned record with Id 0 or below counts as absent. For example, a record read
            ' back with Id 0 makes this call build, save and return a fresh default record
            ' instead.
            If Not m_GeneralConfig Is Nothing AndAlso m_GeneralConfig.Id > 0 Then
                Return m_GeneralConfig
            Else
                Return FillDefaulDataBase()
            End If
        Catch ex As Exception
            ' Callers receive a plain Exception with no inner exception, so they cannot catch by
            ' the original exception type.
            Throw New Exception(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Insert or update is decided by whether the table is empty, not by the record's Id, so only
    ''' one configuration row is ever inserted. After an update the passed-in Id is returned
    ''' unchanged. A Nothing argument returns 0 without touching the database.
    ''' </summary>
    Public Function Save(ByVal GeneralConfigInfo As CLS_GeneralConfigInfo) As Integer
        Try
            If Not GeneralConfigInfo Is Nothing Then
                ' The emptiness check runs on every call. On an empty table the first Save inserts
                ' and returns whatever Insert returns, and every later Save goes to Update.
                If m_GeneralConfigBAL.IsGeneralConfigEmpty Then
                    Return m_GeneralConfigBAL.Insert(GeneralConfigInfo)
                Else
                    ' Whatever Update returns is discarded, and the method reports the caller's
                    ' own Id instead.
                    m_GeneralConfigBAL.Update(GeneralConfigInfo)
                    Return GeneralConfigInfo.Id
                End If
            End If
        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
        ' Reached only when the argument is Nothing, because both branches above return.
        Return 0
    End Function

    ''' <summary>
    ''' The Id goes straight to the data-access object with no Try block, so a failure reaches the
    ''' caller unwrapped, unlike Save and GetGeneralConfig.
    ''' </summary>
    Public Function Delete(ByVal Id As Integer) As Integer
        Return m_GeneralConfigBAL.Delete(Id)
    End Function

    ''' <summary>
    ''' Builds a fresh record from default values, creates the import folders and saves it. Any
    ''' stored record is not used as a starting point.
    ''' </summary>
    Public Function FillDefaulDataBase() As Facturak.Entity.CLS_GeneralConfigInfo
        Try
            Dim m_GeneralConfig As Facturak.Entity.CLS_GeneralConfigInfo = m_GeneralConfigBAL.GetEntityObjects()
            m_GeneralConfig = New Facturak.Entity.CLS_GeneralConfigInfo
            ' All three folders sit under TempDirectory. For example, with TempDirectory C:\Temp
            ' the error folder is C:\Temp\Importacion de xml\Errores.
            Dim ImportErrorPath As String = System.IO.Path.Combine(MOD_General.gSystemConfig.TempDirectory, "Importacion de xml", "Errores")
            Dim ImportProcesedPath As String = System.IO.Path.Combine(MOD_General.gSystemConfig.TempDirectory, "Importacion de xml", "Archivos procesados")
            Dim ImportXmlPath As String = System.IO.Path.Combine(MOD_General.gSystemConfig.TempDirectory, "Importacion de xml", "Archivos xml")
            ' CreateDirectory also creates the missing "Importacion de xml" parent, so these three
            ' lines work in any order.
            If Not System.IO.Directory.Exists(ImportErrorPath) Then : System.IO.Directory.CreateDirectory(ImportErrorPath) : End If
            If Not System.IO.Directory.Exists(ImportProcesedPath) Then : System.IO.Directory.CreateDirectory(ImportProcesedPath) : End If
            If Not System.IO.Directory.Exists(ImportXmlPath) Then : System.IO.Directory.CreateDirectory(ImportXmlPath) : End If
            ' Defaults: tax display off in all three forms, ImportSource 0, all six AutoImport
            ' switches on, and ImportarZalbeno, ValidarEstatusSAT and EstadoDeCuentaCombustible
            ' off.
            With m_GeneralConfig
                ' The entity stores the same combined full paths that were just checked and
                ' created on disk, so the saved folders exist when this method returns.
                .ImportErrorPath = ImportErrorPath
                .ImportProcesedPath = ImportProcesedPath
                .ImportXmlPath = ImportXmlPath
                ' TipoFecha is stored as display text, so this exact string, accent included, is
                ' what gets saved.
                .TipoFecha = "Fecha de Facturación"
                .MostrarImpuestos = False
                .MostrarImpuestosDet = False
                .MostrarImpuestosSum = False
                .ImportSource = 0
                .AutoImportClient = True
                .AutoImportSupplier = True
                .AutoImportTrabajador = True
                .AutoImportProducts = True
                .AutoImportSupplierProducts = True
                .AutoImportTrabajadorProducts = True
                .ImportarZalbeno = False
                .IDProyZalbeno = ""
                .ValidarEstatusSAT = False
                ' Nothing here assigns values for the template's CtaIvaXPagar, CtaIvaXCobrar,
                ' ExportNameFormat, LayoutToUse or TipoMigracion fields. Whatever the entity holds
                ' for them is saved unchanged.
                .EstadoDeCuentaCombustible = False
            End With
            ' Save inserts only when the table is empty. Otherwise it updates and returns this
            ' object's Id, which is still 0 at this point.
            m_GeneralConfig.Id = Save(m_GeneralConfig)
            Return m_GeneralConfig
        Catch ex As Exception
            ' Throw ex rethrows the same exception object, but its stack trace now starts at this
            ' line. When this method runs from GetGeneralConfig, that caller wraps the exception
            ' again and keeps only its message.
            Throw ex
        End Try
    End Function
#End Region 'Metodos Generales

#Region "Eboock"
    ''' <summary>
    ''' Every field is placed by hand, not computed. Coord_Y mostly steps by 20 from 5, but
    ''' importTrabajadorProduct, ImportarZalbeno and IDProyZalbeno all sit at 305, and later steps
    ''' vary. TabIndex values repeat, with 25 shared by most fields. Check both values when adding a
    ''' field.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Try
            ' Fields are added in the order they should appear in the collection. The Coord_Y and
            ' TabIndex values set below are the only layout data a field carries.
            Dim cot As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template_Field_Collection
            Dim cot_Field As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 5
                ' Template field names do not all match the entity properties set in
                ' FillDefaulDataBase. Examples: ProcesedPath against ImportProcesedPath, and
                ' importClient against AutoImportClient.
                .Description = "ImportErrorPath"
                .FieldName = "ImportErrorPath"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 255
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                ' The three folder fields take TabIndex 1, 2 and 3 in order, so they come first in
                ' tab order ahead of the TabIndex 20 and 25 fields.
                .TabIndex = 1
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "ProcesedPath"
                .FieldName = "ProcesedPath"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 255
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 2
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "ImportXmlPath"
                .FieldName = "ImportXmlPath"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 255
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 3
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Cuenta Iva X Pagar"
                .FieldName = "CtaIvaXPagar"
                ' The two tax-account fields are CLAVE fields limited to 50 characters, while the
                ' folder paths above allow 255.
                .FieldType = "CLAVE"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                ' The payable-account field takes TabIndex 20. The receivable-account field and
                ' most of the fields after it share 25, so their tab order among themselves is not
                ' fixed by these numbers.
                .TabIndex = 20
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Cuenta Iva X Cobrar"
                .FieldName = "CtaIvaXCobrar"
                .FieldType = "CLAVE"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "TipoFecha"
                .FieldName = "TipoFecha"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "MostrarImpuestos"
                .FieldName = "MostrarImpuestos"
                ' SINO marks yes/no fields. The three MostrarImpuestos fields and the import
                ' switches use this type, and FillDefaulDataBase sets them to Boolean defaults.
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "MostrarImpuestosSum"
                .FieldName = "MostrarImpuestosSum"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "MostrarImpuestosDet"
                .FieldName = "MostrarImpuestosDet"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)


            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                ' Coord_Y 185 continues the 20-step sequence: 5, 25, 45 and so on up to 185 for
                ' this tenth field.
                .Coord_Y = 185
                .Description = "Origen de importación."
                .FieldName = "ImportSource"
                ' A NUMERO field, matching the numeric default ImportSource = 0 set in
                ' FillDefaulDataBase.
                .FieldType = "NUMERO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 205
                .Description = "importClient"
                .FieldName = "importClient"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 225
                .Description = "importSupplier"
                .FieldName = "importSupplier"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 245
                .Description = "importTrabajador"
                .FieldName = "importTrabajador"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 265
                .Description = "importProduct"
                .FieldName = "importProduct"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 285
                .Description = "importSupplierProduct"
                .FieldName = "importSupplierProduct"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                ' This field and the next two share Coord_Y 305 at the same Coord_X of 5, so they
                ' occupy the same position.
                .Coord_Y = 305
                .Description = "importTrabajadorProduct"
                .FieldName = "importTrabajadorProduct"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 305
                .Description = "ImportarZalbeno"
                .FieldName = "ImportarZalbeno"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 305
                .Description = "IDProyZalbeno"
                .FieldName = "IDProyZalbeno"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                ' Coord_Y resumes at 325, one 20-step after the shared 305.
                .Coord_Y = 325
                .Description = "ExportNameFormat"
                .FieldName = "ExportNameFormat"
                .FieldType = "TEXTO"
                .Hide = 0
                .Length = 255
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                ' TabIndex 1 is the same value as ImportErrorPath, so these two fields tie for
                ' first in tab order.
                .TabIndex = 1
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                ' Coord_Y 350 steps by 25 from 325, not by 20 like the fields above.
                .Coord_Y = 350
                .Description = "ValidarEstatusSAT"
                .FieldName = "ValidarEstatusSAT"
                .FieldType = "SINO"
                .Hide = 0
                .Length = 50
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 25
                .Width = 112
            End With
            cot.Add(cot_Field)

            ' This field and the two after it set neither Hide nor Length, so both keep whatever
            ' value CLS_Template_Fields starts with.
            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 370
                .Description = "Layout a usar"
                .FieldName = "LayoutToUse"
                .FieldType = "NUMERO"
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                ' The last three fields take TabIndex 30, 35 and 40, so they follow every earlier
                ' field in tab order.
                .TabIndex = 30
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                ' Coord_Y goes back to steps of 20 here: 370, 390 and 410 for the last three
                ' fields.
                .Coord_Y = 390
                .Description = "TipoMigracion"
                .FieldName = "TipoMigracion"
                .FieldType = "NUMERO"
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 35
                .Width = 112
            End With
            cot.Add(cot_Field)

            cot_Field = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            With cot_Field
                .Coord_X = 5
                .Coord_Y = 410
                .Description = "EstadoDeCuentaCombustible"
                .FieldName = "EstadoDeCuentaCombustible"
                .FieldType = "NUMERO"
                .Letter = ""
                .Read_Only = 0
                .SectionType = "E"
                .TabIndex = 40
                .Width = 112
            End With
            cot.Add(cot_Field)

            ' The collection returned holds one entry for each Add call above, in that order.
            Return cot
        Catch ex As Exception
            ' As in GetGeneralConfig, only the message survives. When this runs from
            ' GetBookStructure, that method wraps this exception again.
            Throw New Exception(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Unlike the import-virtual book, this book info sets no header table, no detail table and no
    ''' module name. AssemblyName reaches only the structure. The wrapped error keeps the original
    ''' as the inner exception, and its message prefix omits the class name.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure
        ' Only the constructor call assigns this variable. Every failure path throws, so a
        ' completed call never returns Nothing.
        Dim cot_BookStructure As CoreFoundation.eBook.BusinessLayer.CLS_BookStructure = Nothing
        Try
            '' estructura para el book
            Dim cot_BookInfo As New CoreFoundation.eBook.EntityObjects.CLS_BookInfo
            With cot_BookInfo
                .Description = "Tabla de configuración general"
                ' The book is flagged for module use, but no module name is given.
                .IsForModule = True
                .Name = m_BookName
            End With

            ''PLANTILLA PARA EL BOOK
            ''********************
            Dim cot_Template As New CoreFoundation.eBOOK.BusinessLayer.CLS_Template
            With cot_Template
                .Description = m_BookName
                ' The field list is built fresh on every call, so any change to
                ' GetTemplateFieldCollection appears in the next structure requested.
                .Fields = GetTemplateFieldCollection()
                .Version = m_Version
            End With

            ''ESTRUCTURA DEL BOOK, INCLUYENDO AL MISMO BOOK Y SU TEMPLATE
            ''***************
            cot_BookStructure = New CoreFoundation.eBook.BusinessLayer.CLS_BookStructure(AssemblyName, _
                                                                          cot_BookInfo, _
                                                                          "Tabla de configuración general", _
                                                                          cot_Template)
        Catch ex As System.Exception
            Dim Msg As String
            ' For example, an inner message "x" becomes "GetBookStructure: x", and the original
            ' exception stays reachable through InnerException.
            Msg = String.Format("GetBookStructure: {0}", ex.Message)
            Throw New System.Exception(Msg, ex)
        End Try
        Return cot_BookStructure
    End Function
#End Region 'Eboock

End Class
End Namespace
