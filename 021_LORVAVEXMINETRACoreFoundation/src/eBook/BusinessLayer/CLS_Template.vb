' Holds one template record from the data layer as flat properties: Load copies the columns in and
' Save copies them back out. Pages, fields and complementary controls load lazily on first read,
' keyed by Id. Save writes the template row first, so a new row's Id can be set on each child
' before the child is saved. The private fx record is the shared state: the constructors or Save
' fill it, and DeleteLogic and CheckRelatedBookStruct act through it. VerifyTemplateStruct finds a
' template by Description and saves only when the template is new or its Version is higher, while
' the shared FindBy methods turn a filled instance into a query filter.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Namespace eBook.BusinessLayer
    Public Class CLS_Template

        ''' <summary>
        ''' Data-layer record behind this object. Load points it at the loaded row, Save and
        ''' DeleteLogic create an empty one when none exists, and CheckRelatedBookStruct acts only
        ''' when it is set and its Cve_Doc is above zero.
        ''' </summary>
        Private fx As DataLayer.CLS_Template

        Public Property Id As Integer
        Public Property Description As String = String.Empty
        Public Property LastPassword As String = String.Empty
        Public Property LastModification As Date = Today
        ''' <summary>
        ''' These defaults (256 here, "0" for Status) also mean "no filter" to FindBy and
        ''' SimpleHelp_FindBy, which skip any property still equal to a new instance's value.
        ''' </summary>
        Public Property PnlHeight As Integer = 256
        Public Property ParentTemplate As Integer
        Public Property BookId As Integer
        Public Property Status As String = "0"
        Public Property CommonTemplate As Integer = 0
        Public Property Version As String = String.Empty
        Public Property TemplateType As EntityObjects.CLS_TemplateInfo.eType
        ''' <summary>The book database the template and its fields are read from.</summary>
        Public Property ConnectionString As String = PROCNASA.GLOBAL.CONFIG?.SystemConnectionString

        Private _Fields As CLS_Template_Field_Collection
        Public Property Fields As CLS_Template_Field_Collection
            Get
                ' Loaded once, on first read, from the template's Id and ConnectionString.
                ' Assigning Nothing through the setter makes the next read query again. Save
                ' checks the backing field instead, so fields that were never read are not
                ' rewritten.
                If _Fields Is Nothing Then
                    _Fields = CLS_Template_Field_Collection.getTemplateFieldsFrom(Id, ConnectionString)
                End If
                Return _Fields
            End Get
            Set(value As CLS_Template_Field_Collection)
                _Fields = value
            End Set
        End Property

        Private _Pages As List(Of EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo)
        Public Property Pages As List(Of EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo)
            Get
                ' The first read queries header pages whose TemplateId equals the current Id, so a
                ' read before Id is set queries with 0. The setter can replace the list or reset
                ' it to Nothing to force a new query.
                If _Pages Is Nothing Then
                    Dim important as New EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo
                    important.TemplateId = Id
                    _Pages = InternalBooks.CLS_Template_Header_Page.FindBy(important)
                End If
                Return _Pages
            End Get
            Set(value As List(Of EntityObjects.InternalBooks.CLS_TemplateHeaderPageInfo))
                _Pages = value
            End Set
        End Property

        Private _ComplementaryControls As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo)
        Public Property ComplementaryControls As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo)
            Get
                ' Same lazy pattern as Pages, delegating to GetComplementaryControls. Because Save
                ' reads this property, a save also runs this query when the list was never loaded.
                If _ComplementaryControls Is Nothing Then
                    _ComplementaryControls = GetComplementaryControls()
                End If

                Return _ComplementaryControls
            End Get
            Set(value As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo))
                _ComplementaryControls = value
            End Set
        End Property

