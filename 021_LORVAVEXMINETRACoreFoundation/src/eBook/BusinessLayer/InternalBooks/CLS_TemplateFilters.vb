' Wraps a data-layer template filter record as an internal book: a filter holds a selection
' string, a template id and an ordered list of detail conditions. FillInfo copies a data-layer
' object into the local properties and keeps it in objFilter, so Save writes back to that same
' object, inserting when FilterId is 0 and updating otherwise. Before a filter is used, pending
' details (Ask set) get values in one of two ways: FillFilter takes them from user answers by
' position, and ApplyEnvironmentVariables takes them from environment variables. Both clear Ask on
' the details they fill. GenerateFilterString then turns a detail list into one parenthesised
' condition string, and GetTemplateFieldStruct describes the header and detail layout of the book.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.BusinessLayer.InternalBooks

Public Class CLS_TemplateFilters
    Inherits CLS_InternalBook
    Implements IInternalBook
    ''' <summary>
    ''' Data-layer counterpart of this filter. FillInfo stores the object it loads from here, and
    ''' Save reuses it, creating a fresh one only when none is held, so Save writes into the same
    ''' object that was read.
    ''' </summary>
    Public objFilter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters
    Private m_filterid As Integer
    Private m_templateId As Integer
    Private m_filterSelection As String = String.Empty
    Private m_filterDescription As String = String.Empty
    Private m_ModifiedQuery As Boolean = False
    ''' <summary>
    ''' Business-layer copies of the detail conditions, in the order they are evaluated. It stays
    ''' Nothing on a new instance and after loading a record that has no details.
    ''' </summary>
    Private m_FiltrCollection As List(Of CLS_TemplateFilters_Detail)

    ''' <summary>
    ''' Returned by FixedHeaderTable, so that property is always True.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True

#Region " Public Properties "

    ''' <summary>
    ''' Fixed identifier of the book, equal to the class name.
    ''' </summary>
    <System.ComponentModel.Bindable(False), System.ComponentModel.DesignOnly(False), System.ComponentModel.Browsable(False), System.ComponentModel.Category("Data"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Indicates the name of the book.")> Public ReadOnly Property BookName() As String
        Get
            Return "CLS_TemplateFilters"
        End Get
    End Property

    ''' <summary>
    ''' Zero marks a filter not yet stored, which makes Save insert instead of update.
    ''' </summary>
    <System.ComponentModel.Browsable(True), System.ComponentModel.Description("Indica el id de la configuración de este filtro."), System.ComponentModel.DisplayName("Id"), System.ComponentModel.Category("Data"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Bindable(True), System.ComponentModel.DesignOnly(False)> Public Property FilterId() As Integer
        Get
            Return m_filterid
        End Get
        Set(ByVal value As Integer)
            m_filterid = value
        End Set
    End Property

    <System.ComponentModel.ReadOnly(True), System.ComponentModel.Description("Indicates the description of the filter."), System.ComponentModel.DisplayName("Descripción"), System.ComponentModel.Category("Data"), System.ComponentModel.DesignOnly(False), System.ComponentModel.Bindable(True), System.ComponentModel.Browsable(True)> Public Property FilterDescription() As String
        Get
            Return m_filterDescription
        End Get
        Set(ByVal value As String)
            m_filterDescription = value
        End Set
    End Property

    <System.ComponentModel.Category("Data"), System.ComponentModel.Description("Indicates the template id used to generate this filter."), System.ComponentModel.DisplayName("Plantilla"), System.ComponentModel.Browsable(True), System.ComponentModel.Bindable(True), System.ComponentModel.DesignOnly(False), System.ComponentModel.ReadOnly(True)> Public Property TemplateId() As Integer
        Get
            Return m_templateId
        End Get
        Set(ByVal value As Integer)
            m_templateId = value
        End Set
    End Property

    ''' <summary>
    ''' Selection text of the filter. It may contain a detail's VariableName as a placeholder, which
    ''' ApplyEnvironmentVariables replaces in place with a concrete comparison or value.
    ''' </summary>
    <System.ComponentModel.Description("Indicates the filter string generated for this filter."), System.ComponentModel.Category("Data"), System.ComponentModel.ReadOnly(True), System.ComponentModel.Bindable(True), System.ComponentModel.Browsable(True), System.ComponentModel.DisplayName("Filtro"), System.ComponentModel.DesignOnly(False)> Public Property FilterSelection() As String
        Get
            Return m_filterSelection
        End Get
        Set(ByVal value As String)
            m_filterSelection = value
        End Set
    End Property

    ''' <summary>
    ''' Copied in by FillInfo and out by Save. FindBy can use it as a criterion only when it is
    ''' True, since False is the default it compares against.
    ''' </summary>
    <System.ComponentModel.Description("Indicates if the filter query has been modified."), System.ComponentModel.Browsable(True), System.ComponentModel.DesignOnly(False), System.ComponentModel.Bindable(True), System.ComponentModel.Category("Data"), System.ComponentModel.ReadOnly(True), System.ComponentModel.DisplayName("Filtro Modificado")> Public Property ModifiedQuery() As Boolean
        Get
            Return m_ModifiedQuery
        End Get
        Set(ByVal value As Boolean)
            m_ModifiedQuery = value
        End Set
    End Property

    ''' <summary>
    ''' Hands out the list itself, not a copy, so FillFilter and ApplyEnvironmentVariables change
    ''' the same detail objects a caller holds.
    ''' </summary>
    <System.ComponentModel.Bindable(True), System.ComponentModel.DisplayName("Detalles"), System.ComponentModel.Description("Indica la colección de detalles del filtro."), System.ComponentModel.Category("Data"), System.ComponentModel.Browsable(True), System.ComponentModel.DesignOnly(False), System.ComponentModel.ReadOnly(True)> Public Property FilterCollection() As List(Of CLS_TemplateFilters_Detail)
        Get
            Return m_FiltrCollection
        End Get
        Set(ByVal value As List(Of CLS_TemplateFilters_Detail))
            m_FiltrCollection = value
        End Set
    End Property

#End Region

#Region " Constructor / destructor "

    ''' <summary>
    ''' Leaves every field at its default (0, empty strings, False, no details). FindBy relies on
    ''' these defaults to tell which criteria a caller actually set.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Loads by id. An id of 0 or less leaves the instance as empty as the parameterless
    ''' constructor does.
    ''' </summary>
    Public Sub New(ByVal filterid As Integer)
        Call FillInfo(filterid)
    End Sub

    ''' <summary>
    ''' Wraps a data-layer object that is already built. Passing Nothing makes FillInfo throw.
    ''' </summary>
    Public Sub New(ByVal Filter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters)
        Call FillInfo(Filter)
    End Sub
#End Region

#Region " Private methods / utilities "

    Private Sub FillInfo(ByVal filterIdToLoad As Integer)
        Try
            ' Non-positive ids skip loading without an error, so they yield an empty filter rather
            ' than an exception.
            If filterIdToLoad > 0 Then
                ' The data-layer object built from the id goes to the other overload. Its errors
                ' are caught and wrapped again below, so the message prefix appears twice.
                Me.FillInfo(New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters(filterIdToLoad))
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
        End Try
    End Sub

    Private Sub FillInfo(ByVal dataFilter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters)
        Try
            If dataFilter IsNot Nothing Then
                ' The object is kept even when its FilterId is not positive, so a later Save still
                ' works on it.
                Me.objFilter = dataFilter
                Dim Filter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters = objFilter
                ' A source with no positive id is treated as not loaded, and none of its values
                ' are copied.
                If Filter.FilterId > 0 Then
                    Me.FilterId = Filter.FilterId
                    Me.TemplateId = Filter.TemplateId
                    Me.FilterDescription = Filter.FilterDescription
                    Me.FilterSelection = Filter.FilterSelection
                    Me.ModifiedQuery = Filter.ModifiedQuery
                    ' The detail list is replaced only when the source has at least one entry.
                    ' With an empty or missing source list, FilterCollection keeps whatever it
                    ' held before.
                    If Filter.FilterCollection IsNot Nothing Then
                        If Filter.FilterCollection.Count > 0 Then
                            Me.FilterCollection = New List(Of CLS_TemplateFilters_Detail)
                            For Each fd As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail In Filter.FilterCollection
                                ' Each detail passes through the business-layer detail
                                ' constructor, so this instance holds its own detail objects,
                                ' apart from those inside objFilter.
                                FilterCollection.Add(New CLS_TemplateFilters_Detail(fd))
                            Next
                        End If
                    End If
                End If
            Else
                ' Thrown inside the Try, so the caller receives it wrapped with the fill-error
                ' prefix.
                Throw New Exception("Objeto nulo")
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Save the current instance in the database
    ''' </summary>
    Public Function Save() As Integer
        Try
            ' An instance built with the parameterless constructor has no data-layer object yet,
            ' so one is created here and then kept in objFilter for later calls.
            If objFilter Is Nothing Then objFilter = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters
            Dim Filter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters = objFilter
            Filter.FilterDescription = Me.FilterDescription
            Filter.FilterId = Me.FilterId
            Filter.FilterSelection = Me.FilterSelection
            Filter.ModifiedQuery = Me.ModifiedQuery
            Filter.TemplateId = Me.TemplateId
            ' When FilterCollection is Nothing, the data-layer list is left as it is, so details
            ' already in objFilter are saved again. An empty list instead clears them.
            If Me.FilterCollection IsNot Nothing Then
                Filter.FilterCollection = New List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail)
                If Me.FilterCollection.Count > 0 Then
                    For Each q As CLS_TemplateFilters_Detail In Me.FilterCollection
                        ' Null entries are dropped from the saved list.
                        If q Is Nothing Then Continue For
                        ' Details are copied property by property into new data-layer objects.
                        ' Later edits to the business details therefore reach objFilter only on
                        ' the next Save.
                        Dim nQ As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail
                        nQ.Ask = q.Ask
                        nQ.Concatena = q.Concatena
                        nQ.DefValue = q.DefValue
                        nQ.FieldBookType = q.FieldBookType
                        nQ.FieldDescription = q.FieldDescription
                        nQ.FieldName = q.FieldName
                        nQ.Id = q.Id
                        nQ.Operator = q.Operator
                        nQ.SectionType = q.SectionType
                        nQ.VariableName = q.VariableName
                        nQ.EnvironmentVariable = q.EnvironmentVariable
                        nQ.FieldHelpId = q.FieldHelpId
                        nQ.Obligatorio = q.Obligatorio
                        Filter.FilterCollection.Add(nQ)
                    Next
                End If
            End If
            ' FilterId 0 means the record is not stored yet. Any other value, negative ones
            ' included, goes to Update. The method returns whatever Insert or Update returns.
            If Filter.FilterId = 0 Then
                Return Filter.Insert()
            Else
                Return Filter.Update()
            End If
        Catch ex As Exception
            Console.WriteLine("Imposible guardar el elemento. Detalle: " & ex.Message)
            ' Re-raises the exception after logging it to the console.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' True as soon as one non-null detail still has Ask set, that is, still needs a value. False
    ''' for a missing or empty list.
    ''' </summary>
    Public Function HasQuestions() As Boolean
        Try
            If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                For Each fld As CLS_TemplateFilters_Detail In Me.FilterCollection
                    If fld Is Nothing Then Continue For
                    If fld.Ask Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Fills pending details from arrParams by position: the n-th detail with Ask set takes the
    ''' n-th parameter. Returns 0 when it finishes and -1 if an exception occurs, instead of
    ''' throwing.
    ''' </summary>
    Public Function FillFilter(ByVal arrParams As ArrayList) As Integer
        Dim i As Integer = 0
        Try
            ' When no detail asks a question, or arrParams is missing or empty, nothing changes
            ' and 0 is still returned.
            If Me.HasQuestions() AndAlso Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 AndAlso arrParams IsNot Nothing AndAlso arrParams.Count > 0 Then
                For Each fld As CLS_TemplateFilters_Detail In Me.FilterCollection
                    If fld Is Nothing Then Continue For
                    If fld.Ask Then
                        ' A missing or null parameter leaves that detail pending. An answer is
                        ' trimmed and stored, and the detail is marked answered, so
                        ' GenerateFilterString prints DefValue instead of the placeholder.
                        If i <= arrParams.Count - 1 AndAlso arrParams.Item(i) IsNot Nothing Then
                            fld.DefValue = arrParams.Item(i).ToString.Trim
                            fld.Ask = False
                        End If
                        ' The index advances for every asking detail, answered or not, so
                        ' parameters stay aligned with positions. Example: details Ask, not Ask,
                        ' Ask with arrParams {"A","B"} give the first detail A and the third B.
                        ' With {"A"} alone, the third stays pending because index 1 exceeds Count
                        ' - 1.
                        i = i + 1
                    End If
                Next
            End If
            Return 0
        Catch ex As Exception
            Console.WriteLine("Hubo un error al rellenado el filtro." + ex.TargetSite.Name + vbCrLf + ex.Message, "ok", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' True when some non-null detail is both pending and linked to an environment variable
    ''' (EnvironmentVariable above 0). Those are exactly the details ApplyEnvironmentVariables
    ''' resolves.
    ''' </summary>
    Public Function HasEnvironmentVariables() As Boolean
        Try
            If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                For Each fld As CLS_TemplateFilters_Detail In Me.FilterCollection
                    If fld Is Nothing Then Continue For
                    If fld.Ask AndAlso fld.EnvironmentVariable > 0 Then
                        Return True
                    End If
                Next
            End If
            Return False
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al tratar de llenar la información de la plantilla. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al tratar de llenar la información de la plantilla. detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Resolves each pending detail linked to an environment variable. The variable's value
    ''' replaces the detail's VariableName in FilterSelection, is stored in DefValue, and Ask is
    ''' cleared. Details without such a link are left for FillFilter.
    ''' </summary>
    Public Sub ApplyEnvironmentVariables()
        Try
            If Me.FilterCollection IsNot Nothing AndAlso Me.FilterCollection.Count > 0 Then
                For Each fld As CLS_TemplateFilters_Detail In Me.FilterCollection
                    If fld.Ask AndAlso fld.EnvironmentVariable > 0 Then
                        ' The value is fetched by the detail's EnvironmentVariable number.
                        Dim evValue As Object = CLS_EnvironmentVariables.GetEnvironmentVariableValue(fld.EnvironmentVariable)
                        Select Case fld.EnvironmentVariable
                            Case CLS_EnvironmentVariables.eVariable.ProcLorvavex, CLS_EnvironmentVariables.eVariable.ProcLorvavex_Rev
                                ' For these two variables, doubled backslashes are collapsed to
                                ' single ones before the value enters the filter text.
                                evValue = evValue.ToString.Replace("\\", "\")
                        End Select
                        Select Case fld.FieldBookType.Trim.ToUpper
                            Case "CHAR", "MEMO"
                                ' Text fields get a quoted comparison. With a plain operator it is
                                ' FieldName, Operator and the quoted value, so FieldName Code,
                                ' operator = and value AB give Code='AB'. With STARTWITH a
                                ' LeftStr/Length expression is used instead. Replace substitutes
                                ' every occurrence of the placeholder.
                                Me.FilterSelection = Replace(Me.FilterSelection, fld.VariableName, IIf(fld.Operator = "STARTWITH", String.Format("LeftStr({2},{1}, Length('{0}'))='{0}'", evValue.ToString, fld.Operator, fld.FieldName), String.Format("{2}{1}'{0}'", evValue.ToString, fld.Operator, fld.FieldName)))
                                fld.DefValue = evValue
                                fld.Ask = False
                            Case "DATE"
                                ' A value that is not a date leaves the detail pending and its
                                ' placeholder unchanged in FilterSelection. A valid date is
                                ' written in quotes as dd/MM/yyyy.
                                If IsDate(evValue) Then
                                    Me.FilterSelection = Replace(Me.FilterSelection, fld.VariableName, String.Format("{2}{1}'{0}'", Format(evValue, "dd/MM/yyyy"), fld.Operator, fld.FieldName))
                                    fld.DefValue = evValue
                                    fld.Ask = False
                                End If
                            Case Else
                                ' Any other field type substitutes the raw value alone, without
                                ' field name, operator or quotes, unlike the text and date
                                ' branches.
                                Me.FilterSelection = Replace(Me.FilterSelection, fld.VariableName, evValue.ToString)
                                fld.DefValue = evValue
                                fld.Ask = False
                        End Select
                    End If
                Next
            End If
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al tratar de llenar la información del filtro. detalle: {0}", ex.Message))
        End Try
    End Sub

#End Region

#Region "shared methods"

    ''' <summary>
    ''' Doubles each single quote so a value can sit inside a quoted literal, and turns Nothing into
    ''' an empty string. Example: O'Brien becomes O''Brien.
    ''' </summary>
    Private Shared Function EscapeLiteral(ByVal value As String) As String
        If value Is Nothing Then Return String.Empty
        Return value.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Generate an string filter for a given filters collection
    ''' </summary>
    ''' <param name="Filters">Filters collection</param>
    ''' <returns>String</returns>
    ''' <remarks>Shared method</remarks>
    Public Shared Function GenerateFilterString(ByVal Filters As List(Of CLS_TemplateFilters_Detail), Optional ByVal UseBrackets As Boolean = True) As String
        ' FiltroTemp holds the condition for the current detail, and Filtro accumulates the joined
        ' conditions.
        Dim FiltroTemp As String = String.Empty
        Dim Filtro As String = String.Empty
        Try
            If Filters IsNot Nothing AndAlso Filters.Count > 0 Then
                For Each fld As CLS_TemplateFilters_Detail In Filters
                    ' Reset for each detail so that a skipped detail adds nothing.
                    FiltroTemp = String.Empty
                    If fld Is Nothing Then Continue For
                    ' A detail contributes only when field name, book type, operator and DefValue
                    ' are all non-blank. A pending detail with an empty DefValue is therefore left
                    ' out, even though its placeholder, not DefValue, would be printed.
                    If fld.FieldName.Trim <> String.Empty AndAlso fld.FieldBookType.Trim <> String.Empty AndAlso fld.Operator.Trim <> String.Empty AndAlso fld.DefValue.Trim <> String.Empty Then
                        ' The type test ignores case and surrounding spaces.
                        If fld.FieldBookType.Trim.ToUpper = "CHAR" OrElse fld.FieldBookType.Trim.ToUpper = "MEMO" Then
                            If fld.Operator = "STARTWITH" Then
                                ' STARTWITH becomes a LIKE with a trailing %. An answered value is
                                ' escaped, while a pending detail puts its placeholder name inside
                                ' the pattern.
                                FiltroTemp = IIf(UseBrackets, "[", String.Empty) & fld.FieldName & IIf(UseBrackets, "]", String.Empty) & " LIKE '" & IIf(Not fld.Ask, EscapeLiteral(fld.DefValue), fld.VariableName.Trim) & "%'"
                            Else
                                ' Without brackets a space separates field name and operator. With
                                ' brackets the operator follows ] directly. The quoted condition
                                ' ends in a space.
                                FiltroTemp = IIf(UseBrackets, "[", String.Empty) & fld.FieldName & IIf(UseBrackets, "]", " ") & fld.Operator & "'" & IIf(Not fld.Ask, EscapeLiteral(fld.DefValue), fld.VariableName.Trim) & "' "
                            End If
                        ElseIf fld.FieldBookType.Trim.ToUpper = "DATE" Then
                            ' A date condition is built only when DefValue parses as a date, even
                            ' for a pending detail that prints its placeholder instead.
                            If IsDate(fld.DefValue) Then
                                FiltroTemp = IIf(UseBrackets, "[", String.Empty) & fld.FieldName & IIf(UseBrackets, "]", " ") & fld.Operator & "'" & IIf(Not fld.Ask, EscapeLiteral(fld.DefValue), fld.VariableName.Trim) & "' "
                            End If
                        Else
                            ' Other types are written without quotes or escaping, for example
                            ' [Edad]> 5.
                            FiltroTemp = IIf(UseBrackets, "[", String.Empty) & fld.FieldName & IIf(UseBrackets, "]", " ") & fld.Operator & " " & IIf(Not fld.Ask, fld.DefValue, fld.VariableName.Trim)
                        End If
                    End If
                    If FiltroTemp.Trim <> "" Then
                        ' The first condition is added without a joiner. Each later one is joined
                        ' by its own Concatena, so the first detail's Concatena is never read.
                        If Filtro.Trim = String.Empty Then
                            Filtro = Filtro & FiltroTemp
                        Else
                            ' Only AND, in any case, gives And. Every other Concatena, blank
                            ' included, gives Or.
                            If fld.Concatena.Trim.ToUpper = "AND" Then
                                Filtro = Filtro & " And " & FiltroTemp
                            Else
                                Filtro = Filtro & " Or " & FiltroTemp
                            End If
                        End If
                    End If
                Next
                If Filtro.Trim <> String.Empty Then
                    ' One pair of parentheses wraps the whole expression. Example: an answered
                    ' CHAR detail Nombre = O'Brien, followed by a numeric detail Edad > 5 with
                    ' Concatena AND, gives ([Nombre]='O''Brien'  And [Edad]> 5).
                    Filtro = "(" & Filtro & ")"
                End If
            End If
            ' Empty when the list is missing or empty, or when no detail produced a condition.
            Return Filtro
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al generar el filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al generar el filtro. detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Generate an string filter for a given filters collection
    ''' </summary>
    ''' <param name="filterCollection">filters collection</param>
    ''' <returns>String</returns>
    ''' <remarks>Shared method</remarks>
    Public Shared Function GenerateFilterString(ByVal filterCollection() As CLS_TemplateFilters_Detail, Optional ByVal UseBrackets As Boolean = True) As String
        ' Adapts an array to the list overload. A missing or empty array is passed on as Nothing
        ' and so yields an empty string.
        Dim fltrcollection As List(Of CLS_TemplateFilters_Detail) = Nothing
        Dim strRetVal As String = String.Empty
        Try
            If filterCollection IsNot Nothing AndAlso filterCollection.Length > 0 Then
                fltrcollection = New List(Of CLS_TemplateFilters_Detail)
                For Each q As CLS_TemplateFilters_Detail In filterCollection
                    fltrcollection.Add(q)
                Next
            End If

            ' Null elements are copied as they are; the list overload skips them.
            strRetVal = GenerateFilterString(fltrcollection, UseBrackets)
            Return strRetVal
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al generar el filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al generar el filtro. detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the data layer, and exceptions come back wrapped with a validation-error
    ''' prefix.
    ''' </summary>
    Public Shared Function FilterisValidforTemplate(ByVal FilterId As Integer, ByVal TemplateId As Integer) As Boolean
        Try
            Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.FilterisValidforTemplate(FilterId, TemplateId)
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al validar la plantilla para el filtro. detalle: {0}", ex.Message))
            Throw New Exception(String.Format("Error al validar la plantilla para el filtro. detalle: {0}", ex.Message))
        End Try
    End Function

    ''' <param name="FilterCfg">Table of configurations to apply in filtering</param>
    ''' <returns>List of founded filters </returns>
    ''' <remarks>Shared method</remarks>
    Public Shared Function FindBy(ByVal FilterCfg As CLS_TemplateFilters) As List(Of CLS_TemplateFilters)
        Dim TempResults As List(Of LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters) = Nothing
        Dim retValue As List(Of CLS_TemplateFilters) = Nothing
        Try
            If FilterCfg IsNot Nothing Then
                ' A fresh instance supplies the defaults. Only properties that differ from them
                ' are copied into the query, so criteria left at 0, empty or False are not
                ' searched on. String comparisons ignore case and outer spaces.
                Dim defValue As New CLS_TemplateFilters
                Dim QueryToFind As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters
                With FilterCfg
                    If .FilterDescription.Trim.ToUpper <> defValue.FilterDescription.Trim.ToUpper Then QueryToFind.FilterDescription = .FilterDescription
                    If .FilterId <> defValue.FilterId Then QueryToFind.FilterId = .FilterId
                    If .FilterSelection.Trim.ToUpper <> defValue.FilterSelection.Trim.ToUpper Then QueryToFind.FilterSelection = .FilterSelection
                    If .ModifiedQuery <> defValue.ModifiedQuery Then QueryToFind.ModifiedQuery = .ModifiedQuery
                    If .TemplateId <> defValue.TemplateId Then QueryToFind.TemplateId = .TemplateId
                End With
                TempResults = LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.FindBy(QueryToFind)
                If TempResults IsNot Nothing AndAlso TempResults.Count > 0 Then
                    Dim Results As New List(Of CLS_TemplateFilters)
                    For Each q As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters In TempResults
                        ' Each match is rewrapped through the constructor that takes a data-layer
                        ' object, which runs FillInfo and copies its details.
                        Results.Add(New CLS_TemplateFilters(q))
                    Next
                    ' With no matches retValue stays Nothing, so callers get Nothing rather than
                    ' an empty list.
                    retValue = Results
                End If
            Else
                ' A missing configuration is raised as an error rather than treated as a search
                ' for everything.
                Throw New Exception("Debe definir el items a buscar!")
            End If
            Return retValue
        Catch ex As Exception
            Console.WriteLine("Imposible encontrar el elemento. Detalle: " + ex.Message)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Passed straight to the data layer, without the logging and wrapping the methods above use,
    ''' like the other helper lookups below.
    ''' </summary>
    Public Shared Function GetSimpleHelpByTemplate(ByVal TemplateId As Integer) As DataTable
        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpByTemplate(TemplateId)
    End Function

    ''' <summary>
    ''' Return an table with the helps for the current integer field used
    ''' </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks>Shared method</remarks>
    Public Shared Function GetSimpleHelpTable() As DataTable
        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpTable()
    End Function

    ''' <summary>
    ''' Resolves a description to its filter id in the data layer.
    ''' </summary>
    Public Shared Function GetFilterId(ByVal FilterDescription As String) As Integer
        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.GetFilterId(FilterDescription)
    End Function

    ''' <summary>
    ''' Return an table with the helps for the current table
    ''' </summary>
    ''' <returns>DataTable</returns>
    ''' <remarks>Shared method</remarks>
    Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
        Return LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks.CLS_TemplateFilters.GetSimpleHelpTableActualizarProyectobyBiblioteca()
    End Function

#End Region

#Region " Implementations of IInternalbook "

    Public ReadOnly Property BookDescription() As String Implements BusinessLayer.InternalBooks.IInternalBook.BookDescription
        Get
            Return "Filtros de Plantilla"
        End Get
    End Property

    Public ReadOnly Property Version() As String Implements BusinessLayer.InternalBooks.IInternalBook.Version
        Get
            Return "1.0.0.0"
        End Get
    End Property

    ''' <summary>
    ''' Always True, read from the m_FixedTableName constant.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable() As Boolean Implements BusinessLayer.InternalBooks.IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Devuelve la estructura del libro referenciado
    ''' </summary>
    ''' <returns>CLS_Template_Field_Collection</returns>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        ' Builds the layout in two sections. First come four header fields (SectionType E) at X 5
        ' and Y 5, 25, 45 and 65. Then come twelve detail fields (SectionType D) whose TabIndex
        ' rises by 4 from 0 to 44. Each entry gets a new object, so no instance is added twice.
        Dim oRet As CLS_Template_Field_Collection = Nothing
        Dim Campo As CLS_Template_Fields
        Try
            oRet = New CLS_Template_Field_Collection
            Campo = New CLS_Template_Fields
            With Campo
                .Coord_X = 5
                .Coord_Y = 5
                .Description = "Titulo"
                .FieldName = "Title"
                .FieldType = "MEMO"
                .isMandatory = True
                .Letter = "MXX"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 0
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Select"
                .FieldName = "Filtrar"
                .FieldType = "CHAR"
                .isMandatory = True
                ' The selection header field allows up to 4000 characters.
                .Length = 4000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 4
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Hecho Con"
                .FieldName = "Hecho Con"
                .FieldType = "CHAR"
                .isMandatory = True
                .Length = 1000
                .Letter = ""
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 8
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Modificado"
                .FieldName = "Modificado"
                .FieldType = "MEMO"
                .isMandatory = True
                .Length = 0
                .Letter = "MAB"
                .Read_Only = True
                .SectionType = "E"c
                .TabIndex = 12
                oRet.Add(Campo)
            End With
            ' Fields
            Campo = New CLS_Template_Fields
            ' Detail fields set no coordinates, only their tab order.
            With Campo
                .Description = "Nombre Campo"
                .FieldName = "Nombre Campo"
                .FieldType = "CHAR"
                .isMandatory = True
                .Length = 50
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 0
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Tipo Libro"
                .FieldName = "Tipo Libro"
                .FieldType = "CHAR"
                .Length = 20
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 4
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Descripcion Campo"
                .FieldName = "Descripcion Campo"
                .FieldType = "CHAR"
                .Length = 50
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 8
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Nombre Variable"
                .FieldName = "Nombre Variable"
                .FieldType = "CHAR"
                .Length = 50
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 12
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Tipo Campo"
                .FieldName = "Tipo Campo"
                .FieldType = "CHAR"
                .Length = 20
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 16
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Operador"
                .FieldName = "Operator"
                .FieldType = "CHAR"
                .Length = 8
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 20
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Variable de Entorno"
                .FieldName = "EnvironmentVariable"
                .FieldType = "CHAR"
                .Length = 30
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 24
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Ayuda"
                .FieldName = "Ayuda"
                .FieldType = "CHAR"
                .Length = 1000
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 28
                oRet.Add(Campo)
            End With
            'Marca de Obligatorio
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Obligatorio"
                .FieldName = "Obligatorio"
                .FieldType = "MEMO"
                .Letter = "MDZ"
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 32
                oRet.Add(Campo)
            End With
            'Marca de Id de Campo
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Campo Id"
                .FieldName = "Campo Id"
                .FieldType = "MEMO"
                .Letter = "MEA"
                .isMandatory = True
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 36
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Descripcion del Filtro"
                .Documentation = "Variable de descripcion del Filtro que se le esta asignando"
                .FieldName = "Descripcion Filtro"
                .FieldType = "MEMO"
                .Letter = "MLS"
                .isMandatory = False
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 40
                oRet.Add(Campo)
            End With
            Campo = New CLS_Template_Fields
            With Campo
                .Description = "Valor por defecto"
                .Documentation = "Define la variable de concatenacion de filtro"
                .FieldName = "Valor por defecto"
                .FieldType = "MEMO"
                .Letter = "MLR"
                .isMandatory = False
                .Read_Only = True
                .SectionType = "D"c
                .TabIndex = 44
                ' The only field in the layout that sets a DefaultValue.
                .DefaultValue = 0
                oRet.Add(Campo)
            End With
            Return oRet
        Catch ex As Exception
            Console.WriteLine(String.Format("Error al generar el objeto. detalle: {0}", ex.Message))
            ' Any failure while building the layout is wrapped with an object-generation prefix.
            Throw New Exception(String.Format("Error al generar el objeto. detalle: {0}", ex.Message))
        End Try
    End Function

#End Region

End Class

End Namespace
