' Business-layer access to a ribbon configuration stored as a tree of pages, groups and items. The
' tree is linked by ParentId and scoped by ProgramCode. Most methods hand straight off to one
' shared data-layer object; the rest combine its lookups and inserts. The usual build path is
' RibbonAddPage, whose page id feeds RibbonAddGroup, whose group id feeds RibbonAddItems. Each of
' these finds an existing row before inserting, so running them again does not duplicate rows.
' Data-layer exceptions caught here are rethrown as a new Exception whose message starts with a
' label.
Namespace Estuder.BusinessLayer

    Public Class CLS_RibbonConfiguration

#Region " Fields "

        ''' <summary>
        ''' Created together with this object and used by every method, so all database work for one
        ''' instance goes through this single data-layer object.
        ''' </summary>
        Private m_CLS_RibbonConfiguration As DataLayer.CLS_RibbonConfiguration = New DataLayer.CLS_RibbonConfiguration

#End Region

#Region " Methods "

#Region " Get "

        Public Function GetSimpleTable() As DataTable
            Return m_CLS_RibbonConfiguration.GetSimpleTable
        End Function

        Public Function GetUnassignedOptionMenu() As DataTable

            Return m_CLS_RibbonConfiguration.GetUnassignedOptionMenu
        End Function

        Public Function GetOptionMenu() As DataTable

            Return m_CLS_RibbonConfiguration.GetOptionMenu
        End Function

        ''' <summary>
        ''' The check is by page name only; ProgramCode is not passed.
        ''' </summary>
        Public Function PageAlreadyExists(ByVal PageName As String) As Boolean
            Return m_CLS_RibbonConfiguration.PageAlreadyExists(PageName)
        End Function

        ''' <summary>
        ''' Searches Menu by its second column for OptionName and returns the first column of the
        ''' first matching row. It returns 0 when Menu is Nothing, has no rows or has no match, so
        ''' callers treat 0 as "not found".
        ''' </summary>
        Public Function GetMenuOptionId(ByVal OptionName As String, ByVal Menu As DataTable) As Integer
            Dim nRes As Integer

            If Menu IsNot Nothing AndAlso Menu.Rows.Count > 0 Then
                ' Single quotes are doubled for the DataTable filter syntax, e.g. O'Brien becomes
                ' [Name] = 'O''Brien', so names with apostrophes neither break nor widen the
                ' filter.
                Dim expression As String = String.Format("[{0}] = '{1}'", Menu.Columns(1).ColumnName, Replace(OptionName, "'", "''"))

                Dim datarows() As DataRow = Menu.Select(expression, String.Empty, DataViewRowState.CurrentRows)
                If datarows IsNot Nothing Then
                    If datarows.Length > 0 Then
                        ' If several rows share the name, only the first one is used. The first
                        ' column is converted implicitly to Integer.
                        nRes = datarows(0).Item(0)
                    End If
                End If

            End If

            Return nRes
        End Function

        ''' <summary>
        ''' Creates a page, a group with the same name under it, and one item per known option under
        ''' that group. It returns False only for a Nothing or empty list, and True otherwise, even
        ''' when the page already existed and nothing was written.
        ''' </summary>
        Public Function CreateRibbonPageOptions(ByVal PageName As String, ByVal OptionNames As List(Of String), ByVal ProgramCode As String) As Boolean
            Dim bRes As Boolean
            Dim idParent As Integer
            Dim Order As Integer = 0
            Dim idOption As Integer
            Dim data As DataTable

            If OptionNames IsNot Nothing AndAlso OptionNames.Count > 0 Then
                If Not PageAlreadyExists(PageName) Then

                    ' idParent first holds the new page id and is then overwritten with the group
                    ' id, so the items below hang from the group, not the page.
                    idParent = InsertParent(New EntityObjects.CLS_RibbonConfigurationInfo With {.Descripcion = PageName, .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Pagina, .ParentId = 0, .ProgramCode = ProgramCode})
                    idParent = InsertParent(New EntityObjects.CLS_RibbonConfigurationInfo With {.Descripcion = PageName, .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Grupo, .ParentId = idParent, .ProgramCode = ProgramCode})

                    ' The menu is loaded once and reused for every name lookup in the loop.
                    data = GetOptionMenu()

                    For Each OptionName In OptionNames
                        idOption = GetMenuOptionId(OptionName, data)

                        ' Unknown names (id 0) are skipped and take no order slot, e.g.
                        ' ["A","X","B"] with X unknown gives A order 0 and B order 1.
                        If idOption > 0 Then
                            InsertChild(New EntityObjects.CLS_RibbonConfigurationInfo With {.Descripcion = OptionName, .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Elemento, .MenuOptionId = idOption, .Order = Order, .ParentId = idParent, .ProgramCode = ProgramCode})
                            Order += 1
                        End If
                    Next
                End If
                bRes = True
            End If

            Return bRes
        End Function

        Public Function InsertChild(ByVal RibbonConfigurationInfo As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            Return m_CLS_RibbonConfiguration.InsertChild(RibbonConfigurationInfo)
        End Function

        Public Function InsertParent(ByVal RibbonConfigurationInfo As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            Return m_CLS_RibbonConfiguration.InsertParent(RibbonConfigurationInfo)
        End Function

        ''' <summary>
        ''' No return type is declared, so the data-layer result is returned as Object.
        ''' </summary>
        Public Function GetPageConfiguration(ByVal PageName As String, Optional ByVal ProgramCode As String = Nothing)
            Return m_CLS_RibbonConfiguration.GetPageConfiguration(PageName, ProgramCode)
        End Function

        ''' <summary>
        ''' Find-or-create for a top-level page: the key is ProgramCode, page type, name and
        ''' ParentId 0. Repeated calls with the same arguments return the same id.
        ''' </summary>
        Public Function RibbonAddPage(ByVal PageName As String, ByVal ProgramCode As String) As Integer
            Dim res As EntityObjects.CLS_RibbonConfigurationInfo = New EntityObjects.CLS_RibbonConfigurationInfo

            With res
                .Descripcion = PageName
                .ParentId = 0
                .Order = 0
                .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Pagina
                .ProgramCode = ProgramCode

                .Id = m_CLS_RibbonConfiguration.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId)

                ' An id of zero or less from the lookup means no matching row, so a new page is
                ' inserted and its returned id kept.
                If .Id <= 0 Then
                    .Id = InsertParent(res)
                End If

            End With

            Return res.Id
        End Function

        ''' <summary>
        ''' Find-or-create for a group under PageId. When the group already exists, its stored
        ''' "Orden" field is compared with Order and rewritten only if they differ. Calling again
        ''' with a new Order therefore moves the group instead of adding another.
        ''' </summary>
        Public Function RibbonAddGroup(ByVal PageId As Integer, ByVal Order As Integer, ByVal GroupName As String, ByVal ProgramCode As String) As Integer
            Dim res As EntityObjects.CLS_RibbonConfigurationInfo = New EntityObjects.CLS_RibbonConfigurationInfo

            With res
                .Descripcion = GroupName
                .ParentId = PageId
                .Order = Order
                .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Grupo
                .ProgramCode = ProgramCode

                .Id = m_CLS_RibbonConfiguration.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId)

                If .Id <= 0 Then
                    .Id = InsertParent(res)
                Else
                    Dim orden_actual As Integer = m_CLS_RibbonConfiguration.RibbonGetFieldValue(.Id, "Orden")
                    If Not .Order = orden_actual Then
                        m_CLS_RibbonConfiguration.RibbonUpdateOrder(.Id, .Order)
                    End If
                End If

            End With

            Return res.Id
        End Function

        ''' <summary>
        ''' Adds or reorders one item per name in MenuOptions under GroupId. Order is the position
        ''' in the list, starting at 0. Unlike CreateRibbonPageOptions, every entry is written
        ''' whatever MenuOptionId the lookup returns.
        ''' </summary>
        Public Sub RibbonAddItems(ByVal GroupId As Integer, ByVal MenuOptions As List(Of String), ByVal ProgramCode As String)
            Dim res As EntityObjects.CLS_RibbonConfigurationInfo
            Dim OptionId As Integer
            Dim i As Integer = 0

            For Each MenuOption In MenuOptions
                res = New EntityObjects.CLS_RibbonConfigurationInfo

                With res
                    ' The menu option id comes from the data-layer overload that takes the name
                    ' and ProgramCode, not from the cached table used by GetMenuOptionId.
                    .MenuOptionId = m_CLS_RibbonConfiguration.GetOptionMenu(MenuOption, ProgramCode)
                    .Descripcion = MenuOption
                    .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Elemento
                    .Order = i
                    .ParentId = GroupId
                    .ProgramCode = ProgramCode

                    .Id = m_CLS_RibbonConfiguration.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId)

                    If .Id <= 0 Then
                        .Id = InsertChild(res)
                    Else
                        ' For existing items, only the order is synchronised; other fields are
                        ' left as stored.
                        Dim orden_actual As Integer = m_CLS_RibbonConfiguration.RibbonGetFieldValue(.Id, "Orden")
                        If Not .Order = orden_actual Then
                            m_CLS_RibbonConfiguration.RibbonUpdateOrder(.Id, .Order)
                        End If
                    End If

                End With

                ' The counter rises for every entry, so the third name always gets Order 2 whether
                ' it was inserted or already present.
                i += 1
            Next


        End Sub

        Public Sub RibbonRemoveEmptyGroups(ByVal PageId As Integer)
            m_CLS_RibbonConfiguration.RibbonRemoveEmptyGroups(PageId)
        End Sub

        Public Sub RibbonRemoveMissingItems(ByVal GroupId As Integer, ByVal CurrentOptionsList As List(Of String))
            m_CLS_RibbonConfiguration.RibbonRemoveMissingItems(GroupId, CurrentOptionsList)
        End Sub

        Public Sub RibbonFixGroupProgramCode(ByVal PageId As Integer, ByVal ProgramCode As String)
            m_CLS_RibbonConfiguration.RibbonFixGroupProgramCode(PageId, ProgramCode)
        End Sub

        ''' <summary>
        ''' Looks up the named group under PageId for ProgramCode and does nothing if it is not
        ''' found. For a found group, it passes Nothing as the current option list to
        ''' RibbonRemoveMissingItems, then writes the fixed Order value 9999.
        ''' </summary>
        Public Sub RibbonCleanObsoleteGroup(ByVal PageId As Integer, ByVal GroupName As String, ByVal ProgramCode As String)
            Dim res As EntityObjects.CLS_RibbonConfigurationInfo = New EntityObjects.CLS_RibbonConfigurationInfo

            With res
                .Descripcion = GroupName
                .ItemType = EntityObjects.CLS_RibbonConfigurationInfo.TipoElemento.Grupo
                .ParentId = PageId
                .Order = 9999
                .ProgramCode = ProgramCode

                .Id = m_CLS_RibbonConfiguration.RibbonGetElementId(.ProgramCode, .ItemType, .Descripcion, .ParentId)

            End With

            If res.Id > 0 Then
                RibbonRemoveMissingItems(res.Id, Nothing)

                m_CLS_RibbonConfiguration.RibbonUpdateOrder(res.Id, res.Order)
            End If
        End Sub

        ''' <summary>
        ''' Returns the data-layer entity unchanged; failures are rethrown with a
        ''' "RibbonGetElementById" prefix on the message.
        ''' </summary>
        Public Function RibbonGetElementById(ByVal Id As Integer) As EntityObjects.CLS_RibbonConfigurationInfo
            Dim res As EntityObjects.CLS_RibbonConfigurationInfo

            Try
                Dim e As EntityObjects.CLS_RibbonConfigurationInfo = m_CLS_RibbonConfiguration.RibbonGetElementById(Id)
                res = e
            Catch ex As Exception
                Throw New Exception(String.Format("RibbonGetElementById {0}", ex.Message))
            End Try
            Return res

        End Function

        ''' <summary>
        ''' Only ProgramCode, ItemType, Descripcion and ParentId form the lookup key; the argument's
        ''' own Id is neither read nor updated.
        ''' </summary>
        Public Function RibbonGetElementId(ByVal RibbonConfigurationInfo As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            Dim nRes As Integer
            Dim e As EntityObjects.CLS_RibbonConfigurationInfo

            Try
                e = RibbonConfigurationInfo

                nRes = m_CLS_RibbonConfiguration.RibbonGetElementId(e.ProgramCode, e.ItemType, e.Descripcion, e.ParentId)

            Catch ex As Exception
                Throw New Exception(String.Format("RibbonGetElementId {0}", ex.Message))
            End Try
            Return nRes
        End Function

        Public Function FindProgramCodeItem(ByVal ItemId As Integer) As String
            Dim strRes As String

            Try
                Dim strProgramCode As String = m_CLS_RibbonConfiguration.FindProgramCodeItem(ItemId)
                strRes = strProgramCode
            Catch ex As Exception
                Throw New Exception(String.Format("FindProgramCodeItem {0}", ex.Message))
            End Try

            Return strRes
        End Function

        ''' <summary>
        ''' Updates when Id is positive, otherwise inserts, and returns the data layer's result for
        ''' whichever call ran. A Nothing argument skips both and returns 0.
        ''' </summary>
        Public Function SaveParents(ByVal RibbonConfigurationInfo As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            Dim nRec As Integer

            Try
                If RibbonConfigurationInfo IsNot Nothing Then

                    If RibbonConfigurationInfo.Id > 0 Then
                        Dim actualizados As Integer = m_CLS_RibbonConfiguration.UpdateParent(RibbonConfigurationInfo)
                        nRec = actualizados
                    Else
                        Dim insertados As Integer = m_CLS_RibbonConfiguration.InsertParent(RibbonConfigurationInfo)
                        nRec = insertados
                    End If

                End If
            Catch ex As Exception
                Throw New Exception(String.Format("SaveChild {0}", ex.Message))
            End Try

            Return nRec
        End Function

        ''' <summary>
        ''' Same update-or-insert choice as SaveParents, but for items, and without a Nothing check:
        ''' a Nothing argument fails inside the Try and is rethrown with the "SaveChild" prefix.
        ''' </summary>
        Public Function SaveChild(ByVal RibbonConfigurationInfo As EntityObjects.CLS_RibbonConfigurationInfo) As Integer
            Dim id As Integer

            Try
                If RibbonConfigurationInfo.Id > 0 Then
                    Dim actualizados As Integer = m_CLS_RibbonConfiguration.UpdateChild(RibbonConfigurationInfo)
                    id = actualizados
                Else
                    Dim insertados As Integer = InsertChild(RibbonConfigurationInfo)
                    id = insertados
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("SaveChild {0}", ex.Message))
            End Try

            Return id
        End Function

#End Region

#Region "Remove"
        ''' <summary>
        ''' A Nothing or empty list skips the data-layer call entirely.
        ''' </summary>
        Public Sub RibbonRemoveItems(ByVal ListItems As List(Of Integer))
            Try

                If ListItems IsNot Nothing AndAlso ListItems.Count > 0 Then
                    m_CLS_RibbonConfiguration.RibbonRemoveItems(ListItems)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("RibbonRemoveItems {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Same as the overload above, with the removal also given a program code.
        ''' </summary>
        Public Sub RibbonRemoveItems(ByVal PrograCode As String, ByVal ListItems As List(Of Integer))
            Try
                If ListItems IsNot Nothing AndAlso ListItems.Count > 0 Then
                    m_CLS_RibbonConfiguration.RibbonRemoveItems(PrograCode, ListItems)
                End If
            Catch ex As Exception
                Throw New Exception(String.Format("RibbonRemoveItems {0}", ex.Message))
            End Try
        End Sub

        ''' <summary>
        ''' Takes no page, group or program code; the data layer decides the whole scope of the
        ''' cleanup.
        ''' </summary>
        Public Sub RibbonRemoveEmtyPagesAndGroups()
            Try
                m_CLS_RibbonConfiguration.RibbonRemoveEmtyPagesAndGroups()
            Catch ex As Exception
                Throw New Exception(String.Format("RibbonRemoveEmtyPagesAndGroups {0}", ex.Message))
            End Try
        End Sub

#End Region

#End Region


    End Class

End Namespace
