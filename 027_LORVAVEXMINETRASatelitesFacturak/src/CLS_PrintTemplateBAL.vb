' Business layer for print templates: it saves and looks up template records, caches each
' template's attached report file on local disk, and describes the template's data fields as a
' book structure. Database calls go through one CLS_PrintTemplateDAO instance, which takes its
' connection string from this class's ConnectionString property, so that property must be set
' before any other call. Save first looks the record up through RefreshId and then updates or
' inserts it. LookForRPTPublished fetches the stored report file only when the local copy is
' missing or its size differs.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer


Public Class CLS_PrintTemplateBAL
    ''' <summary>
    ''' The DAO instance that handles every database call; Save replaces it with a new instance and
    ''' copies over only its connection string.
    ''' </summary>
    Private gd As New CLS_PrintTemplateDAO
    Public Const PrintTemplateModuleName As String = "PrintTemplate"
    Public Const TemplateVersion As String = "3.6.6.8"
    ''' <summary>
    ''' Reads and writes pass straight through to the DAO, and LookForRPTPublished also hands this
    ''' value to CLS_FileAttach, so one setting covers both data paths.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return gd.ConnectionString
        End Get
        Set(value As String)
            gd.ConnectionString = value
        End Set
    End Property
#Region "BASIC"
    ''' <summary>
    ''' Works as an upsert. RefreshId decides between Update and Insert and also sets
    ''' TemplateInfo.Id first, so the DAO always receives either an existing key or 0. The DAO's
    ''' result is returned unchanged.
    ''' </summary>
    Public Function Save(TemplateInfo As CLS_PrintTemplateInfo) As Integer
        Try
            Dim Result As Integer
            ' Builds a new DAO before each save, copying the current connection string from the
            ' old one.
            gd = New CLS_PrintTemplateDAO With {.ConnectionString = gd.ConnectionString}
            ' Example: if the lookup finds a stored record with Id 7, TemplateInfo.Id becomes 7
            ' and that row is updated. If nothing is found, Id is reset to 0 and a new row is
            ' inserted.
            If Me.RefreshId(TemplateInfo) Then
                Result = gd.Update(TemplateInfo)
            Else
                Result = gd.Insert(TemplateInfo)
            End If
            Save = Result
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Runs the same match-by-info lookup that RefreshId uses, so a record found here is the one
    ''' Save would update.
    ''' </summary>
    Public Function GetPrintTemplate(TemplateInfo As CLS_PrintTemplateInfo) As CLS_PrintTemplateInfo
        Try
            Dim res As CLS_PrintTemplateInfo

            res = gd.GetPrintTemplate(TemplateInfo)
            Return res

        Catch ex As Exception
            Throw ex
        End Try
    End Function
    Public Function GetPrintTemplate(TemplateId As Integer) As CLS_PrintTemplateInfo
        GetPrintTemplate = gd.GetPrintTemplate(TemplateId)
    End Function

    Public Function GetPrintTemplatesTable() As DataTable
        GetPrintTemplatesTable = gd.GetPrintTemplatesTable
    End Function

    Public Function GetPrintTemplatesWithReportTable() As DataTable
        GetPrintTemplatesWithReportTable = gd.GetTiposComprobanteTableWhitReport

    End Function

    Public Function SaveReportLayout(TemplateInfo As CLS_PrintTemplateInfo, StreamReport As String)
        SaveReportLayout = gd.InsertReportLayout(TemplateInfo, StreamReport)
    End Function

    Public Function FindBy(TemplateInfo As CLS_PrintTemplateInfo) As List(Of CLS_PrintTemplateInfo)
        FindBy = gd.FindBy(TemplateInfo)
    End Function

    ''' <summary>
    ''' Copies the matched record's Id onto the caller's object, or writes 0 when there is no match.
    ''' This changes the argument even though the function only returns a flag.
    ''' </summary>
    Private Function RefreshId(TemplateInfo As CLS_PrintTemplateInfo) As Boolean
        Try
            Dim Found As CLS_PrintTemplateInfo
            Found = gd.GetPrintTemplate(TemplateInfo)
            If Found IsNot Nothing Then
                TemplateInfo.Id = Found.Id
                RefreshId = True
            Else
                TemplateInfo.Id = 0
                RefreshId = False
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region


    ''' <summary>
    ''' Returns only the bare file name of the template's attached report, which sits in the
    ''' configured temp directory. The result is empty if the file still does not exist after the
    ''' download steps. It throws when the attachment has no file name or the directory cannot be
    ''' created.
    ''' </summary>
    Public Function LookForRPTPublished(PrintTemplateInfo As CLS_PrintTemplateInfo) As String
        Try

            Dim ReportFileName As String = String.Empty
            Dim LocalFileFullPath As String
            Dim daFileAttach As New CoreFoundation.eBook.BusinessLayer.CLS_FileAttach With {.ConnectionString = ConnectionString}
            Dim Metadata As CLS_FileAttachInfo = daFileAttach.GetFileAttach(AppModuleID.id_PrintTemplate, PrintTemplateInfo.Id, False)
            Dim FileData() As Byte
            ' An empty file name in the attachment metadata means there is no stored report for
            ' this template.
            If Metadata.FileName <> String.Empty Then
                LocalFileFullPath = IO.Path.Combine(gSystemConfig.TempDirectory, Metadata.FileName)
                If Not IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                    IO.Directory.CreateDirectory(gSystemConfig.TempDirectory)
                End If
                ' Checks again after the create attempt, so a failed creation leads to the
                ' explicit exception below.
                If IO.Directory.Exists(gSystemConfig.TempDirectory) Then
                    If Not IO.File.Exists(LocalFileFullPath) Then
                        'El archivo no existe, necesitamos bajar uno
                        FileData = daFileAttach.GetFileData(Metadata.Id)
                        CLS_FileAccess.WriteFile(LocalFileFullPath, FileData)
                    Else
                        'El archivo existe, primero comparamos el tamano del archivo en la BD
                        If Metadata.FileSize > 0 Then
                            FileData = IO.File.ReadAllBytes(LocalFileFullPath)
                            If FileData IsNot Nothing Then
                                If FileData.Length <> Metadata.FileSize Then
                                    'no es la misma version en cache, sobre escribimos
                                    FileData = daFileAttach.GetFileData(Metadata.Id)
                                    CLS_FileAccess.WriteFile(LocalFileFullPath, FileData)
                                End If
                            End If
                        End If
                    End If
                    ' Only a file that actually exists on disk is reported back to the caller.
                    If IO.File.Exists(LocalFileFullPath) Then
                        ReportFileName = Metadata.FileName
                    End If
                Else
                    Throw New Exception("No se pudo crear el directorio temporal de trabajo del usuario.")
                End If
            Else
                Throw New Exception("No existe la plantilla template.")
            End If

            Return ReportFileName

        Catch ex As Exception
            Throw ex
        End Try

    End Function

    Public Sub AlterTableFieldTemplate()
        gd.AlterTableFieldTemplate()
    End Sub

    ''' <summary>
    ''' Builds the definition of the print-template book: its header info, four text fields and a
    ''' template stamped with TemplateVersion. The given assembly name is passed into
    ''' CLS_BookStructure.
    ''' </summary>
    Public Function GetPrintTemplatesBookStructure(_AssemblyName As String) As CLS_BookStructure
        Try
            Dim fld As CLS_Template_Fields
            Dim flds As CLS_Template_Field_Collection
            Dim binfo As CLS_BookInfo
            Dim bname As String
            Dim _Template As CoreFoundation.eBook.BusinessLayer.CLS_Template
            Dim bstructure As CLS_BookStructure

            bname = "PrintTemplate"
            binfo = New CLS_BookInfo
            binfo.ActualFolio = 1
            binfo.InitialFolio = 1
            ' Requires gUsuario to be initialised, because the current user's login is recorded as
            ' LastUser.
            binfo.LastUser = gUsuario.Login
            binfo.Name = "Plantilla de reportes"
            binfo.Description = "Plantilla de reportes de InvoXpres200"
            binfo.Status = CLS_BookInfo.eStatus.Draft

            'Creamos los campos del libro
            flds = New CLS_Template_Field_Collection
            ' The fields are stacked in one column 20 units apart (Y = 20, 40, 60, 80), all at X =
            ' 0 and all in section type "E".
            fld = New CLS_Template_Fields
            fld.Coord_X = 0
            fld.Coord_Y = 20
            fld.Description = "Nombre de archivo"
            fld.Documentation = "Nombre de archivo de plantilla compilada"
            fld.FieldName = "FILE_NAME"
            fld.FieldType = CLS_Template_Fields.FieldTypes.Texto
            fld.isMandatory = True
            fld.Length = 500
            fld.Letter = String.Empty
            fld.Read_Only = False
            fld.SectionType = "E"c
            fld.TabIndex = 5
            fld.Width = 500
            flds.Add(fld)

            fld = New CLS_Template_Fields
            fld.Coord_X = 0
            fld.Coord_Y = 40
            fld.Description = "Nombre de plantilla"
            fld.Documentation = "Nombre descripción de plantilla compilada"
            fld.FieldName = "TEMPLATE_NAME"
            fld.FieldType = CLS_Template_Fields.FieldTypes.Texto
            fld.isMandatory = True
            fld.Length = 100
            fld.Letter = String.Empty
            fld.Read_Only = False
            fld.SectionType = "E"c
            fld.TabIndex = 10
            fld.Width = 112
            flds.Add(fld)

            fld = New CLS_Template_Fields
            fld.Coord_X = 0
            fld.Coord_Y = 60
            fld.Description = "Descripción de plantilla"
            fld.Documentation = "Descripción detallada de plantilla"
            fld.FieldName = "FULL_DESCRIPTION"
            fld.FieldType = CLS_Template_Fields.FieldTypes.Texto
            fld.isMandatory = True
            fld.Length = 250
            fld.Letter = String.Empty
            fld.Read_Only = False
            fld.SectionType = "E"c
            fld.TabIndex = 15
            fld.Width = 500
            flds.Add(fld)

            ' The only optional field. It is hidden, allows up to 4000 characters and leaves
            ' Letter unset, unlike the other three.
            fld = New CLS_Template_Fields
            fld.Coord_X = 0
            fld.Coord_Y = 80
            fld.Description = "formato layout datasources "
            fld.Documentation = "formato layout datasources "
            fld.FieldName = "LAYOUT_DATASOURCES"
            fld.FieldType = CLS_Template_Fields.FieldTypes.Texto
            fld.isMandatory = False
            fld.Length = 4000
            fld.Read_Only = False
            fld.SectionType = "E"c
            fld.TabIndex = 12
            fld.Width = 112
            fld.Hide = True
            flds.Add(fld)

            _Template = New CoreFoundation.eBook.BusinessLayer.CLS_Template
            _Template.Description = binfo.Name
            _Template.Fields = flds
            ' Stamps the template with TemplateVersion, which is why that constant is public.
            _Template.Version = TemplateVersion

            GetPrintTemplatesBookStructure = New CLS_BookStructure(_AssemblyName, binfo, bname, _Template)
        Catch ex As Exception
            ' The new exception carries only this prefixed message text. The original exception
            ' object is not attached, and the message is also written to the console.
            Dim msg As String = "Ocurrió un error al obtener la estructura de la plantilla de reporte: " & ex.Message
            Console.WriteLine(msg)
            Throw New Exception(msg)
        End Try

    End Function
End Class
