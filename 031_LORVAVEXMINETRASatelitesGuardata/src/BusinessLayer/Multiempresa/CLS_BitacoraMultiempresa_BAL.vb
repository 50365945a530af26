' Registers and serves the multi-company import log as an eBook book. The book structure and its
' template fields are built here, while records are saved and read through one data-layer object;
' this class's ConnectionString and ExternalBookName properties read and write that object
' directly. Viewing is set up by creating, or reusing by name, a header report and a detail
' report, then a subset that links them on NUM_DOC. When the subset does not yet exist and the
' book is registered, the subset method also calls both report methods. GetBookStructure,
' GetTemplateFields, Save and GetEntityObject rewrap failures as a new exception whose message
' starts with the method name, keeping only the inner message.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata.Multiempresa
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities.Guardata.Multiempresa

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Multiempresa

Public Class CLS_BitacoraMultiempresa_BAL
    ''' <summary>
    ''' Key used to look up the header table name, the book record and its Id; it is also the
    ''' template description.
    ''' </summary>
    Public Const BookName As String = "BitacoraMultiempresa"
    ''' <summary>
    ''' Version stamped on the template that GetBookStructure builds.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.2"
    ''' <summary>
    ''' Each BAL instance owns one data-layer object, and the two pass-through properties below set
    ''' its values, so assign them before Save, GetEntityObject or UpdateStatuImport.
    ''' </summary>
    Dim BitacoraMultiempresaDAL As New CLS_BitacoraMultimepresa_DAL()

    ''' <summary>
    ''' Report names double as lookup keys: the GetOrCreate methods fetch the report by this name
    ''' and rewrite it under the same name, so changing a name makes the lookup miss any report
    ''' stored under the old one.
    ''' </summary>
    Public Const ReporteBitacora As String = "HistorialImportacionGuardata"
    Public Const ReporteBitacoraDet As String = "HistorialImportacionGuardataDet"
    ''' <summary>
    ''' Code the subset is searched and saved under; a subset already stored with this code is
    ''' returned as is, without rebuilding.
    ''' </summary>
    Public Const SubSetName As String = "SubSet-BitacoraMultiempresa"

    Public Property ConnectionString() As String
        Get
            Return BitacoraMultiempresaDAL.ConnectionString
        End Get
        Set(value As String)
            BitacoraMultiempresaDAL.ConnectionString = value
        End Set
    End Property

    Public Property ExternalBookName() As String
        Get
            Return BitacoraMultiempresaDAL.ExternalBookName
        End Get
        Set(value As String)
            BitacoraMultiempresaDAL.ExternalBookName = value
        End Set
    End Property

    ''' <summary>
    ''' Combines the book (active status), a template carrying TemplateVersion and the fields from
    ''' GetTemplateFields, and the description "Book: BitacoraMultiempresa" into the structure
    ''' returned for AssemblyName.
    ''' </summary>
    Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
        Try
            Dim BookDescription As String = String.Format("Book: {0}", BookName)
            Dim Book As New CLS_BookInfo With
           {
                .Name = BookName,
                .Description = "Bitacora de Multiempresas Guardata",
                .Status = CLS_BookInfo.eStatus.Active
            }
            Dim TEMPLATE As New CLS_Template With
            {
                .Version = TemplateVersion,
                .Description = BookName,
                .Fields = GetTemplateFields()
            }
            Return New CLS_BookStructure(AssemblyName, Book, BookDescription, TEMPLATE)
        Catch ex As Exception
            Throw New Exception(String.Format("GetBookStructure: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Shared, so the field layout can be read without an instance; each call builds a new
    ''' collection of fifteen fields, TabIndex 0 through 56.
    ''' </summary>
    Public Shared Function GetTemplateFields() As CLS_Template_Field_Collection
        Try
            ' Fields are added in TabIndex order, stepping by 4 from 0. Coord_Y steps by 26 from 5
            ' (5, 31, 57, 83, 109), then jumps to 161 for Buscados.
            Dim TF As New CLS_Template_Field_Collection
            Dim CurrentFields As New CLS_Template_Fields()

            ' The first eight fields, through Importados, use section type E and the rest use D;
            ' only the four dates here, Archivo, Empresa, Status and Mensaje are mandatory.
            CurrentFields = New CLS_Template_Fields With
                   {
                   .Description = "Fecha Ejecucion",
                   .SectionType = "E"c,
                   .FieldType = "FECHA",
                   .ActualizaChecka = True,
                   .Length = 50,
                   .isMandatory = True,
                   .TabIndex = 0,
                   .FieldName = "Fecha_Ejecucion",
                   .Coord_X = 5,
                   .Coord_Y = 5,
                   .Width = 112
            }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
                     {
                     .Description = "Fecha Terminacion",
                     .SectionType = "E"c,
                     .FieldType = "FECHA",
                     .ActualizaChecka = True,
                     .Length = 50,
                     .isMandatory = True,
                     .TabIndex = 4,
                     .FieldName = "Fecha_Terminacion",
                     .Coord_X = 5,
                     .Coord_Y = 31,
                     .Width = 112
              }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
                     {
                     .Description = "Fecha Inicio",
                     .SectionType = "E"c,
                     .FieldType = "FECHA",
                     .ActualizaChecka = True,
                     .Length = 50,
                     .isMandatory = True,
                     .TabIndex = 8,
                     .FieldName = "fecha_inicio",
                     .Coord_X = 5,
                     .Coord_Y = 57,
                     .Width = 112
              }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
                       {
                       .Description = "Fecha Fin",
                       .SectionType = "E"c,
                       .FieldType = "FECHA",
                       .ActualizaChecka = True,
                       .Length = 50,
                       .isMandatory = True,
                       .TabIndex = 12,
                       .FieldName = "fecha_fin",
                       .Coord_X = 5,
                       .Coord_Y = 83,
                       .Width = 112
                }
            TF.Add(CurrentFields)

            ' Length 15 here, while the company RFC field further down is limited to 13.
            CurrentFields = New CLS_Template_Fields With
                       {
                       .Description = "RFC",
                       .SectionType = "E"c,
                       .FieldType = "TEXTO",
                       .ActualizaChecka = True,
                       .Length = 15,
                       .isMandatory = False,
                       .TabIndex = 16,
                       .FieldName = "RFC",
                       .Coord_X = 5,
                       .Coord_Y = 109,
                       .Width = 112
                }
            TF.Add(CurrentFields)

            ' From here Coord_Y again steps by 26 (161, 187, 213, up to 369), leaving one 26-unit
            ' row empty after RFC at 109.
            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "NumBuscados",
              .SectionType = "E"c,
              .FieldType = "NUMERO",
              .ActualizaChecka = True,
              .Length = 15,
              .isMandatory = False,
              .TabIndex = 20,
              .FieldName = "Buscados",
              .Coord_X = 5,
              .Coord_Y = 161,
              .Width = 112
            }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "NumError",
              .SectionType = "E"c,
              .FieldType = "NUMERO",
              .ActualizaChecka = True,
              .Length = 15,
              .isMandatory = False,
              .TabIndex = 24,
              .FieldName = "Error",
              .Coord_X = 5,
              .Coord_Y = 187,
              .Width = 112
            }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "NumImportados",
              .SectionType = "E"c,
              .FieldType = "NUMERO",
              .ActualizaChecka = True,
              .Length = 15,
              .isMandatory = False,
              .TabIndex = 28,
              .FieldName = "Importados",
              .Coord_X = 5,
              .Coord_Y = 213,
              .Width = 112
            }
            TF.Add(CurrentFields)

            ' Fecha_Creacion is a date but optional, unlike the four E-section dates above.
            CurrentFields = New CLS_Template_Fields With
                        {
                        .Description = "Fecha Creación",
                        .SectionType = "D"c,
                        .FieldType = "FECHA",
                        .ActualizaChecka = True,
                        .Length = 50,
                        .isMandatory = False,
                        .TabIndex = 32,
                        .FieldName = "Fecha_Creacion",
                        .Coord_X = 5,
                        .Coord_Y = 239,
                        .Width = 112
                 }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
                       {
                       .Description = "RealizadoPor",
                       .SectionType = "D"c,
                       .FieldType = "TEXTO",
                       .ActualizaChecka = True,
                       .Length = 50,
                       .isMandatory = False,
                       .TabIndex = 36,
                       .FieldName = "Realizado_Por",
                       .Coord_X = 5,
                       .Coord_Y = 265,
                       .Width = 112
                }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
                      {
                      .Description = "UUID",
                      .SectionType = "D"c,
                      .FieldType = "TEXTO",
                      .ActualizaChecka = True,
                      .Length = 50,
                      .isMandatory = False,
                      .TabIndex = 40,
                      .FieldName = "UUID",
                      .Coord_X = 5,
                      .Coord_Y = 291,
                      .Width = 112
               }
            TF.Add(CurrentFields)


            ' Archivo and Mensaje allow Length 800, the largest of any field; Width stays 112 for
            ' every field whatever the Length.
            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "Archivo",
              .SectionType = "D"c,
              .isMandatory = True,
              .FieldType = "TEXTO",
              .ActualizaChecka = True,
              .TabIndex = 44,
              .Length = 800,
              .FieldName = "Archivo",
              .Coord_X = 5,
              .Coord_Y = 317,
              .Width = 112
              }
            TF.Add(CurrentFields)

            ' The description says RFCEmpresa but the column is Empresa; its Length 13 is the only
            ' limit below 15 in this template.
            CurrentFields = New CLS_Template_Fields With
           {
             .Description = "RFCEmpresa",
             .SectionType = "D"c,
             .isMandatory = True,
             .FieldType = "TEXTO",
             .ActualizaChecka = True,
             .TabIndex = 48,
             .Length = 13,
             .FieldName = "Empresa",
             .Coord_X = 5,
             .Coord_Y = 343,
             .Width = 112
                 }
            TF.Add(CurrentFields)

            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "Estatus",
              .SectionType = "D"c,
              .isMandatory = True,
              .FieldType = "TEXTO",
              .ActualizaChecka = True,
              .TabIndex = 52,
              .Length = 50,
              .FieldName = "Status",
              .Coord_X = 5,
              .Coord_Y = 369,
              .Width = 112
            }
            TF.Add(CurrentFields)

            'Columna
            CurrentFields = New CLS_Template_Fields With
            {
              .Description = "Mensaje",
              .SectionType = "D"c,
              .isMandatory = True,
              .FieldType = "TEXTO",
              .ActualizaChecka = True,
              .TabIndex = 56,
              .Length = 800,
              .FieldName = "Mensaje",
              .Coord_X = 5,
              .Coord_Y = 394,
              .Width = 112
            }

            ' Mensaje sits at Coord_Y 394, only 25 below Status at 369 instead of the usual 26.
            TF.Add(CurrentFields)

            Return TF
        Catch ex As Exception
            Throw New Exception(String.Format("GetTemplateFields: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Forwards the three arguments unchanged to the data-layer method of the same name; unlike
    ''' Save, exceptions from it propagate without a method-name prefix.
    ''' </summary>
    Public Function UpdateStatuImport(ByVal List As String, ByVal ColumnKey As String, ByVal ValueUpdate As String) As Object
        BitacoraMultiempresaDAL.UpdateStatuImport(List, ColumnKey, ValueUpdate)
    End Function

    Public Function Save(ByVal BitacoraMultiempresaInfo As CLS_BitacoraMultiempresa_Info) As Integer
        Try
            ' An Id above zero updates the existing record; zero or a negative Id inserts. For
            ' example, an info object with Id 0 goes to Insert, and the integer the data layer
            ' returns is passed back.
            If BitacoraMultiempresaInfo.Id > 0 Then
                Return BitacoraMultiempresaDAL.Update(BitacoraMultiempresaInfo)
            Else
                Return BitacoraMultiempresaDAL.Insert(BitacoraMultiempresaInfo)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function

    Public Function GetEntityObject() As DataTable
        Try
            ' Only the header query of the data layer is used here.
            Return BitacoraMultiempresaDAL.GetEntityObjectEnc()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    Public Function GetOrCreateReporteBitacoraEnc() As Integer
        Dim ReportId As Integer = 0

        ' The header table name is resolved from the master data by BookName at call time, so the
        ' SQL follows whichever table the book is stored in.
        Dim DL_MAESTRA As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA
        Dim TableName As String = DL_MAESTRA.GetHeaderTableName(BookName)

        ' Every "<Bitacora>" placeholder in the data layer's query text is replaced with that
        ' table name; the detail report below uses its query as returned, with no substitution.
        Dim ReportStatement As String = Global.LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata.Multiempresa.CLS_BitacoraMultimepresa_DAL.GetQueryBitacoraByExecute().Replace("<Bitacora>", TableName)

        Dim BAL_Report As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL
        With BAL_Report
            ' A report that is missing or has no positive Id is replaced with a fresh object. In
            ' both cases the name, description, type and SQL are overwritten, so a stored report's
            ' SQL is replaced whenever it is saved again.
            Dim Report As CLS_ReportInfo = .GetReport(ReporteBitacora)
            If Report Is Nothing OrElse Report.Id <= 0 Then
                Report = New CLS_ReportInfo()
            End If

            With Report
                .Name = ReporteBitacora
                .Description = "Bitacora de comprobantes importados desde Guardata"
                .ReportType = CLS_ReportInfo.eReportType.SQLQuery
                .SQLStatement = ReportStatement
            End With

            ' Both prompts are mandatory date filters with an equals comparison, named
            ' @FechaInicio and @FechaFin.
            Dim QuestionList As New List(Of CLS_ReportQuestionInfo)

            Dim QuestionInicio As New CLS_ReportQuestionInfo
            With QuestionInicio
                .FilterName = "@FechaInicio"
                .FilterPrompt = "Fecha Inicio"
                .FieldType = "Fecha"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            QuestionList.Add(QuestionInicio)

            Dim QuestionFin As New CLS_ReportQuestionInfo
            With QuestionFin
                .FilterName = "@FechaFin"
                .FilterPrompt = "Fecha Fin"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            QuestionList.Add(QuestionFin)

            ' Saving happens only when the report's ActualizarPorChk flag is True; otherwise
            ' nothing is written and the stored report and questions are left as they are.
            If Report.ActualizarPorChk = True Then
                ReportId = .Save(Report, QuestionList)
            End If

            ' A positive Id already on the report takes precedence over Save's return value; when
            ' the Id is not positive, the method returns what Save returned, or 0 if Save was
            ' skipped.
            If Report.Id > 0 Then
                ReportId = Report.Id
            Else
                ReportId = ReportId
            End If

        End With

        Return ReportId
    End Function

    ''' <summary>
    ''' Same get-or-create flow as the header report, under ReporteBitacoraDet; the query comes from
    ''' an instance call on a separate DAL object, which does not receive this class's
    ''' ConnectionString.
    ''' </summary>
    Public Function GetOrCreateReporteBitacoraDet() As Integer
        Dim ReportId As Integer = 0

        Dim BitacoraDAL As New Global.LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Guardata.Multiempresa.CLS_BitacoraMultimepresa_DAL
        Dim ReportStatement As String = BitacoraDAL.GetQueryBitacoraByExecuteDet()
        Dim ReportBAL As New CoreFoundation.eBook.BusinessLayer.CLS_ReportBAL

        With ReportBAL
            Dim Report As CLS_ReportInfo = .GetReport(ReporteBitacoraDet)
            If Report Is Nothing OrElse Report.Id <= 0 Then
                Report = New CLS_ReportInfo()
            End If

            With Report
                .Name = ReporteBitacoraDet
                .Description = "Bitacora de comprobantes importados desde Guardata"
                .ReportType = CLS_ReportInfo.eReportType.SQLQuery
                .SQLStatement = ReportStatement
            End With

            Dim QuestionList As New List(Of CLS_ReportQuestionInfo)

            Dim QuestionInicio As New CLS_ReportQuestionInfo
            With QuestionInicio
                .FilterName = "@FechaInicio"
                .FilterPrompt = "Fecha Inicio"
                .FieldType = "Fecha"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            QuestionList.Add(QuestionInicio)

            Dim QuestionFin As New CLS_ReportQuestionInfo
            With QuestionFin
                .FilterName = "@FechaFin"
                .FilterPrompt = "Fecha Fin"
                .FieldType = "FECHA"
                .CompareOperator = "="
                .Obligatorio = True
            End With
            QuestionList.Add(QuestionFin)

            ' Same rule as the header report: it writes only when ActualizarPorChk is True, and a
            ' positive Report.Id wins over Save's result.
            If Report.ActualizarPorChk = True Then
                ReportId = .Save(Report, QuestionList)
            End If

            If Report.Id > 0 Then
                ReportId = Report.Id
            Else
                ReportId = ReportId
            End If

        End With

        Return ReportId
    End Function

    ''' <summary>
    ''' Returns the stored subset if one exists under SubSetName. Otherwise it builds one only when
    ''' the book has a positive Id, and returns Nothing when it does not.
    ''' </summary>
    Public Function GetOrCreateSubsetGenericBitacoraMultiempresa() As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo
        Dim Subset As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo = Nothing
        Dim SubSetBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet()

        Subset = SubSetBAL.GetSubSetConfiguration(SubSetName)
        If Not Subset Is Nothing Then
            Return Subset
        End If

        Dim bk As New CoreFoundation.eBOOK.BusinessLayer.CLS_Book
        Dim book As CLS_BookInfo = bk.GetBook(BookName)
        ' Only the Id decides whether to continue.
        Dim bookID As Integer = bk.GetId(BookName)

        If bookID > 0 Then

            Subset = New CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo

            With Subset
                ' The view is read-only with AllowEdit True and AllowNew False; the Excel and
                ' preview buttons are shown, but the email button is not.
                .AllowEdit = True
                .AllowNew = False
                .ReadOnly = True
                .Code = SubSetName
                .DisplayEmailButton = False
                .DisplayExcelButton = True
                .DisplayPreviewButton = True
                ' Both report Ids are obtained here, and either call may save its report as a side
                ' effect; if either returns 0, the subset is still saved pointing at Id 0.
                .SourceId = GetOrCreateReporteBitacoraEnc()
                .SourceType = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                .SourceDetail = True
                .SourceIdDetail = GetOrCreateReporteBitacoraDet()
                .SourceTypeDetail = CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_SubsetInfo.eSubSetSourceType.Report
                ' Header and detail rows are joined through the NUM_DOC column on each side.
                .RelationShipFieldEnc = "NUM_DOC"
                .RelationShipFieldDet = "NUM_DOC"
                .Title = "Bitacora Multiempresa"
            End With

            ' The Id returned by Save is copied onto the object, so the caller gets the stored
            ' subset with its key.
            Subset.Id = SubSetBAL.Save(Subset)

            Return Subset
        End If

        Return Nothing

    End Function

End Class

End Namespace