#Region "Funciones Constructoras "

        Sub New()

        End Sub

        ''' <summary>
        ''' Loads by Id through the data layer's own connection and leaves ConnectionString at its
        ''' config default. A load error reaches the caller through Load's rethrow.
        ''' </summary>
        Sub New(ByVal Template_Id As Integer)
            Me.Load(Template_Id)
        End Sub

        ''' <summary>Loads the template with this Id from the book database of the connection string.</summary>
        Sub New(ByVal Template_Id As Integer, ByVal ConnectionString As String)
            ' ConnectionString is assigned before loading, so later lazy reads of Fields use the
            ' same database as the template row.
            Me.ConnectionString = ConnectionString
            Me.fx = New DataLayer.CLS_Template(Template_Id, ConnectionString)
            Me.Load(fx)
        End Sub

        ''' <summary>
        ''' Looks the template up by Description rather than by Id. VerifyTemplateStruct uses this
        ''' to find an existing template.
        ''' </summary>
        Sub New(ByVal Template_Name As String)
            Me.Load(Template_Name)
        End Sub

        ''' <summary>
        ''' Wraps a data-layer row that is already fetched, without another query. FindBy builds its
        ''' results this way.
        ''' </summary>
        Sub New(ByVal Template As DataLayer.CLS_Template)
            Me.Load(Template)
        End Sub

#End Region

#Region "Funciones Privadas"

        Private Sub Load(ByVal Id As Integer)
            Try
                Me.fx = New DataLayer.CLS_Template(Id)
                Me.Load(fx)
            Catch Exc As Exception
                ' Errors are logged and rethrown as a new Exception that carries only the message
                ' text, so callers see neither the original exception type nor its stack.
                Console.WriteLine(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", Exc.Message))
                Throw New Exception(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", Exc.Message))
            End Try
        End Sub

        Private Sub Load(ByVal Description As String)
            Try
                Me.fx = New DataLayer.CLS_Template(Description)
                Me.Load(fx)

            Catch Exc As Exception

                Console.WriteLine(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", Exc.Message))
                Throw New Exception(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", Exc.Message))

            End Try
        End Sub

        Private Sub Load(ByVal Template As DataLayer.CLS_Template)
            Try
                ' A Nothing row is ignored without an error, and every property keeps its default.
                If Template IsNot Nothing Then
                    Me.fx = Template
                    With Template
                        Me.BookId = .Cve_Bloq
                        Me.CommonTemplate = .Common_Template
                        Me.Description = .Desc_Doc
                        Me.Id = .Cve_Doc
                        Me.LastModification = .Ult_Acc
                        Me.LastPassword = .Ult_Pasw
                        Me.ParentTemplate = .PlantillaPadre
                        Me.PnlHeight = .Alto_Pnlenc
                        ' Estatus is held here as text through CStr, and Save writes that string
                        ' back.
                        Me.Status = CStr(.Estatus)
                        Me.TemplateType = .Tipo_Doc
                        Me.Version = .Version
                    End With
                End If
            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", ex.Message))
                Throw New Exception(String.Format("No se pudo cargar La configuración de Plantillas. Error: [{0}]", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Tries three rules in order and uses the first one that parses both sides:
        ''' System.Version, whole integers, then case-insensitive String.Compare. For example,
        ''' "1.10" against "1.9" is positive by Version. "10" against "9" fails Version parsing
        ''' because each has one component, so it wins as integers. "2" against "1.5" parses as
        ''' neither, so the text comparison puts "2" after "1.5" and returns a positive value.
        ''' </summary>
        Private Shared Function CompareVersions(ByVal a As String, ByVal b As String) As Integer
            Dim verA As System.Version = Nothing
            Dim verB As System.Version = Nothing
            If System.Version.TryParse(a, verA) AndAlso System.Version.TryParse(b, verB) Then Return verA.CompareTo(verB)
            Dim numA As Integer, numB As Integer
            If Integer.TryParse(a, numA) AndAlso Integer.TryParse(b, numB) Then Return numA.CompareTo(numB)
            Return String.Compare(a, b, True)
        End Function

#End Region

