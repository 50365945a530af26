' Business operations for menu items sit over a menu data object held in er. Items and their
' executable options are created, saved, deleted, looked up and listed through it. Creation paths
' resolve the option type name to a type record before handing the menu and option pair to the
' data layer. GetMenuForUser joins the full menu table with the user's permission rows, filtering
' row by row through ValidateAccess. Most failures are rethrown as a new Exception that carries
' only the original message.
Imports System.Windows.Forms

Namespace Estuder.BusinessLayer
Public Class CLS_MENU
    ''' <summary>
    ''' Created by both constructors, so members that call through it assume it is set.
    ''' </summary>
    Private er As DataLayer.CLS_NIVMEN00
    Public Sub New()
        er = New CoreFoundation.Estuder.DataLayer.CLS_NIVMEN00
    End Sub
    Public Sub New(ConnectionString As String)
        er = New CoreFoundation.Estuder.DataLayer.CLS_NIVMEN00(ConnectionString)
    End Sub
    ''' <summary>
    ''' Reads and writes go straight to the data object. No copy is kept here, so GetMenuForUser
    ''' passes this value on to the permission lookup.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return er.ConnectionString
        End Get
        Set(value As String)
            If er Is Nothing Then

            Else
                er.ConnectionString = value
            End If
        End Set
    End Property
    Public Function GetEntityObject(Id As Integer) As EntityObjects.CLS_MenuInfo
        Return er.GetEntityObject(Id)
    End Function
    ''' <summary>
    ''' Overload on the entity rather than the Id; the Integer it returns comes unchanged from the
    ''' data object.
    ''' </summary>
    Public Function GetEntityObject(MenuInfo As EntityObjects.CLS_MenuInfo) As Integer
        Return er.GetEntityObject(MenuInfo)
    End Function


    Public Function GetMenu() As DataTable
        Return er.GetSimpleMenuTable()
    End Function
    ''' <summary>The menu item of a row of the menu table (GetMenu, GetMenuForUser).</summary>
    Public Function GetMenuInfo(Row As DataRow) As EntityObjects.CLS_MenuInfo
        Return Common.DataLayer.ToEntity(Of EntityObjects.CLS_MenuInfo)(Row)
    End Function

    ''' <summary>
    ''' Returns True whenever er.Delete returns without throwing, so failures reach the caller only
    ''' as exceptions.
    ''' </summary>
    Public Function Delete(Id As Integer) As Boolean
        er.Delete(Id)
        Return True
    End Function
    Public Function CreateMenuItem(MenuConfig As EntityObjects.CLS_MenuInfo, OptionConfig As EntityObjects.CLS_MenuOptionInfo) As Integer
        Return er.CreateMenuItem(MenuConfig, OptionConfig)
    End Function
    ''' <summary>
    ''' Builds a menu entry with no option attached, so it is stored inactive (IsActive False),
    ''' under SystemId 1. Any error is rethrown with a Spanish prefix, and only the original message
    ''' text survives.
    ''' </summary>
    Public Function CreateMenuItem(ParentId As Integer, Caption As String, Description As String, ProgramCode As String) As Integer
        Try
            Dim Menu As New EntityObjects.CLS_MenuInfo
            Menu.IsActive = False
            Menu.ParentId = ParentId
            Menu.OptionName = Caption
            Menu.Description = Description
            Menu.SystemId = 1
            Menu.ProgramCode = ProgramCode
            CreateMenuItem = CreateMenuItem(Menu, Nothing)
        Catch ex As Exception
            Dim Message As String = String.Format("Error al crear el menú. Error: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    ''' <summary>
    ''' Looks up OptionType by name and uses the first match's Id as the option's ItemType. The
    ''' early exits return False, which becomes 0 as the Integer result.
    ''' </summary>
    Public Function CreateMenuOption(ParentId As Integer, Caption As String, Description As String, OptionType As String, OptionId As Integer, Icon() As Byte, UrlDocumentation As String, ProgramCode As String) As Integer
        If String.IsNullOrEmpty(OptionType) Then Return False

        Dim TypeOption As New EntityObjects.CLS_OptionTypeInfo
        TypeOption.OptionType = OptionType
        Dim bs As New BusinessLayer.CLS_OptionType
        Dim ListOption As List(Of EntityObjects.CLS_OptionTypeInfo) = bs.FindBy(TypeOption)

        If ListOption Is Nothing Then Return False
        If ListOption.Count < 1 Then Return False

        Dim Menu As New EntityObjects.CLS_MenuInfo
        Menu.IsActive = True
        Menu.ParentId = ParentId
        Menu.OptionName = Caption
        Menu.Description = Description
        Menu.SystemId = 1
        Menu.ProgramCode = ProgramCode

        Dim File As New EntityObjects.CLS_MenuOptionInfo
        File.FileFullPath = String.Empty
        ' Trimmed and upper-cased before matching, so " formulario " counts as FORMULARIO. With
        ' OptionId 42 it gives "_ID=42"; any other type gives "Instruction=42".
        Select Case OptionType.Trim.ToUpper
            Case "FORMULARIO", "CONTROL DE USUARIO", "CONSULTA DE INFORMACIÓN"
                File.Parameters = String.Format("_ID={0}", OptionId)
            Case Else
                File.Parameters = String.Format("Instruction={0}", OptionId)
        End Select

        ' When several option types share the name, only the first one found is used.
        File.ItemType = ListOption.Item(0).Id
        File.LongDescription = OptionId
        File.ShortDescription = Caption
        File.ProgramCode = ProgramCode
        File.Icon = Icon
        File.UrlDocumentation = UrlDocumentation

        CreateMenuOption = CreateMenuItem(Menu, File)
    End Function
    ''' <summary>
    ''' The caller supplies the assembly path and parameter string as given, instead of deriving
    ''' them from an OptionId. If OptionType is empty or matches nothing, no branch assigns a
    ''' result, so the function returns the Integer default 0.
    ''' </summary>
    Public Function CreateMenuOption(ParentId As Integer, Caption As String, Description As String, OptionType As String, AssemblyPath As String, Parameters As String, Icon() As Byte, UrlDocumentacion As String, ProgramCode As String) As Integer
        Try
            Dim ListOption As List(Of EntityObjects.CLS_OptionTypeInfo)
            If Not String.IsNullOrEmpty(OptionType) Then
                Dim TypeOption As New EntityObjects.CLS_OptionTypeInfo
                TypeOption.OptionType = OptionType
                Dim bs As New BusinessLayer.CLS_OptionType
                ListOption = bs.FindBy(TypeOption)
                If ListOption IsNot Nothing Then
                    If ListOption.Count > 0 Then
                        Dim Menu As New EntityObjects.CLS_MenuInfo
                        Menu.IsActive = True
                        Menu.ParentId = ParentId
                        Menu.OptionName = Caption
                        Menu.Description = Description
                        Menu.SystemId = 1
                        Menu.ProgramCode = ProgramCode

                        Dim File As New EntityObjects.CLS_MenuOptionInfo
                        File.FileFullPath = AssemblyPath
                        File.Parameters = Parameters

                        File.ItemType = ListOption.Item(0).Id
                        File.ProgramCode = ProgramCode
                        File.Icon = Icon
                        File.UrlDocumentation = UrlDocumentacion

                        CreateMenuOption = CreateMenuItem(Menu, File)
                        Return CreateMenuOption
                    End If
                End If
            End If
        Catch ex As Exception
            Dim Message As String = String.Format("Error al crear el menú. Error: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    ''' <summary>
    ''' Id 0 means a new item, so the menu and its option are created together. Otherwise the menu
    ''' is updated, and the option is updated only if it already has an Id above 0. The menu Id is
    ''' returned either way.
    ''' </summary>
    Public Function Save(MenuInfo As EntityObjects.CLS_MenuInfo, OptionInfo As EntityObjects.CLS_MenuOptionInfo) As Integer
        If MenuInfo.Id = 0 Then
            Save = er.CreateMenuItem(MenuInfo, OptionInfo)
        Else
            Dim os As New DataLayer.CLS_FILE01()
            Dim id As Integer = er.Update(MenuInfo)
            If Not OptionInfo Is Nothing Then
                If OptionInfo.Id > 0 Then
                    os.Update(OptionInfo)
                End If
            End If
            Save = MenuInfo.Id
        End If
    End Function
    ''' <summary>
    ''' Same as Save except for existing menus. Here the option is first tied to the menu through
    ''' MenuId, then updated when its Id is above 0 or created when it is not.
    ''' </summary>
    Public Function SaveItem(MenuInfo As EntityObjects.CLS_MenuInfo, OptionInfo As EntityObjects.CLS_MenuOptionInfo) As Integer
        If MenuInfo.Id = 0 Then
            SaveItem = er.CreateMenuItem(MenuInfo, OptionInfo)
        Else
            Dim os As New DataLayer.CLS_FILE01()
            Dim id As Integer = er.Update(MenuInfo)
            If Not OptionInfo Is Nothing Then
                OptionInfo.MenuId = MenuInfo.Id
                If OptionInfo.Id > 0 Then
                    os.Update(OptionInfo)
                Else
                    os.CreateMenuOption(OptionInfo)
                End If
            End If
            SaveItem = MenuInfo.Id
        End If
    End Function
    Public Function GetMenuForUser(Usuario As PROCNASA.Classes.CLS_USUARIO) As DataTable
        Return GetMenuForUser(Usuario.Iniciales, Usuario.PositionCode, Usuario.GroupCode)
    End Function
    ''' <summary>
    ''' The permission table is read with this instance's ConnectionString. Clone copies only the
    ''' menu table's columns, and ImportRow copies over each permitted row. Allowed rows keep their
    ''' original order; a non-integer Id fails the cast and is rethrown with the Spanish message.
    ''' </summary>
    Public Function GetMenuForUser(Initials As String, PositionCode As String, GroupCode As String) As DataTable
        Try
            Dim Rights As DataTable = (New BusinessLayer.CLS_MenuPermitions With {.ConnectionString = ConnectionString}).GetAllUserPermitions(Initials, PositionCode, GroupCode)
            Dim MenuTable As DataTable = GetMenu()
            Dim NewTable As DataTable = MenuTable.Clone

            For Each Rw As DataRow In MenuTable.Rows
                If ValidateAccess(CType(Rw("Id"), Integer), Rights) Then
                    NewTable.ImportRow(Rw)
                End If
            Next
            Return NewTable
        Catch ex As Exception
            Dim Message As String = String.Format("Error al leer permisos de usuario para formar el menú. Error: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    ''' <summary>
    ''' Checked in this order: any 'Concedido' row grants access, then any 'Sin definir' row grants
    ''' it, and only after those does a 'Negado' row deny it. So a grant beats a denial for the same
    ''' item. With no matching row, or after the error box is shown, the function ends without a
    ''' Return and gives False.
    ''' </summary>
    Private Function ValidateAccess(NivMen00Id As Integer, Rights As DataTable) As Boolean
        Try
            ' The Id is written into a DataTable.Select filter, so the Rights table must have
            ' NivMen00Id and MenuPermitionType columns.
            Dim SelectCondition As String = String.Format("NivMen00Id={0} and MenuPermitionType='Concedido'", NivMen00Id)
            Dim Rows() As DataRow = Rights.Select(SelectCondition, String.Empty, DataViewRowState.CurrentRows)

            If Not Rows Is Nothing Then
                If Rows.Length > 0 Then
                    Return True
                End If
            End If

            SelectCondition = String.Format("NivMen00Id={0} and MenuPermitionType='Sin definir'", NivMen00Id)
            Rows = Rights.Select(SelectCondition, String.Empty, DataViewRowState.CurrentRows)

            If Not Rows Is Nothing Then
                If Rows.Length > 0 Then
                    Return True
                End If
            End If

            SelectCondition = String.Format("NivMen00Id={0} and MenuPermitionType='Negado'", NivMen00Id)
            Rows = Rights.Select(SelectCondition, String.Empty, DataViewRowState.CurrentRows)

            If Not Rows Is Nothing Then
                If Rows.Length > 0 Then
                    Return False
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("Error: {0}", ex.Message))
        End Try
    End Function
    Public Function GetTreeMenuTable() As DataTable
        Return er.GetTreeMenuTable()
    End Function
    Public Function DeleteSatelliteMenu(ProgramCode As String) As Boolean
        Return er.DeleteSatelliteMenu(ProgramCode)
    End Function

    Public Function FindBy(Menu As EntityObjects.CLS_MenuInfo) As List(Of EntityObjects.CLS_MenuInfo)
        Return er.FindBy(Menu)
    End Function
    ''' <summary>
    ''' Key and value are equal for each of the three parameter names. "Instruction" and "_ID" are
    ''' the prefixes CreateMenuOption writes into option parameters.
    ''' </summary>
    Public Function GetParameterOptions() As Hashtable
        Dim Parameters As New Hashtable
        Parameters.Add("Code", "Code")
        Parameters.Add("Instruction", "Instruction")
        Parameters.Add("_ID", "_ID")
        Return Parameters
    End Function
    Public Function GetIdNIVMEN00(OptionTypeId) As Integer
        Return er.GetIdNIVMEN00(OptionTypeId)
    End Function
    ''' <summary>
    ''' Any data-layer error is rethrown with only its message under a Spanish prefix. The same
    ''' applies to ExistProgramCode and both RemoveMissingItem overloads below.
    ''' </summary>
    Public Function FindProgramCodeItem(ItemId As Integer) As String
        Try
            Return er.FindProgramCodeItem(ItemId)
        Catch ex As Exception
            Throw New Exception(String.Format("Error. No se pudo leer el código del programa. Error:{0}", ex.Message))
        End Try
    End Function

    Public Function ExistProgramCode(ProgramCode As String) As Integer
        Try
            Return er.ExistProgramCode(ProgramCode)
        Catch ex As Exception
            Throw New Exception(String.Format("Error. No se pudo validar la existencia del código del programa en el menú. Error:{0}", ex.Message))
        End Try
    End Function
    Public Sub RemoveMissingItem(ListMenu As List(Of Integer))
        Try
            er.RemoveMissingItem(ListMenu)
        Catch ex As Exception
            Throw New Exception(String.Format("Error en la carga de código de programa de la Key enviada por el servidor. Error:{0}", ex.Message))
        End Try
    End Sub
    ''' <summary>
    ''' Same as the overload above, but also passes a program code to the data object.
    ''' </summary>
    Public Sub RemoveMissingItem(PogramCode As String, ListMenu As List(Of Integer))
        Try
            er.RemoveMissingItem(PogramCode, ListMenu)
        Catch ex As Exception
            Throw New Exception(String.Format("Error en la carga de código de programa de la Key enviada por el servidor. Error:{0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
