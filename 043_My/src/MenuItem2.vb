' Holds one MENUS row in private fields and writes it back with hand-built SQL. InsertMenu adds a
' row and returns its new identity, UpdateMenu rewrites the row whose ID equals the item id, and
' DeleteCurrent passes that id to a CLS_MENU instance. Shared functions read MENUS into DataTables
' or single DataRows for lookups and tree building, all through SqlHelper with
' EstuderConnectionString. Errors are caught and shown in a message box, and the function then
' returns Nothing, an empty string or 0 instead of throwing.
Option Explicit On 

Imports System.Data
Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL.CONFIG
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer

Public Class MenuItem2

    ''' <summary>
    ''' The MENUS ID matched by UpdateMenu's WHERE clause and passed on by DeleteCurrent, so set it
    ''' before calling either.
    ''' </summary>
    Protected _itemId As Integer
    Private tstrIconImage As String
    Protected _url As String
    Protected _description As String
    Private tbolVisible As Boolean
    Private tbolEnabled As Boolean
    Private tintIdMenuPadre As Integer
    Private tintPosition As Integer
    ''' <summary>
    ''' Written to the MODULEID column, not to MENUID.
    ''' </summary>
    Protected _menuId As Integer
    ''' <summary>
    ''' Each instance creates its own CLS_MENU, which only DeleteMenu uses.
    ''' </summary>
    Dim Menu As New CLS_MENU
    Public Sub New()

    End Sub
    Public Sub New(ByVal IdMenu As Integer)

    End Sub


