' Provides one filter field for a DevExpress filter bar, with an editor chosen from its settings
' and a help lookup that fills its value. Set the properties first, then call
' LoadControlConfiguration: it builds the editor, registers it with FilterBarManager and wires the
' click, double-click, F4 and key-press handlers. PerformHelp fills EditValue either from a
' distinct-values query on FieldTableName and FieldName or from a help entry identified by HelpId.
' That help entry can be narrowed by the current value of another filter in the containing bar,
' named by FiltroPadre.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.WinForms.eBook.Controls
Imports DevExpress.XtraEditors.Repository
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports DevExpress.XtraBars

#Region "Selec Bar Item"

Public Class SelectFilterBarEditItem
    Inherits DevExpress.XtraBars.BarEditItem

    ''' <summary>
    ''' Holds the editor built in LoadControlConfiguration; because it is declared As Object, its
    ''' Name assignments are resolved at run time.
    ''' </summary>
    Private inlineRepositoryItem As Object

    Public Property eBookFieldType As String
    ''' <summary>
    ''' Defaults to empty, so PerformHelp takes the HelpId path unless a table name is set.
    ''' </summary>
    Public Property FieldTableName As String = String.Empty
    Public Property FieldName As String
    Public Property FilterBarManager As DevExpress.XtraBars.BarManager
    Public Property FilterDescription As String
    Public Property JoinConditionOperator As String
    Public Property CompareOperator As String
    Public Property VariableName As String
    Public Property HelpId As Integer
    Public Property Obligatorio As Boolean = False
    Public Property SoloLectura As Boolean = False
    Public Property FiltroPadre As String
    Public Property AyudaMultiple As Boolean = False


    Public Sub FilterButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        PerformHelp()
    End Sub

    Public Sub FilterKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.F4 Then
            PerformHelp()
        End If
    End Sub

    ''' <summary>
    ''' Attached to every editor type, so the field type is checked here; for "Numero" (any case)
    ''' only digits and control keys such as Backspace get through.
    ''' </summary>
    Private Sub numberFilterKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If String.Compare(eBookFieldType, "Numero", True) = 0 Then
            If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Does nothing when eBookFieldType is empty, which leaves Edit unassigned; any exception is
    ''' shown in a message box and not rethrown.
    ''' </summary>
    Public Sub LoadControlConfiguration()
        Try
            Dim normalizedFieldType As String

            If Not String.IsNullOrEmpty(Me.eBookFieldType) Then
                normalizedFieldType = Me.eBookFieldType.Trim.ToUpper

                ' Trimmed and upper-cased first, so " fecha " also selects the date editor.
                If normalizedFieldType = "FECHA" Then
                    Me.inlineRepositoryItem = New RepositoryItemDateEdit()
                    Me.inlineRepositoryItem.Name = String.Format("In-line_{0}RepositoryItemDateEdit", Me.FieldName)
                Else
                    ' Only a positive HelpId gets a button editor, so the button, double-click and
                    ' F4 help are wired only in that case.
                    If Me.HelpId > 0 Then
                        Dim helpTextEdit As RepositoryItemButtonEdit = New RepositoryItemButtonEdit()

                        Me.inlineRepositoryItem = helpTextEdit
                        Me.inlineRepositoryItem.Name = String.Format("In-line_{0}ButtonEdit", Me.FieldName)

                        AddHandler helpTextEdit.ButtonClick, AddressOf Me.FilterButtonClick
                        AddHandler helpTextEdit.DoubleClick, AddressOf Me.FilterButtonClick
                        AddHandler helpTextEdit.KeyDown, AddressOf Me.FilterKeyDown
                    Else
                        Me.inlineRepositoryItem = New RepositoryItemTextEdit
                        Me.inlineRepositoryItem.Name = String.Format("In-line_{0}TextBox", Me.FieldName)
                    End If

                End If

                ' Without a manager the editor is still assigned to Edit below; it is just not
                ' added to a repository.
                If Not Me.FilterBarManager Is Nothing Then
                    Me.FilterBarManager.RepositoryItems.Add(Me.inlineRepositoryItem)
                End If

                Me.Edit = Me.inlineRepositoryItem

                AddHandler Me.Edit.KeyPress, AddressOf Me.numberFilterKeyPress

                Me.Description = Me.FilterDescription
                Me.Caption = Me.FilterDescription

                Me.PaintStyle = BarItemPaintStyle.CaptionGlyph
                Me.Width = 112

                ' Obligatorio shows the caption in bold; otherwise it uses the same font without
                ' bold.
                If Me.Obligatorio Then
                    Me.ItemAppearance.SetFont(New Font("Tahoma", 10, FontStyle.Bold))
                Else
                    Me.ItemAppearance.SetFont(New Font("Tahoma", 10, FontStyle.Regular))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Inicializando configuración de control: {0}", ex.Message))
        End Try
    End Sub

    Public Sub PerformHelp()
        ' A set table and field name takes precedence over HelpId, even when HelpId is positive.
        If Not String.IsNullOrEmpty(Me.FieldTableName) AndAlso Not String.IsNullOrEmpty(Me.FieldName) Then

            ' Returns up to 1000 distinct non-null values, sorted, with the field selected twice
            ' as two columns, from the system connection.
            Dim filterSchemeDataTable As DataTable = SqlHelper.ExecuteDatatable(String.Format("Select DISTINCT TOP 1000 {0}, {0} FROM {1} WHERE {0} IS NOT NULL ORDER BY {0} ", Me.FieldName, Me.FieldTableName), [GLOBAL].CONFIG.SystemConnectionString)

            If Not filterSchemeDataTable Is Nothing AndAlso filterSchemeDataTable.Rows.Count > 0 Then
                Dim selectedRowData As DataRow
                ' The fallback is written back to the property, so later calls keep using
                ' FieldName as the description; Caption is not updated.
                If String.IsNullOrEmpty(Me.FilterDescription) Then
                    Me.FilterDescription = FieldName
                End If

                selectedRowData = Funciones.ayudaF4x_(filterSchemeDataTable, String.Empty, String.Format("Ayuda para: ""{0}""", Me.FilterDescription), Me.FieldName, Me.FilterDescription, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty, String.Empty)
                If Not selectedRowData Is Nothing Then
                    ' Reads the chosen row's FieldName column and trims it.
                    Me.EditValue = selectedRowData(Me.FieldName).ToString().Trim()
                End If
            End If

        ElseIf Me.HelpId > 0 Then
            Dim filterSchemeDataTable As CLS_TabEstInfo = New CLS_HELP().GetHelp(Me.HelpId)
            Dim additionalWhere As String = String.Empty

            If Not filterSchemeDataTable Is Nothing Then
                ' A positive FilterId turns the template filters into an extra WHERE string; when
                ' FiltroPadre is set, that filter's current value is passed to them as a
                ' one-element list.
                If filterSchemeDataTable.FilterId > 0 Then
                    Dim auxIT_TemplateFilters As CLS_TemplateFilters = New CLS_TemplateFilters(filterSchemeDataTable.FilterId)

                    If Not String.IsNullOrEmpty(Me.FiltroPadre) Then
                        Dim filtrosPadre As ArrayList = New ArrayList
                        filtrosPadre.Add(GetFilterActualValue(Me.FiltroPadre))
                        auxIT_TemplateFilters.FillFilter(filtrosPadre)
                    End If

                    additionalWhere = CLS_TemplateFilters.GenerateFilterString(auxIT_TemplateFilters.FilterCollection, True)
                    ' Reset once its filter has been turned into additionalWhere.
                    filterSchemeDataTable.FilterId = Nothing
                End If
            End If

            Dim entityHelp As CLS_PERFORMHELP = New CLS_PERFORMHELP(Nothing, filterSchemeDataTable, Me.AyudaMultiple, additionalWhere, Nothing)
            Dim selectedRegistry As DataRowView = entityHelp.SelectFromHelp(filterSchemeDataTable, String.Empty)

            If Not selectedRegistry Is Nothing Then
                ' Uses only the first column of the selected row.
                Me.EditValue = selectedRegistry(0).ToString()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the filter named FilterName, ignoring case, among the containing bar's item links and
    ''' returns the first match's value. Date filters are read from the date editor, others from the
    ''' general editor. A Container that is not a FilterBarXtraUserControl raises an exception,
    ''' which is shown in a message box.
    ''' </summary>
    Public Function GetFilterActualValue(ByVal FilterName As String) As Object
        Dim returnValue As Object = Nothing

        Try
            Dim myFilterBar As FilterBarXtraUserControl = CType(Container, FilterBarXtraUserControl)

            If Not String.IsNullOrEmpty(FilterName) Then
                For Each barComponent As FilterSelectionXtraUserControl In myFilterBar.FilterBar.ItemLinks
                    If String.Compare(barComponent.FilterName, FilterName, True) = 0 Then
                        Dim normalizedFieldType As String = barComponent.FieldType.Trim().ToUpper()

                        If normalizedFieldType = "FECHA" Then
                            returnValue = barComponent.FilterDateEdit.EditValue
                        Else
                            returnValue = barComponent.FilterEdit.EditValue
                        End If

                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Buscando valor en filtro padre: {0}", ex.Message))
        End Try

        ' Nothing when the name is empty, nothing matches, or an error occurred.
        Return returnValue
    End Function

End Class

#End Region
