' Loads the menu rows of one menu system, keeps them in parallel arrays indexed by result row, and
' writes status changes, exports and audit rows back to the system database. The String
' constructor runs CargarMenu, which fills every array at the same index for each row and counts
' the rows whose ULTIMAMODIFICACION is 0, 1 or 2. The instance write methods key on
' lnIDPrimerSistema and lsSistema, so a load or the setters must run first. All queries use
' [GLOBAL].CONFIG.CONN_STRING_SIST, and errors appear in a message box and become -1 or Nothing.
Imports LORVAVEX.EVRERA.DataAccess.SqlHelper
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Xml.Serialization
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA

Public NotInheritable Class MenuProfile
    ''' <summary>
    ''' Holds one item per loaded row, carrying only that row's ID_MENIU_SISTEMA as MenuId. Element
    ''' i of every array below comes from the same result row i.
    ''' </summary>
    Private lsMenu() As OwnerDrawMenuItem
    ''' <summary>
    ''' Holds the number of rows loaded by CargarMenu, or -1 when the query returned Nothing or
    ''' raised an error.
    ''' </summary>
    Private lnNumRows As Integer
    Private lnPrimerCampo As Integer
    ''' <summary>
    ''' This id is the profile key that every instance query and audit row below filters or tags by.
    ''' </summary>
    Private lnIDPrimerSistema As Integer
    Private lsSistema As String
    Private lasMenuPosicion() As Integer
    Private lasRol() As Integer
    Private lasMenuIDMenu() As Integer
    Private lasLongDescriptions() As String
    ''' <summary>
    ''' Stores each row's ULTIMAMODIFICACION, with 0 for null. GetTypeLabel turns 0, 1 and 2 into
    ''' labels.
    ''' </summary>
    Private lasUltimaModificacion() As Integer
    Private lasFechaUltimaModificacion() As DateTime
    Private lasDescriptions() As String
    Private lasCodigo() As String
    ''' <summary>
    ''' These three counters tally the rows with type 0, 1 and 2. For example, types 0,1,1,2,5 give
    ''' 1, 2 and 1, and the row with 5 is counted in none.
    ''' </summary>
    Private lnNumMenusSistema As Integer
    Private lnNumMenusAplicacion As Integer
    Private lnNumMenusSuperiores As Integer

    ''' <summary>
    ''' Leaves every array Nothing and every counter 0. The setters must supply the profile id, the
    ''' name and the arrays before the instance query methods are used.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' CInt throws for text that is not a number, before any query runs.
    ''' </summary>
    Public Sub New(ByVal SistemaMenu As String)
        Call CargarMenu(CInt(SistemaMenu))
    End Sub

    Public Function GetProfileId() As Integer
        Return lnIDPrimerSistema
    End Function

    Public Sub SetProfileId(ByVal lnId As Integer)
        lnIDPrimerSistema = lnId
    End Sub

    Public Function GetProfileName() As String
        Return lsSistema
    End Function

    Public Sub SetProfileName(ByVal lnId As String)
        lsSistema = lnId
    End Sub

    Public Function GetRootMenuId() As Integer
        Return lnPrimerCampo
    End Function

    Public Sub SetRootMenuId(ByVal lnp As Integer)
        lnPrimerCampo = lnp
    End Sub

    Public Function GetMenuCount() As Integer
        Return lnNumRows
    End Function

    Public Sub SetMenuCount(ByVal lnc As Integer)
        lnNumRows = lnc
    End Sub

    Public Function GetMenus() As OwnerDrawMenuItem()
        Return lsMenu
    End Function

    Public Sub SetMenus(ByVal lnc As OwnerDrawMenuItem())
        lsMenu = lnc
    End Sub

    ''' <summary>
    ''' Returns the ROL value of each row.
    ''' </summary>
    Public Function GetFlags() As Integer()
        Return lasRol
    End Function

    Public Sub SetFlags(ByVal Value As Integer())
        lasRol = Value
    End Sub

    ''' <summary>
    ''' Returns the per-row values stored as lasMenuIDMenu.
    ''' </summary>
    Public Function GetSelected() As Integer()
        Return lasMenuIDMenu
    End Function

    Public Sub SetSelected(ByVal Value As Integer())
        lasMenuIDMenu = Value
    End Sub

    ''' <summary>
    ''' Returns the trimmed DESCRICION text of each row.
    ''' </summary>
    Public Function GetCodes() As String()
        Return lasLongDescriptions
    End Function

    Public Sub SetCodes(ByVal Value As String())
        lasLongDescriptions = Value
    End Sub

    ''' <summary>
    ''' Returns the trimmed DSCR_ING text of each row.
    ''' </summary>
    Public Function GetLabels() As String()
        Return lasDescriptions
    End Function

    Public Sub SetLabels(ByVal Value As String())
        lasDescriptions = Value
    End Sub

    Public Function GetTags() As String()
        Return lasCodigo
    End Function

    Public Sub SetTags(ByVal Value As String())
        lasCodigo = Value
    End Sub

    ''' <summary>
    ''' Returns the ULTIMAMODIFICACION value of each row.
    ''' </summary>
    Public Function GetTypes() As Integer()
        Return lasUltimaModificacion
    End Function

    Public Sub SetTypes(ByVal Value As Integer())
        lasUltimaModificacion = Value
    End Sub

    Public Function GetDates() As DateTime()
        Return lasFechaUltimaModificacion
    End Function

    Public Sub SetDates(ByVal Value As DateTime())
        lasFechaUltimaModificacion = Value
    End Sub

    Public Function GetZeroTypeCount() As Integer
        Return lnNumMenusSistema
    End Function

    Public Sub SetZeroTypeCount(ByVal Value As Integer)
        lnNumMenusSistema = Value
    End Sub

    Public Function GetOneTypeCount() As Integer
        Return lnNumMenusAplicacion
    End Function

    Public Sub SetOneTypeCount(ByVal Value As Integer)
        lnNumMenusAplicacion = Value
    End Sub

    Public Function GetTwoTypeCount() As Integer
        Return lnNumMenusSuperiores
    End Function

    Public Sub SetTwoTypeCount(ByVal Value As Integer)
        lnNumMenusSuperiores = Value
    End Sub

    Private Sub CargarMenu(SistemaMenu As Integer)
        ' Función que carga los datos acerca de los menús según el rol
        ReDim lsMenu(0)

        Dim lnCont As Integer
        Dim dt As System.Data.DataTable
        Dim lnUltimaModificacion As Integer
        Dim oMenu As OwnerDrawMenuItem

        Dim SQL As String = "SELECT MEN.ID_MENIU_SISTEMA, MEN.CODCIMEN, MEN.PUNTECON, MEN.DESCRICION,MEN.DSCR_ING,MEN.DSCR_FRA,MEN.DSCR_COR" &
                            ", MR.ROW_ID,MR.ID_MENIU_SISTEMA,MR.ROL,MR.POSICION, MEN.ULTIMAMODIFICACION, MEN.FECHAMODIFICACION" &
                            " FROM DIL.MENIU_SISTEMA MEN" &
                            " INNER JOIN DIL.MENIU_ROLS MR On MEN.ID_MENIU_SISTEMA=MR.ID_MENIU_SISTEMA" &
                                " WHERE MEN.ID_MENIU_SISTEMA=" & SistemaMenu & ResourceStrings.GetString(589870139)

        Try

            dt = ExecuteDatatable(SQL, [GLOBAL].CONFIG.CONN_STRING_SIST)

            ' A Nothing table is reported as -1 rows, so callers can tell it apart from a valid
            ' empty result, which gives 0.
            If dt Is Nothing Then
                lnNumRows = -1
                Exit Sub
            Else
                lnNumRows = dt.Rows.Count
            End If

            ' With no rows, lsSistema and lnIDPrimerSistema keep their earlier values and the
            ' other arrays stay Nothing.
            If lnNumRows = 0 Then Exit Sub

            lsSistema = CStr(dt.Rows(0)("CODCIMEN"))

            ' The requested id, not a column value, becomes the profile key for later writes.
            lnIDPrimerSistema = SistemaMenu

            ' The root menu id is 0 when the result has no NumMenusSistema column or the first row
            ' holds null there.
            SetRootMenuId(CInt(If(Not dt.Columns.Contains("NumMenusSistema") OrElse IsDBNull(dt.Rows(0)("NumMenusSistema")), 0, dt.Rows(0)("NumMenusSistema"))))

            For lnCont = 1 To lnNumRows

                ' Each array grows by one element per row, which keeps all arrays the same length
                ' as the rows read so far.
                ReDim Preserve lsMenu(lnCont - 1)
                ReDim Preserve lasRol(lnCont - 1)
                ReDim Preserve lasMenuIDMenu(lnCont - 1)
                ReDim Preserve lasLongDescriptions(lnCont - 1)
                ReDim Preserve lasUltimaModificacion(lnCont - 1)
                ReDim Preserve lasFechaUltimaModificacion(lnCont - 1)
                ReDim Preserve lasDescriptions(lnCont - 1)
                ReDim Preserve lasCodigo(lnCont - 1)

                oMenu = New OwnerDrawMenuItem(String.Empty)
                oMenu.GetOptionInfo().MenuId = dt.Rows(lnCont - 1)("ID_MENIU_SISTEMA")
                lsMenu(lnCont - 1) = oMenu
                lasLongDescriptions(lnCont - 1) = dt.Rows(lnCont - 1)("DESCRICION").ToString.Trim()
                lasDescriptions(lnCont - 1) = dt.Rows(lnCont - 1)("DSCR_ING").ToString.Trim()
                lasCodigo(lnCont - 1) = dt.Rows(lnCont - 1)(ResourceStrings.GetString(589870267)).ToString.Trim()
                lasRol(lnCont - 1) = IIf(IsDBNull(dt.Rows(lnCont - 1)("ROL")), 0, dt.Rows(lnCont - 1)("ROL"))
                lasMenuIDMenu(lnCont - 1) = If(lasLongDescriptions(lnCont - 1) = dt.Rows(lnCont - 1)("DESCRICION").ToString.Trim(), True, False)
                lnUltimaModificacion = CInt(IIf(IsDBNull(dt.Rows(lnCont - 1)("ULTIMAMODIFICACION")), 0, dt.Rows(lnCont - 1)("ULTIMAMODIFICACION")))
                lasUltimaModificacion(lnCont - 1) = lnUltimaModificacion
                ' A null FECHAMODIFICACION becomes the default DateTime, because CDate(Nothing)
                ' returns that value.
                lasFechaUltimaModificacion(lnCont - 1) = CDate(IIf(IsDBNull(dt.Rows(lnCont - 1)("FECHAMODIFICACION")), Nothing, dt.Rows(lnCont - 1)("FECHAMODIFICACION")))


                ' Values other than 0, 1 and 2 are stored in the array but not counted. The
                ' counters are never reset, so they assume a single load per instance.
                If lnUltimaModificacion = 0 Then
                    lnNumMenusSistema += 1
                End If


                If lnUltimaModificacion = 1 Then
                    lnNumMenusAplicacion += 1
                End If
                If lnUltimaModificacion = 2 Then
                    lnNumMenusSuperiores += 1
                End If
            Next
        Catch ex As Exception

            ' After an error, the arrays keep the rows filled before the failing row, but
            ' lnNumRows is -1.
            MessageBox.Show("Error conectando con la BBDD " & ex.Message)
            lnNumRows = -1
        End Try
    End Sub

    ''' <summary>
    ''' selec indexes the per-row type array. An index outside the loaded rows throws, because this
    ''' function catches nothing.
    ''' </summary>
    Public Function GetTypeLabel(selec As Integer) As String

        If lasUltimaModificacion(selec) = 0 Then
            Return "Instalación"
        ElseIf lasUltimaModificacion(selec) = 1 Then
            Return "Desarrollo"
        ElseIf lasUltimaModificacion(selec) = 2 Then
            Return ResourceStrings.GetString(589870920)
        Else
            Return ResourceStrings.GetString(589870930)
        End If
    End Function

    ''' <summary>
    ''' Sets the type of one menu row of this profile to 1 when nEstado is 0 and to 2 otherwise. It
    ''' reads back the row's date and description and writes an audit row.
    ''' </summary>
    Public Function ApplyStatus(ID As Integer, nEstado As Integer, lnPosicion As Integer, ByRef sEstado As String, ByRef dFechaMod As DateTime, nAccion As Integer) As Integer
        Dim dt As DataTable
        Dim SQL As String
        Dim sDescripcion As String = String.Empty
        ' The output date is reset first, so it stays DateTime.MinValue when the query returns no
        ' row.
        dFechaMod = DateTime.MinValue
        Dim nUltimaModificacion As Integer
        Dim lnResultado As Integer

        Try
            ' sEstado is set before the query runs, so the caller receives the label even when the
            ' query later fails.
            If nEstado = 0 Then
                nUltimaModificacion = 1
                sEstado = "Desarrollo"
            Else
                nUltimaModificacion = 2
                sEstado = ResourceStrings.GetString(589870920)
            End If

            ' Both statements filter by this profile id, the menu ID and the position. The first
            ' one embeds the new type value.
            SQL = ResourceStrings.GetString(589870952) & nUltimaModificacion & ResourceStrings.GetString(589871004) & lnIDPrimerSistema & ResourceStrings.GetString(589871054) & ID & ResourceStrings.GetString(589871066) & lnPosicion & ResourceStrings.GetString(589865374)
            SQL = SQL & ResourceStrings.GetString(589871075) & lnIDPrimerSistema & ResourceStrings.GetString(589871054) & ID & ResourceStrings.GetString(589871066) & lnPosicion & ResourceStrings.GetString(589865374)

            dt = ExecuteDatatable(SQL, [GLOBAL].CONFIG.CONN_STRING_SIST)
            ' With no returned row, the audit row gets an empty description.
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                dFechaMod = CDate(dt.Rows(0)("FECHAMODIFICACION"))
                sDescripcion = CStr(dt.Rows(0)("DESCRICION"))
            End If

            ' nAccion of 1 is audited as action 4, and any other value as action 3.
            Me.InsertAuditRecord(CInt(IIf(nAccion = 1, 4, 3)), ResourceStrings.GetString(589870652) & sDescripcion, ID, sDescripcion, lnPosicion, nEstado)

            ' lnResultado is never assigned, so success returns 0. An error returns -1.
            Return lnResultado
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589870661) & ex.Message)
            Return -1
        End Try
    End Function

    Public Function DeleteMenuEntry(ByVal ID As Integer) As Integer
        Try
            Dim SQL As String = String.Empty
            ' A negative ID builds no statement text.
            If ID >= 0 Then
                SQL = SQL & ResourceStrings.GetString(589870712) & ID & ResourceStrings.GetString(589870762) & lnIDPrimerSistema & ResourceStrings.GetString(589865374)
            End If

            ' Returns the affected row count, or -1 after showing the error.
            Return SqlHelper.ExecuteNonQuery(SQL, [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception

            MessageBox.Show(ResourceStrings.GetString(589870768) & ex.Message)
            Return -1
        End Try
    End Function

    Public Sub ClearStatus()
        Try
            ' Resets the type of every menu row of this profile to 0 and then runs a second
            ' statement for the same profile.
            SqlHelper.ExecuteNonQuery(ResourceStrings.GetString(589870952) & 0 & ResourceStrings.GetString(589871004) & lnIDPrimerSistema & ResourceStrings.GetString(589865374) & ResourceStrings.GetString(589870818) & lnIDPrimerSistema & ResourceStrings.GetString(589865374), [GLOBAL].CONFIG.CONN_STRING_SIST)
            ' This is audited as action 5 with menu id, position and status all 0.
            Me.InsertAuditRecord(5, ResourceStrings.GetString(589869344) & lsSistema, 0, String.Empty, 0, 0)
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589869382) & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one batch, a header with the profile name and the current user's initials plus one
    ''' statement per menu item, and runs it with a single call. It returns the count reported by
    ''' ExecuteNonQuery.
    ''' </summary>
    Public Function ExportUserMenus() As Integer
        Dim lnCont As Integer
        Dim qry As String
        Dim lnItemsEliminados As Integer

        Try
            qry = ResourceStrings.GetString(589869437) & lsSistema & "', '" & [GLOBAL].gUsuario.Iniciales & ResourceStrings.GetString(589869505)

            ' Positions are 1-based. For example, three items are written with positions 1, 2 and
            ' 3, each paired with the item's MenuId and LongDescription and the DSCR_ING label at
            ' the same index. lasDescriptions must be at least as long as lsMenu.
            For lnCont = 1 To lsMenu.Length
                qry = qry & ResourceStrings.GetString(589869538) & lsMenu(lnCont - 1).GetOptionInfo().MenuId & ResourceStrings.GetString(589866670) & Replace(lsMenu(lnCont - 1).GetOptionInfo().LongDescription, "'", "''") _
                            & ResourceStrings.GetString(589866799) & lnCont & ResourceStrings.GetString(589866670) & Replace(lasDescriptions(lnCont - 1), "'", "''") & ResourceStrings.GetString(589869150)
            Next

            lnItemsEliminados = SqlHelper.ExecuteNonQuery(qry, [GLOBAL].CONFIG.CONN_STRING_SIST)
            Return lnItemsEliminados
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589869140) & ex.Message & ResourceStrings.GetString(589869190) & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Works like ExportUserMenus, but the batch is keyed by the profile id instead of the user's
    ''' initials.
    ''' </summary>
    Public Function ExportProfileMenus() As Integer
        Dim lnCont As Integer
        Dim qry As String
        Dim lnItemsEliminados As Integer

        Try
            ' The header embeds the profile name and uses the profile id twice.
            qry = ResourceStrings.GetString(589869213) & lsSistema & ResourceStrings.GetString(589869261) & Me.GetProfileId() & ResourceStrings.GetString(589869283) & Me.GetProfileId() & ResourceStrings.GetString(589865374)

            For lnCont = 1 To lsMenu.Length
                qry = qry & ResourceStrings.GetString(589869843) & Me.GetProfileId() & ResourceStrings.GetString(589866790) & lsMenu(lnCont - 1).GetOptionInfo().MenuId & ResourceStrings.GetString(589866670) & Replace(lsMenu(lnCont - 1).GetOptionInfo().LongDescription, "'", "''") _
                            & ResourceStrings.GetString(589866799) & lnCont & ResourceStrings.GetString(589866670) & Replace(lasDescriptions(lnCont - 1), "'", "''") & ResourceStrings.GetString(589869150)
            Next

            lnItemsEliminados = SqlHelper.ExecuteNonQuery(qry, [GLOBAL].CONFIG.CONN_STRING_SIST)
            Return lnItemsEliminados
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589869940) & ex.Message & ResourceStrings.GetString(589869190) & ex.StackTrace)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Writes one audit row and returns the affected row count, or -1 after showing the error.
    ''' Within this class, ApplyStatus uses action codes 3 and 4 and ClearStatus uses 5.
    ''' </summary>
    Public Function InsertAuditRecord(nAccion As Integer, sTexto As String, MenID As Integer, longDesc As String, lnpos As Integer, nEstado As Integer) As Integer
        Try
            ' Values are appended in this order: profile id, profile name, menu id, long
            ' description, position, action, user initials, text, status. Single quotes in the
            ' text values are doubled.
            Return SqlHelper.ExecuteNonQuery(ResourceStrings.GetString(589869990) & lnIDPrimerSistema & ResourceStrings.GetString(589866670) & Replace(lsSistema, "'", "''") & ResourceStrings.GetString(589866799) & MenID & ResourceStrings.GetString(589866670) & Replace(longDesc, "'", "''") & ResourceStrings.GetString(589866799) & lnpos & ResourceStrings.GetString(589866790) & nAccion & ResourceStrings.GetString(589869641) & Replace([GLOBAL].gUsuario.Iniciales, "'", "''") & "', '" & Replace(sTexto, "'", "''") & ResourceStrings.GetString(589866799) & nEstado & ResourceStrings.GetString(589869654), [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589869677) & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Returns the rows stored for the current profile id, or Nothing after showing an error.
    ''' </summary>
    Public Function GetProfileRows() As DataTable
        Try
            Return ExecuteDatatable(ResourceStrings.GetString(589869701) & lnIDPrimerSistema & ResourceStrings.GetString(589869775), [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589869806) & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes sValor to the row with this profile id, menu id and position, and returns the
    ''' affected row count or -1.
    ''' </summary>
    Public Function UpdateMenuValue(sValor As String, MenID As Integer, lnpos As Integer) As Integer
        Try
            Return SqlHelper.ExecuteNonQuery(ResourceStrings.GetString(589860106) & Replace(sValor, "'", "''") & ResourceStrings.GetString(589860159) & lnIDPrimerSistema & ResourceStrings.GetString(589860164) & MenID & ResourceStrings.GetString(589871066) & lnpos & ResourceStrings.GetString(589865374), [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589860176) & ex.Message, "Error de conexión", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return -1
        End Try
    End Function

    Public Shared Function GetAllRecords() As DataTable
        Try
            Return ExecuteDatatable(ResourceStrings.GetString(589860234), [GLOBAL].CONFIG.CONN_STRING_SIST)
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589860303))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Queries by the named column and the quoted value, then renames the resulting table.
    ''' </summary>
    Public Shared Function LoadNamedTable(sCampo As String, sValor As String) As DataTable
        Try
            Dim dt As DataTable = ExecuteDatatable(ResourceStrings.GetString(589860347) & sCampo & ResourceStrings.GetString(589859875) & Replace(sValor, "'", "''") & ResourceStrings.GetString(589859916), [GLOBAL].CONFIG.CONN_STRING_SIST)
            ' If ExecuteDatatable returns Nothing, this assignment throws, so the error is shown
            ' and Nothing is returned.
            dt.TableName = ResourceStrings.GetString(589859922)
            Return dt
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589859937))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs one query per code and collects every row into a single table that uses the first
    ''' result's schema.
    ''' </summary>
    Public Shared Function MergeTables(asCodigos As String(), sValor As String) As DataTable
        Dim lnCont As Integer
        Dim lnFila As Integer
        Dim dtParcial As DataTable
        Dim dtTotal As DataTable = Nothing

        Try
            ' An empty code array skips the loop and returns Nothing.
            For lnCont = 1 To asCodigos.Length
                ' The 1-based index lnCont is embedded in each query along with the code and the
                ' value.
                dtParcial = ExecuteDatatable(ResourceStrings.GetString(589860014) & lnCont & ResourceStrings.GetString(589860000) & Replace(asCodigos(lnCont - 1), "'", "''") & ResourceStrings.GetString(589860068) & Replace(sValor, "'", "''") & ResourceStrings.GetString(589859916), [GLOBAL].CONFIG.CONN_STRING_SIST)
                If lnCont = 1 Then
                    ' Cloning copies only the schema, so the rows of the first result are imported
                    ' by the loop below like all the others.
                    dtTotal = dtParcial.Clone()
                End If

                ' ImportRow copies each row into dtTotal. For example, results of 2 and 3 rows
                ' give 5 rows in total.
                For lnFila = 1 To dtParcial.Rows.Count
                    dtTotal.ImportRow(dtParcial.Rows(lnFila - 1))
                Next
            Next

            Return dtTotal
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589860721))
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the main table under a fixed table name, or Nothing after showing an error.
    ''' </summary>
    Public Shared Function GetMainTable() As DataTable
        Try
            Dim dt As DataTable = ExecuteDatatable(ResourceStrings.GetString(589860793), [GLOBAL].CONFIG.CONN_STRING_SIST)
            dt.TableName = ResourceStrings.GetString(589860855)
            Return dt
        Catch ex As Exception
            MessageBox.Show(ResourceStrings.GetString(589860355))
            Return Nothing
        End Try
    End Function

End Class