#Region "Properties"
    Public Function GetItemId() As Integer
        Return _itemId
    End Function

    Public Sub SetItemId(ByVal Value As Integer)
        _itemId = Value
    End Sub

    Public Function GetMenuId() As Integer
        Return _menuId
    End Function
    Public Sub SetMenuId(ByVal Value As Integer)
        _menuId = Value
    End Sub
    ''' <summary>
    ''' Accessors map onto columns unlike their names: title goes to DESCRIPTION, url to TITTLE,
    ''' description to HELPTEXT, IsActive to VISIBLE, IsVisible to ENABLED, SortOrder to
    ''' FATHERMENUID and Level to POSITION.
    ''' </summary>
    Public Function GetTitle() As String
        Return tstrIconImage
    End Function

    Public Sub SetTitle(ByVal Value As String)
        tstrIconImage = Value
    End Sub

    Public Function GetUrl() As String
        Return _url
    End Function

    Public Sub SetUrl(ByVal Value As String)
        _url = Value
    End Sub

    Public Function GetDescription() As String
        Return _description
    End Function

    Public Sub SetDescription(ByVal Value As String)
        _description = Value
    End Sub

    Public Function GetIsActive() As Boolean
        Return tbolVisible
    End Function

    Public Sub SetIsActive(ByVal Value As Boolean)
        tbolVisible = Value
    End Sub

    Public Function GetIsVisible() As Boolean
        Return tbolEnabled
    End Function

    Public Sub SetIsVisible(ByVal Value As Boolean)
        tbolEnabled = Value
    End Sub

    Public Function GetSortOrder() As Integer
        Return tintIdMenuPadre
    End Function

    Public Sub SetSortOrder(ByVal Value As Integer)
        tintIdMenuPadre = Value
    End Sub

    Public Function GetLevel() As Integer
        Return tintPosition
    End Function

    Public Sub SetLevel(ByVal Value As Integer)
        tintPosition = Value
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' Sends one batch, the insert and then a select of scope_identity cast to int, so the scalar
    ''' result is the ID generated by this insert; after an error the function returns 0.
    ''' </summary>
    Public Function InsertMenu() As Integer
        Try

            InsertMenu = SqlHelper.ExecuteScalar("INSERT INTO MENUS ([MODULEID],[DESCRIPTION],[TITTLE],[HELPTEXT],[VISIBLE],[ENABLED],[FATHERMENUID],[POSITION]) VALUES (" _
                                        & _menuId.ToString & ",'" _
                                        & Replace(tstrIconImage, "'", "''") & "','" _
                                        & Replace(_url, "'", "''") & "','" _
                                        & Replace(_description, "'", "''") & "'," _
                                        & IIf(tbolVisible, "1", "0") & "," _
                                        & IIf(tbolEnabled, "1", "0") & "," _
                                        & tintIdMenuPadre.ToString & "," _
                                        & tintPosition.ToString & ")" & "; select cast(scope_identity() as int)", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every column from the fields for the row whose ID equals _itemId, so an item id
    ''' never set stays 0 and targets ID 0; returns what ExecuteNonQuery reports, or 0 on error.
    ''' </summary>
    Public Function UpdateMenu() As Integer
        Try

            UpdateMenu = SqlHelper.ExecuteNonQuery("UPDATE MENUS SET [MODULEID]=" _
                                        & _menuId.ToString & ",[DESCRIPTION]='" _
                                        & Replace(tstrIconImage, "'", "''") & "',[TITTLE]='" _
                                        & Replace(_url, "'", "''") & "',[HELPTEXT]='" _
                                        & Replace(_description, "'", "''") & "',[VISIBLE]=" _
                                        & IIf(tbolVisible, "1", "0") & "," & "[ENABLED]=" _
                                        & IIf(tbolEnabled, "1", "0") & "," & "[FATHERMENUID]=" _
                                        & tintIdMenuPadre.ToString & "," & "[POSITION]=" _
                                        & tintPosition.ToString & " WHERE ID=" & _itemId & "", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try

    End Function

    Public Sub DeleteCurrent()
        DeleteMenu(_itemId)
    End Sub

    ''' <summary>
    ''' Deletion is delegated to the CLS_MENU instance; any exception it throws is shown and not
    ''' rethrown.
    ''' </summary>
    Overloads Sub DeleteMenu(ByVal IDMENU As Integer)
        Try

            Menu.Delete(IDMENU)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Rows whose fathermenuid equals the given parent, ordered by position; Nothing on error.
    ''' </summary>
    Overloads Shared Function LoadChildMenus(ByVal IDMENUPADRE As Integer) As DataTable
        LoadChildMenus = Nothing
        Try

            LoadChildMenus = SqlHelper.ExecuteDatatable("SELECT * FROM [MENUS] WHERE fathermenuid = " & IDMENUPADRE.ToString & " ORDER BY position ", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    Overloads Shared Function GetMenuRowByCode(ByVal IDUSUARIO As String) As DataRow
        GetMenuRowByCode = Nothing
        Try
            ' MENUID is compared as a quoted string literal here, with quotes doubled as in
            ' InsertMenu.
            Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM [MENUS] WHERE [MENUID] = '" & Replace(IDUSUARIO.ToString, "'", "''") & "'", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    ' Only the first match is returned; the result is Nothing when no row matches,
                    ' the table is missing or the query fails.
                    GetMenuRowByCode = dt.Rows(0)
                Else
                    GetMenuRowByCode = Nothing
                End If
            Else
                GetMenuRowByCode = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    Overloads Shared Function LoadAllMenus() As DataTable
        LoadAllMenus = Nothing
        Try

            LoadAllMenus = SqlHelper.ExecuteDatatable("SELECT * FROM [MENUS]", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the trimmed TITTLE of the first row whose MENUID equals id, or an empty string when
    ''' none matches or the query fails.
    ''' </summary>
    Shared Function GetMenuNameById(ByVal id As Integer) As String
        GetMenuNameById = String.Empty
        Try

            Dim dt As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM [MENUS] WHERE [MENUID] = " & id & "", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            If dt IsNot Nothing Then
                If dt.Rows.Count > 0 Then
                    GetMenuNameById = dt.Rows(0).Item("TITTLE").ToString.Trim
                Else
                    GetMenuNameById = String.Empty
                End If

            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    Overloads Shared Function LoadMenuTree(ByVal IDPERFIL As Integer, ByVal Asignado As Boolean) As DataTable
        LoadMenuTree = Nothing
        Try

            Dim selectStr As String = "SELECT [MENUS].* FROM [MENUS] "

            If Asignado Then
                ' With Asignado the join keeps only menus that have a profile relation; the
                ' condition appended next extends this ON clause to one profile.
                selectStr &= " INNER JOIN RELACIONMENUSPERFIL ON MENUS.MENUID = RELACIONMENUSPERFIL.MENUID"
            End If

            ' Ordering by fathermenuid, then POSITION, then MENUID groups siblings together in
            ' display order, with MENUID breaking ties between equal positions.
            selectStr &= " and RELACIONMENUSPERFIL.PROFILEID =" & IDPERFIL.ToString & " order by fathermenuid,[POSITION],[MENUID]  "

            LoadMenuTree = SqlHelper.ExecuteDatatable(selectStr, LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)


        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the codigo value of the first row whose IDModulo matches, and 0 when no row matches
    ''' or the query fails, because the Integer result is never assigned on the error path.
    ''' </summary>
    Shared Function GetMenuCountByParent(ByVal IDModule As Integer) As Integer
        Try
            Dim dtAux As DataTable = SqlHelper.ExecuteDatatable("SELECT * From MENUS Where IDModulo = " & IDModule.ToString, LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            If dtAux.Rows.Count > 0 Then
                GetMenuCountByParent = CType(dtAux.Rows(0)("codigo"), Integer)
            Else
                GetMenuCountByParent = 0
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Same ordering as LoadMenuTree but over every menu, with no profile filter.
    ''' </summary>
    Overloads Shared Function LoadMenuList() As DataTable
        LoadMenuList = Nothing
        Try
            Dim selectStr As String = "SELECT * FROM [MENUS] order by fathermenuid,[POSITION],[MENUID]"

            LoadMenuList = SqlHelper.ExecuteDatatable(selectStr, LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function

    Overloads Shared Function FindMenuByName(ByVal IDMENU As String) As DataRow
        FindMenuByName = Nothing
        Try
            ' The string argument is placed unquoted and compared to ID, so it must be numeric
            ' text; the first matching row or Nothing is returned.
            Dim DT As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM [MENUS] WHERE ID = " & IDMENU & "", LORVAVEX.EVRERA.GLOBAL.CONFIG.EstuderConnectionString)
            If DT IsNot Nothing Then
                If DT.Rows.Count > 0 Then
                    FindMenuByName = DT.Rows(0)
                Else
                    FindMenuByName = Nothing
                End If
            Else
                FindMenuByName = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Function
#End Region

End Class
