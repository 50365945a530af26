' Wraps data-layer view records as business objects and runs searches over them. FindBy and
' SimpleHelp_FindBy each build a data-layer filter from the properties of the caller's template
' that differ from a newly constructed CLS_View. They pass that filter to the data layer and turn
' the returned records back into CLS_View objects. Full results go through the constructor and
' setProperties, which copy every column, while the help search fills only Id and Description. The
' remaining shared functions hand their calls straight to the data layer.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer

Namespace eBook.BusinessLayer
    Partial Public Class CLS_View
        Inherits CLS_Template
#Region " Variables locales "
        Public Property ConnectionString As String
#End Region
#Region " Métodos públicos "
        ''' <summary>
        ''' Builds the business object from one data-layer record; a Nothing record copies nothing.
        ''' </summary>
        Public Sub New(ByVal Template As DataLayer.CLS_VIEW)
            ' inicializar las propiedades del objeto 
            setProperties(Template)
        End Sub
        ''' <summary>
        ''' Busca los páginas del documento de acuerdo a los criterios especificados
        ''' </summary>
        Public Shared Function FindBy(ByVal Template As CLS_View) As List(Of CLS_View)
            Try
                If Template IsNot Nothing Then
                    ' Comparing against a new instance is how "not set" is detected: a property
                    ' left at its constructed value adds no criterion, so that value itself can
                    ' never be searched for.
                    Dim _default As New CLS_View()
                    Dim _fieldsFind As New DataLayer.CLS_VIEW()
                    With Template
                        If .BookId <> _default.BookId Then _fieldsFind.Cve_Bloq = .BookId
                        If .CommonTemplate <> _default.CommonTemplate Then _fieldsFind.Common_Template = .CommonTemplate
                        ' Description and Status are compared after trimming and upper-casing, so
                        ' a difference only in case or surrounding spaces adds no criterion; when
                        ' a criterion is added, the original untrimmed value is sent.
                        If .Description.Trim().ToUpper() <> _default.Description.Trim().ToUpper() Then _fieldsFind.Desc_Doc = .Description
                        If .Id <> _default.Id Then _fieldsFind.Cve_Doc = .Id
                        If .ParentTemplate <> _default.ParentTemplate Then _fieldsFind.PlantillaPadre = .ParentTemplate
                        If .PnlHeight <> _default.PnlHeight Then _fieldsFind.Alto_Pnlenc = .PnlHeight
                        ' CChar keeps only the first character, so a Status of "AB" is searched as
                        ' "A".
                        If .Status.Trim().ToUpper() <> _default.Status.Trim().ToUpper() Then _fieldsFind.Estatus = CChar(.Status)
                        ' The filter object both carries the criteria and runs the query on
                        ' itself.
                        Dim ArrCLS_Template() As DataLayer.CLS_VIEW = _fieldsFind.FindBy(_fieldsFind)
                        If ArrCLS_Template IsNot Nothing AndAlso ArrCLS_Template.Length > 0 Then
                            Dim ListView As New List(Of CLS_View)
                            ' The loop reuses the filter variable to hold each returned record,
                            ' and Nothing records are skipped.
                            For Each _fieldsFind In ArrCLS_Template
                                If _fieldsFind IsNot Nothing Then
                                    ListView.Add(New CLS_View(_fieldsFind))
                                End If
                            Next
                            ' A Nothing or zero-length result from the data layer falls through to
                            ' return Nothing rather than an empty list, as does a Nothing
                            ' template.
                            Return ListView
                        End If
                    End With
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en FindBy: {0}", ex.Message)
                Console.WriteLine(msg)
                ' Callers receive a new Exception that carries only the prefixed message text.
                Throw New Exception(msg)
            End Try

            Return Nothing
        End Function
        Public Shared Function SimpleHelp_FindBy(ByVal View As CLS_View) As CLS_View()
            Dim ArrView() As CLS_View = Nothing
            Try
                If View IsNot Nothing Then
                    ' buscar la información
                    Dim _default As New CLS_View()
                    Dim _fieldsFind As New DataLayer.CLS_VIEW()
                    If View.BookId <> _default.BookId Then _fieldsFind.Cve_Bloq = View.BookId
                    If View.CommonTemplate <> _default.CommonTemplate Then _fieldsFind.Common_Template = View.CommonTemplate
                    ' Unlike FindBy, these comparisons are exact and case-sensitive, and
                    ' LastPassword is also used as a criterion.
                    If View.Description <> _default.Description Then _fieldsFind.Desc_Doc = View.Description
                    If View.Id <> _default.Id Then _fieldsFind.Cve_Doc = View.Id
                    If View.LastPassword <> _default.LastPassword Then _fieldsFind.Ult_Pasw = View.LastPassword
                    If View.ParentTemplate <> _default.ParentTemplate Then _fieldsFind.PlantillaPadre = View.ParentTemplate
                    If View.PnlHeight <> _default.PnlHeight Then _fieldsFind.Alto_Pnlenc = View.PnlHeight
                    If View.Status <> _default.Status Then _fieldsFind.Estatus = CChar(View.Status)
                    Dim ArrCLS_Template() As DataLayer.CLS_VIEW = DataLayer.CLS_VIEW.SimpleHelp_FindBy(_fieldsFind)
                    If ArrCLS_Template IsNot Nothing Then
                        ' Starting from a zero-length array means a data-layer result made only of
                        ' Nothing entries gives an empty array rather than Nothing.
                        ReDim ArrView(-1)
                        For j As Integer = 0 To ArrCLS_Template.Length - 1
                            If Not ArrCLS_Template(j) Is Nothing Then
                                ' The array grows by one for each kept record, so three records
                                ' give lengths 1, 2 and 3 in turn, and each new element gets only
                                ' Id and Description.
                                ReDim Preserve ArrView(ArrView.Length)
                                ArrView(ArrView.Length - 1) = New CLS_View
                                With ArrView(ArrView.Length - 1)
                                    .Id = ArrCLS_Template(j).Cve_Doc
                                    .Description = ArrCLS_Template(j).Desc_Doc
                                End With
                            End If
                        Next
                    End If
                    Return ArrView
                End If
            Catch ex As Exception
                ' The error is written to the console and rethrown, so callers do not see the same
                ' value as for a Nothing view.
                Console.WriteLine("Metodo 'SimpleHelp_FindBy': " & ex.TargetSite.Name & ", Error: " & ex.Message)
                Throw
            End Try
            ' Reached only when View is Nothing, since the catch block rethrows.
            Return Nothing
        End Function
        Public Shared Function GetSimpleHelpTable() As DataTable
            Return DataLayer.CLS_VIEW.GetSimpleHelpTable()
        End Function
        Public Shared Function GetSimpleHelpTable(ByVal BookId As Integer) As DataTable
            Return DataLayer.CLS_VIEW.GetSimpleHelpTable(BookId)
        End Function
        ''' <summary>
        ''' This is an instance method, though it reads no field of the instance, and the view name
        ''' is resolved entirely by the data layer.
        ''' </summary>
        Public Function GetId(ByVal ViewName As String) As Integer
            Return DataLayer.CLS_VIEW.GetViewId(ViewName)
        End Function
        Public Shared Function GetSimpleHelpTableActualizarProyectobyBiblioteca() As DataTable
            Return DataLayer.CLS_VIEW.GetSimpleHelpTableActualizarProyectobyBiblioteca()
        End Function
#End Region
#Region " Métodos privados "
        ''' <summary>
        ''' Copies all ten columns, including LastModification and Version, which neither search
        ''' uses as a criterion.
        ''' </summary>
        Private Sub setProperties(ByVal Template As DataLayer.CLS_VIEW)
            Try
                If Template IsNot Nothing Then
                    With Template
                        Me.BookId = .Cve_Bloq
                        Me.CommonTemplate = .Common_Template
                        Me.Description = .Desc_Doc
                        Me.Id = .Cve_Doc
                        Me.LastModification = .Ult_Acc
                        Me.LastPassword = .Ult_Pasw
                        Me.ParentTemplate = .PlantillaPadre
                        Me.PnlHeight = .Alto_Pnlenc
                        Me.Status = .Estatus
                        Me.Version = .Version
                    End With
                End If
            Catch ex As Exception
                Dim msg = String.Format("Error en setProperties: {0}", ex.Message)
                Console.WriteLine(msg)
                Throw New Exception(msg)
            End Try
        End Sub
#End Region
    End Class
End Namespace