#Region "Funciones Públicas"

        Public Function Save() As Integer
            ' Saves to the system connection string from the global config, not to the
            ' ConnectionString property used when loading.
            Return Save(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
        End Function

        ''' <summary>
        ''' Copies every property into fx, inserts or updates the template row, then saves pages,
        ''' verifies fields and saves complementary controls under the resulting Id. It returns the
        ''' new Id for an insert and the existing Id for an update, never the value returned by the
        ''' Update call.
        ''' </summary>
        Public Function Save(ConnString As String) As Integer
            Try
                ' An instance built with New() has no fx, so an empty record is created here and
                ' then fully overwritten. Properties that were never set therefore go in with
                ' their defaults, such as PnlHeight 256 and Status "0".
                If fx Is Nothing Then Me.fx = New DataLayer.CLS_Template
                With fx
                    .Alto_Pnlenc = Me.PnlHeight
                    .Common_Template = Me.CommonTemplate
                    .Cve_Bloq = Me.BookId
                    .Cve_Doc = Me.Id
                    .Desc_Doc = Me.Description
                    .Estatus = Me.Status
                    .PlantillaPadre = Me.ParentTemplate
                    .Ult_Acc = Me.LastModification
                    .Ult_Pasw = Me.LastPassword
                    .Tipo_Doc = Me.TemplateType
                    .Version = Me.Version
                    Dim result As Integer
                    Dim lit_bln As Boolean
                    ' Id 0 marks a template that is not yet stored. Insert's return becomes the Id
                    ' and is copied back into Cve_Doc, so later DeleteLogic and
                    ' CheckRelatedBookStruct calls act on the new row.
                    If .Cve_Doc = 0 Then
                        lit_bln = True
                        result = .Insert(ConnString)
                        Me.Id = result
                        .Cve_Doc = Me.Id
                    Else
                        result = .Update(ConnString)

                        ' Replaces Update's return so that an update returns the template Id.
                        result = Me.Id
                    End If

                    ' Children are written only after the template row, once the Id is known. If
                    ' Insert returned 0 or less, the page, field and control steps are all
                    ' skipped.
                    If Me.Id > 0 Then
                        If Pages IsNot Nothing AndAlso Pages.Count > 0 Then
                            For Each Page In Pages
                                If Page IsNot Nothing Then
                                    ' Each page is pointed at this template before it is saved.
                                    ' This matters for pages assigned before an insert gave the
                                    ' template its Id.
                                    Page.TemplateId = Me.Id
                                    InternalBooks.CLS_Template_Header_Page.Save(Page)
                                End If
                            Next
                        End If
                    End If

                    If Me.Id > 0 Then
                        ' Reads the backing field so that fields never loaded or assigned are not
                        ' fetched just to be saved. Each field gets the current TemplateId before
                        ' the whole array goes to the data layer for verification.
                        If Me._Fields IsNot Nothing AndAlso Me._Fields.Count > 0 Then

                            For Each llena As CLS_Template_Fields In Me._Fields
                                If llena IsNot Nothing Then
                                    llena.TemplateId = Me.Id

                                End If
                            Next
                            fx.VerifyTemplateFields(ConnString, Me.Fields.GetArray)

                        End If
                    End If

                    If Me.Id > 0 Then
                        If Me.ComplementaryControls IsNot Nothing AndAlso Me.ComplementaryControls.Count > 0 Then
                            ' One business-layer saver is reused for every control in the list.
                            Dim ComplementaryControlsBusinessLayer As New InternalBooks.CLS_ComplementaryTemplateControls
                            For Each control In ComplementaryControls
                                If control IsNot Nothing Then
                                    control.TemplateId = Me.Id
                                    ComplementaryControlsBusinessLayer.Save(control)
                                End If
                            Next
                        End If
                    End If
                    ' Related book structures are checked only after an update; the step is
                    ' skipped for a template that was just inserted.
                    If lit_bln = False Then
                        'VERIFICO AL MISMO TIEMPO LAS ESTRUCTURAS DE LOS LIBROS PERTENECIENTES A ESTA PLANTILLA
                        fx.CheckRelatedBookStruct(ConnString)
                    End If
                    Return result

                End With

            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo Guardar La configuración de Plantillas. Error: [{0}] ", ex.Message))
                Throw New Exception(String.Format("No se pudo Guardar La configuración de Plantillas. Error: [{0}] ", ex.Message))

            End Try
        End Function

        ''' <summary>
        ''' Runs the same steps as Save(ConnString), except that byCheckaModule is passed on to
        ''' VerifyTemplateFields. Any change to one body must also be made in the other.
        ''' </summary>
        Public Function Save(ConnString As String, byCheckaModule As Boolean) As Integer
            Try
                If fx Is Nothing Then Me.fx = New DataLayer.CLS_Template
                With fx
                    .Alto_Pnlenc = Me.PnlHeight
                    .Common_Template = Me.CommonTemplate
                    .Cve_Bloq = Me.BookId
                    .Cve_Doc = Me.Id
                    .Desc_Doc = Me.Description
                    .Estatus = Me.Status
                    .PlantillaPadre = Me.ParentTemplate
                    .Ult_Acc = Me.LastModification
                    .Ult_Pasw = Me.LastPassword
                    .Tipo_Doc = Me.TemplateType
                    .Version = Me.Version
                    Dim result As Integer
                    Dim lit_bln As Boolean
                    If .Cve_Doc = 0 Then
                        lit_bln = True
                        result = .Insert(ConnString)
                        Me.Id = result
                        .Cve_Doc = Me.Id
                    Else
                        result = .Update(ConnString)

                        result = Me.Id
                    End If

                    If Me.Id > 0 Then
                        If Pages IsNot Nothing AndAlso Pages.Count > 0 Then
                            For Each Page In Pages
                                If Page IsNot Nothing Then
                                    Page.TemplateId = Me.Id
                                    InternalBooks.CLS_Template_Header_Page.Save(Page)
                                End If
                            Next
                        End If
                    End If

                    If Me.Id > 0 Then
                        If Me._Fields IsNot Nothing AndAlso Me._Fields.Count > 0 Then

                            For Each llena As CLS_Template_Fields In Me._Fields
                                If llena IsNot Nothing Then
                                    llena.TemplateId = Me.Id

                                End If
                            Next
                            fx.VerifyTemplateFields(ConnString, Me.Fields.GetArray, byCheckaModule)

                        End If
                    End If

                    If Me.Id > 0 Then
                        If Me.ComplementaryControls IsNot Nothing AndAlso Me.ComplementaryControls.Count > 0 Then
                            Dim ComplementaryControlsBusinessLayer As New InternalBooks.CLS_ComplementaryTemplateControls
                            For Each control In ComplementaryControls
                                If control IsNot Nothing Then
                                    control.TemplateId = Me.Id
                                    ComplementaryControlsBusinessLayer.Save(control)
                                End If
                            Next
                        End If
                    End If
                    If lit_bln = False Then
                        'VERIFICO AL MISMO TIEMPO LAS ESTRUCTURAS DE LOS LIBROS PERTENECIENTES A ESTA PLANTILLA
                        fx.CheckRelatedBookStruct(ConnString)
                    End If
                    Return result

                End With

            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo Guardar La configuración de Plantillas. Error: [{0}] ", ex.Message))
                Throw New Exception(String.Format("No se pudo Guardar La configuración de Plantillas. Error: [{0}] ", ex.Message))

            End Try
        End Function

        ''' <summary>
        ''' Delegates to the data layer's logical delete on fx and returns its result unchanged. For
        ''' an instance without fx, the delete runs on a new empty record.
        ''' </summary>
        Public Function DeleteLogic() As Boolean
            Try
                If fx Is Nothing Then Me.fx = New DataLayer.CLS_Template

                Return fx.DeleteLogic()

            Catch ex As Exception

                Console.WriteLine(String.Format("No se pudo Eliminar La configuración de Plantillas. Error: [{0}]", ex.Message))
                Throw New Exception(String.Format("No se pudo Eliminar La configuración de Plantillas. Error: [{0}]", ex.Message))

            End Try
        End Function

        ''' <summary>
        ''' Returns 0, the Integer default, without a query when fx is missing or its Cve_Doc is not
        ''' yet positive. This overload takes no connection string, unlike the one Save calls.
        ''' </summary>
        Public Function CheckRelatedBookStruct() As Integer
            Try
                If fx IsNot Nothing AndAlso fx.Cve_Doc > 0 Then
                    Return fx.CheckRelatedBookStruct()
                End If
            Catch ex2 As Exception
                Console.WriteLine(String.Format("No se pudo Hacer la verificación de estructura de Plantillas. Error: [{0}]", ex2.Message))
                Throw New Exception(String.Format("No se pudo Hacer la verificación de estructura de Plantillas. Error: [{0}]", ex2.Message))
            End Try
        End Function

        ''' <summary>
        ''' Queries the data layer directly, filtered by the current Id, and returns the list
        ''' exactly as the data layer gave it; the ComplementaryControls property then caches it. A
        ''' failure is logged and rethrown.
        ''' </summary>
        Public Function GetComplementaryControls() As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo)
            Dim complementaryControls As List(Of EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo) = Nothing
            Try
                Dim important As New EntityObjects.InternalBooks.CLS_ComplementaryTemplateControlInfo
                important.TemplateId = Me.Id
                complementaryControls = New DataLayer.InternalBooks.CLS_ComplementaryTemplateControls().FindBy(important)

            Catch ex As Exception
                Console.WriteLine("No se encontraron controles complementarios para esta plantilla: " & ex.Message)
                Throw ex
            End Try
            Return complementaryControls
        End Function

        ''' <summary>
        ''' Makes sure a template with this Description exists at the version held here, and returns
        ''' its Id. If a row is found by Description, its Id is taken so that Save updates it;
        ''' otherwise bCreated is set and Save inserts. bCreated is ByRef and only ever set to True
        ''' here, so a caller passing True forces a save and gets Save's result as the Id.
        ''' </summary>
        Public Function VerifyTemplateStruct(ConnectionString As String, ByRef bCreated As Boolean) As Integer
            Try
                ' The ConnectionString argument is only checked for being non-empty; the save
                ' itself goes to the system connection string from the global config.
                If String.IsNullOrEmpty(ConnectionString) Then Throw New Exception("VerifyTemplateStruct: La cadena de conexión no puede ser nula ó estar vacía")
                If String.IsNullOrEmpty(Me.Description) Then Throw New Exception("VerifyTemplateStruct: La Descripcion del Template no puede ser nula ó estar vacía")
                Dim important As New BusinessLayer.CLS_Template(Me.Description)
                If important.Id > 0 Then
                    Me.Id = important.Id
                Else
                    bCreated = True
                End If
                ' Example: a stored "1.2" and a held "1.10" compare positive, so the template is
                ' saved. Equal versions, or an older held version, skip the save and return the
                ' existing Id. An empty held Version always saves.
                Dim reg As Integer = 0
                ' Versions are compared component by component as numbers when both parse, and
                ' otherwise as case-insensitive text.
                If bCreated OrElse String.IsNullOrEmpty(Me.Version) OrElse CompareVersions(Me.Version, important.Version) > 0 Then
                    reg = Me.Save(PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
                End If
                If bCreated Then
                    ' For a new template the Id becomes Save's return, which after an insert is
                    ' the Id of the inserted row.
                    Me.Id = reg
                End If
                Return Me.Id
            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo hacer la verificación de la plantilla. Error: [{0}]", ex.Message))
                Throw New Exception(String.Format("No se pudo hacer la verificación de la plantilla. Error: [{0}]", ex.Message))
            End Try

        End Function
        ''' <summary>
        ''' Same check as the overload above, except that byCheckaModule is passed on to Save.
        ''' </summary>
        Public Function VerifyTemplateStruct(ConnectionString As String, ByRef bCreated As Boolean, byCheckaModule As Boolean) As Integer
            Try
                If String.IsNullOrEmpty(ConnectionString) Then Throw New Exception("VerifyTemplateStruct: La cadena de conexión no puede ser nula ó estar vacía")
                If String.IsNullOrEmpty(Me.Description) Then Throw New Exception("VerifyTemplateStruct: La Descripcion del Template no puede ser nula ó estar vacía")
                Dim important As New BusinessLayer.CLS_Template(Me.Description)
                If important.Id > 0 Then
                    Me.Id = important.Id
                Else
                    bCreated = True
                End If
                Dim reg As Integer = 0
                If bCreated OrElse String.IsNullOrEmpty(Me.Version) OrElse CompareVersions(Me.Version, important.Version) > 0 Then
                    reg = Me.Save(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, byCheckaModule)
                End If
                If bCreated Then
                    Me.Id = reg
                End If
                Return Me.Id
            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo hacer la verificación de la plantilla. Error: [{0}]", ex.Message))
                Throw New Exception(String.Format("No se pudo hacer la verificación de la plantilla. Error: [{0}]", ex.Message))
            End Try

        End Function

#End Region

#Region "Funciones Compartidas"

        ''' <summary>
        ''' Returns lightweight templates that carry only Id and Description, built from a filter
        ''' instance.
        ''' </summary>
        Public Shared Function SimpleHelp_FindBy(Template As CLS_Template) As CLS_Template()
            Dim result() As CLS_Template = Nothing
            Try

                Dim resultado_consulta() As DataLayer.CLS_Template

                If Template IsNot Nothing Then
                    ' A new instance supplies the default of each property, and only properties
                    ' that differ from it are copied into the data-layer filter. For example, a
                    ' template with BookId 5 and everything else at default filters on Cve_Bloq
                    ' alone. A filter value equal to a default, such as PnlHeight 256, cannot be
                    ' expressed this way.
                    Dim _template As New CLS_Template

                    Dim __template As New DataLayer.CLS_Template

                    If Template.BookId <> _template.BookId Then
                        __template.Cve_Bloq = Template.BookId

                    End If

                    If Template.CommonTemplate <> _template.CommonTemplate Then
                        __template.Common_Template = Template.CommonTemplate

                    End If
                    If Template.Description <> _template.Description Then
                        __template.Desc_Doc = Template.Description

                    End If

                    If Template.Id <> _template.Id Then
                        __template.Cve_Doc = Template.Id

                    End If

                    If Template.LastPassword <> _template.LastPassword Then
                        __template.Ult_Pasw = Template.LastPassword

                    End If
                    If Template.ParentTemplate <> _template.ParentTemplate Then
                        __template.PlantillaPadre = Template.ParentTemplate

                    End If
                    If Template.PnlHeight <> _template.PnlHeight Then
                        __template.Alto_Pnlenc = Template.PnlHeight

                    End If
                    If Template.Status <> _template.Status Then
                        __template.Estatus = Template.Status

                    End If

                    resultado_consulta = DataLayer.CLS_Template.SimpleHelp_FindBy(__template)


                    If resultado_consulta IsNot Nothing Then
                        ' Starts from an empty array and grows it by one for each non-null row, so
                        ' a query with no usable rows gives an empty array rather than Nothing.
                        ReDim result(-1)
                        For i As Int32 = 0 To resultado_consulta.Length - 1
                            If resultado_consulta(i) IsNot Nothing Then

                                ReDim Preserve result(result.Length)
                                result(result.Length - 1) = New CLS_Template
                                With result(result.Length - 1)
                                    .Id = resultado_consulta(i).Cve_Doc
                                    .Description = resultado_consulta(i).Desc_Doc

                                End With

                            End If
                        Next
                    End If

                End If

            Catch ex As Exception
                ' Errors are logged and rethrown. On Nothing input, or when the query returns
                ' Nothing, the result is Nothing, not an empty array.
                Console.WriteLine("No se pudo obtener la Lista Simplificada de Plantillas." & ex.TargetSite.Name & " " & ex.Message)
                Throw

            End Try
            Return result
        End Function

        ''' <summary>
        ''' Delegates to the data layer's CLS_CONF_DOC table and uses no template instance.
        ''' </summary>
        Public Shared Function GetSimpleHelpTable() As DataTable
            Return DataLayer.CLS_CONF_DOC.GetSimpleHelpTable()
        End Function


        ''' <summary>
        ''' Full-record variant of SimpleHelp_FindBy: each match is wrapped through the data-layer
        ''' constructor, so all properties are filled. LastPassword is not used as a filter here.
        ''' Returns Nothing, not an empty list, when nothing matches or the input is Nothing.
        ''' </summary>
        Public Shared Function FindBy(Template As CLS_Template) As List(Of CLS_Template)
            Dim result As List(Of CLS_Template) = Nothing
            Try

                Dim resultado_consulta() As DataLayer.CLS_Template

                If Template IsNot Nothing Then
                    Dim _template As New CLS_Template

                    Dim __template As New DataLayer.CLS_Template

                    With Template

                        If Template.BookId <> _template.BookId Then
                            __template.Cve_Bloq = Template.BookId

                        End If

                        If Template.CommonTemplate <> _template.CommonTemplate Then
                            __template.Common_Template = Template.CommonTemplate

                        End If
                        ' Ignores case and surrounding spaces when deciding whether Description is
                        ' set, so a Description of only blanks adds no filter. The untrimmed value
                        ' is the one placed in the filter.
                        If Template.Description.Trim.ToUpper <> _template.Description.Trim.ToUpper Then
                            __template.Desc_Doc = Template.Description

                        End If

                        If Template.Id <> _template.Id Then
                            __template.Cve_Doc = Template.Id

                        End If

                        If Template.ParentTemplate <> _template.ParentTemplate Then
                            __template.PlantillaPadre = Template.ParentTemplate

                        End If
                        If Template.PnlHeight <> _template.PnlHeight Then
                            __template.Alto_Pnlenc = Template.PnlHeight

                        End If
                        ' Status gets the same trimmed, case-insensitive check, so " 0 " counts as
                        ' the default and adds no filter.
                        If Template.Status.Trim.ToUpper <> _template.Status.Trim.ToUpper Then
                            __template.Estatus = Template.Status

                        End If

                        resultado_consulta = DataLayer.CLS_Template.FindBy(__template)


                        If resultado_consulta IsNot Nothing AndAlso resultado_consulta.Length > 0 Then
                            Dim listTemplates As New List(Of CLS_Template)
                            For Each element As DataLayer.CLS_Template In resultado_consulta
                                If element IsNot Nothing Then
                                    listTemplates.Add(New CLS_Template(element))
                                End If
                            Next
                            result = listTemplates
                        End If

                    End With
                End If

            Catch ex As Exception
                Console.WriteLine(String.Format("No se pudo obtener la Lista Simplificada de Plantillas. Error: [{0}]", ex.Message))
                Throw New Exception(String.Format("No se pudo obtener la Lista Simplificada de Plantillas. Error: [{0}]", ex.Message))
            End Try
            Return result
        End Function

#End Region


        ''' <summary>The header section of a template, as the satellites name it.</summary>
        Public NotInheritable Class E_SectionType
            Public Const Encabezado As Char = "E"c
        End Class

        ''' <summary>Field types under the names the satellites give them.</summary>
        Public NotInheritable Class cDatatype
            Public Const YesNo As String = eBOOK.DataLayer.Functions.Constant_FieldCheck
        End Class

        ''' <summary>The last column letter given to the template's fields (empty when it has none).</summary>
        Public Function GetLastLetter(ByVal TemplateId As Integer) As String
            ' Uses the TemplateId argument, not this instance's Id, and returns an empty string
            ' when the lookup gives Nothing.
            Dim Fields As CLS_Template_Field_Collection = CLS_Template_Fields.FindBy(New CLS_Template_Fields With {.TemplateId = TemplateId})
            If Fields Is Nothing Then Return String.Empty
            ' Letters are ordered by length and then by case-insensitive text, so the last one is
            ' the longest and, among equal lengths, the highest. For A, Z and AB the result is AB,
            ' not Z. A missing letter counts as an empty string.
            Return Fields.Cast(Of CLS_Template_Fields)().Select(Function(f) If(f.Letter, String.Empty)).
                OrderBy(Function(l) l.Length).ThenBy(Function(l) l, StringComparer.OrdinalIgnoreCase).LastOrDefault()
        End Function
    End Class

End Namespace
