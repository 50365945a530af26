' Business layer for help books. CLS_HELP wraps a data-layer object of the same name, checks its
' inputs and forwards each call to it. When the help record or its TableName or Field1 is missing,
' it returns Nothing, 0 or an exception instead of calling the data layer. Saving picks insert or
' update by Id. Logical deletion first checks the template fields that point at the help and, for
' a help tied to a multiple book, deletes that book and re-marks the book's template. Filtered
' lookups merge the caller's filter with a stored template filter before querying.
Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Summary description for CLS_HELP
    ''' </summary>
    Public Class CLS_HELP

#Region "Atributos"

        ''' <summary>
        ''' Data-layer counterpart created once per instance in the constructor; every public method
        ''' and the ConnectionString property go through it, so one CLS_HELP always works with one
        ''' data-layer object.
        ''' </summary>
        Private ft As LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP

#End Region

#Region "Constructores"
        Public Sub New()
            Me.ft = New LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.CLS_HELP
        End Sub
#End Region

#Region "Propiedades"
        ''' <summary>
        ''' Nothing is stored here: reading and writing go straight to the data-layer object, so the
        ''' value seen is whatever that object holds.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return Me.ft.ConnectionString
            End Get
            Set(ByVal value As String)
                Me.ft.ConnectionString = value
            End Set
        End Property
#End Region


#Region "Public Methods"
        ''' <summary>
        ''' An Id of 0 marks a record not yet stored and goes to Insert; any other Id, negative ones
        ''' included, goes to Update. The integer returned is whatever the data layer returns, and a
        ''' Nothing record throws instead.
        ''' </summary>
        Public Function Save(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) As Integer
            If HelpInfo IsNot Nothing Then
                If HelpInfo.Id = 0 Then
                    Return Me.ft.Insert(HelpInfo)
                Else
                    Return Me.ft.Update(HelpInfo)
                End If
            Else
                Throw New Exception("Cannot save NothingObjects")
            End If
        End Function


        ''' <summary>
        ''' Borrado logico del libro (help)
        ''' </summary>
        Public Function DeleteLogic(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) As Integer

            Try
                If HelpInfo IsNot Nothing Then
                    'Checa que el template no este ocupado
                    If Not chkHelpRelation(HelpInfo.Id) Then

                        ' Only a help linked to a multiple book touches other objects; with
                        ' MultipleBookId of 0 or less just the help itself is deleted.
                        If HelpInfo.MultipleBookId > 0 Then
                            Dim objBook As New CLS_Book
                            ' The book is read before it is deleted, so its TemplateId is still
                            ' available for the template update below.
                            Dim objMultipleInfo As EntityObjects.CLS_BookInfo = objBook.GetBook(HelpInfo.MultipleBookId)
                            objBook.DeleteLogic(HelpInfo.MultipleBookId)

                            ' The template the deleted book used is loaded and saved with status
                            ' "E".
                            Dim objTemp As New BusinessLayer.CLS_Template(objMultipleInfo.TemplateId)
                            objTemp.Status = "E"
                            objTemp.Save()
                        End If

                        Return Me.ft.DeleteLogic(HelpInfo.Id)
                    End If
                End If
            Catch ex As Exception
                ' Any failure, including the exception chkHelpRelation throws for a blocking
                ' template, is written to the console and rethrown as a new exception with the
                ' same message behind a prefix.
                Console.WriteLine("An ocurred Exception: " & ex.Message)
                Throw New Exception("An ocurred Exception: " & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Loads the template fields whose HelpId equals helpId. It throws if any of them is a book
        ''' field on a template whose status is "D" (compared case-insensitively). The message names
        ''' the field and the template, so the user knows what to delete first.
        ''' </summary>
        Private Function chkHelpRelation(ByVal helpId As Integer) As Boolean
            Dim fields As New CLS_Template_Fields
            fields.HelpId = helpId

            Dim data As CLS_Template_Field_Collection
            data = CLS_Template_Fields.FindBy(fields)

            If data IsNot Nothing Then
                If data.Count > 0 Then
                    ' The filter object is reused as the loop variable, since after FindBy it is
                    ' no longer needed.
                    For Each fields In data
                        If Not fields Is Nothing Then
                            ' Type is compared trimmed and uppercased, so " libro " and
                            ' "LibroMultiple" both match.
                            If fields.FieldType.Trim.ToUpper = "LIBRO" OrElse fields.FieldType.Trim.ToUpper = "LIBROMULTIPLE" Then
                                ' Each matching field loads its own template, one load per
                                ' book-type field.
                                Dim template As New BusinessLayer.CLS_Template(fields.TemplateId)
                                If String.Compare(template.Status, "D", True) = 0 Then
                                    Throw New Exception("Borre Primero " & fields.Description & " en " & template.Description)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Function


        Public Function GetHelp(ByVal HelpId As Integer) As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo
            Dim BookInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = Nothing
            ' Ids of zero or less return Nothing without reaching the data layer.
            If HelpId > 0 Then
                BookInfo = Me.ft.GetHelp(HelpId)
            End If
            Return BookInfo
        End Function

        Public Function GetHelpId(ByVal HelpName As String) As Integer
            Dim helpId As Integer = 0
            ' An empty name returns 0 without a lookup, and because VB string comparison treats
            ' Nothing as equal to String.Empty, a Nothing name also returns 0.
            If HelpName <> String.Empty Then
                helpId = Me.ft.GetHelpId(HelpName)
            End If
            Return helpId
        End Function

        ''' <summary>
        ''' Needs a non-null record with both Field1 and TableName set. It first resolves the book
        ''' whose name matches TableName and refreshes it if that book is a workspace. Only then are
        ''' the record and sOption passed to the data layer.
        ''' </summary>
        Public Function ChkifExistsinHelp(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo, ByVal sOption As String) As Boolean
            If HelpInfo IsNot Nothing Then
                With HelpInfo
                    If Not String.IsNullOrEmpty(HelpInfo.Field1) Then
                        If Not String.IsNullOrEmpty(HelpInfo.TableName) Then
                            If Not String.IsNullOrEmpty(.TableName) Then
                                'Restablecemos los libros de trabajo para permitir la consulta.
                                Dim objBook As New CLS_Book
                                Dim objBookInfo As CoreFoundation.eBook.EntityObjects.CLS_BookInfo
                                ' GetBookId turns the table name into a book id that GetBook then
                                ' loads; a Nothing result skips the refresh.
                                objBookInfo = objBook.GetBook(objBook.GetBookId(.TableName))
                                If Not objBookInfo Is Nothing Then
                                    If objBookInfo.IsWorkSpace Then
                                        Dim objWorkSpaceManager As New CLS_WORKSPACE(objBookInfo.Id)
                                        objWorkSpaceManager.refresh()
                                    End If
                                End If
                            End If

                            Return Me.ft.ChkifExistsinHelp(HelpInfo, sOption)
                        End If
                    End If
                End With
            End If
        End Function

        ''' <summary>
        ''' Builds the final filter, then queries; returns Nothing when the record is Nothing or
        ''' lacks TableName or Field1.
        ''' </summary>
        Public Function GetHelpTable(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo, ByVal sFilter As String) As DataTable
            Dim dtReturn As DataTable = Nothing
            Dim objTemplateFilter As InternalBooks.CLS_TemplateFilters
            Dim sFilterTemp As String
            Try

                If HelpInfo IsNot Nothing Then
                    Dim info As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo = HelpInfo
                    ' A FilterId above 0 means a stored template filter applies; otherwise the
                    ' caller's sFilter is passed on unchanged, even if it is Nothing.
                    If HelpInfo.FilterId > 0 Then
                        objTemplateFilter = New InternalBooks.CLS_TemplateFilters(HelpInfo.FilterId)
                        If (sFilter Is Nothing) Then
                            sFilter = String.Empty
                        End If
                        'Apply the environment variables if necessary
                        If objTemplateFilter.HasEnvironmentVariables() Then
                            objTemplateFilter.ApplyEnvironmentVariables()
                        End If

                        'If a modified query is being kept, the filter is ignored.
                        If objTemplateFilter.ModifiedQuery Then
                            sFilter = objTemplateFilter.FilterSelection
                            'If the filter has no questions, it will be added.
                        ElseIf Not objTemplateFilter.HasQuestions() Then
                            ' Example: sFilter "A=1" with FilterSelection "B=2" gives "A=1 AND
                            ' B=2"; an empty sFilter gives just "B=2".
                            If sFilter <> String.Empty Then
                                sFilter = sFilter & " AND " & objTemplateFilter.FilterSelection
                            Else
                                sFilter = sFilter + objTemplateFilter.FilterSelection
                            End If
                        End If
                    End If

                    If Not String.IsNullOrEmpty(info.TableName) AndAlso Not String.IsNullOrEmpty(info.Field1) Then
                        dtReturn = Me.ft.GetHelpTable(HelpInfo, sFilter)
                    Else
                        info = Nothing
                    End If
                End If
            Catch ex As Exception
                ' The rethrown exception carries a Spanish message that embeds the original one.
                sFilterTemp = String.Format("Ha ocurrido una excepcion al obtener los datos de ayuda, {0}", ex.Message)
                Console.WriteLine(sFilterTemp)
                Throw New Exception(sFilterTemp)
            End Try
            Return dtReturn
        End Function

        ''' <summary>
        ''' Uses the same TableName and Field1 precondition as GetHelpTable, but sFilter goes to the
        ''' data layer as given, without merging any template filter.
        ''' </summary>
        Public Function GetHelpTableLength(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo, ByVal sFilter As String) As Integer
            If HelpInfo IsNot Nothing Then
                With HelpInfo
                    If Not String.IsNullOrEmpty(.TableName) AndAlso Not String.IsNullOrEmpty(.Field1) Then
                        Return Me.ft.GetHelpTableLength(HelpInfo, sFilter)
                    End If
                End With
            End If
        End Function

        ''' <summary>
        ''' Returns Nothing unless both TableName and Field1 are set.
        ''' </summary>
        Public Function getHelpTableSchema(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) As DataTable
            Dim dtReturn As DataTable = Nothing
            If HelpInfo IsNot Nothing Then
                With HelpInfo
                    If Not String.IsNullOrEmpty(.TableName) AndAlso Not String.IsNullOrEmpty(.Field1) Then
                        dtReturn = Me.ft.GetHelpTableSchema(HelpInfo)
                    End If
                End With
            End If
            Return dtReturn
        End Function

        ''' <summary>
        ''' Only Nothing is checked here; unlike the other table methods, TableName and Field1 are
        ''' not required.
        ''' </summary>
        Public Function GetTop10HelpTable(ByVal HelpInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.CLS_TabEstInfo) As DataTable
            Dim dtResult As DataTable
            dtResult = Nothing

            If HelpInfo IsNot Nothing Then
                dtResult = Me.ft.GetTop10HelpTable(HelpInfo)
            End If

            Return (dtResult)
        End Function

        Public Function GetBookRelations() As DataTable
            Return (Me.ft.GetBookRelations())
        End Function

        ''' <summary>
        ''' Same pass-through as the overload above, narrowed to one master book id.
        ''' </summary>
        Public Function GetBookRelations(ByVal MasterBookId As Integer) As DataTable
            Return (Me.ft.GetBookRelations(MasterBookId))
        End Function


        Public Function FindBy(ByVal Help As EntityObjects.CLS_TabEstInfo) As List(Of EntityObjects.CLS_TabEstInfo)
            Return Me.ft.FindBy(Help)
        End Function

        ''' <summary>
        ''' Obtiene los datos de la description y el id de los libros de ayuda
        ''' </summary>
        Public Function GetSimpleHelpTable() As DataTable
            Return (Me.ft.GetSimpleHelpTable())
        End Function

#End Region


    End Class
End Namespace
