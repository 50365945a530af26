' Business wrapper over the menu-option data object held in er, covering load, save, search and
' table listing of options. Save picks insert or update from the Id. GetMenuOption finds the
' single option linked to a menu Id through FindBy.
Namespace Estuder.BusinessLayer
Public Class CLS_MENU_FILE
    Private er As DataLayer.CLS_FILE01
    Private _ConnectionString As String
    Public Sub New()
        er = New CoreFoundation.Estuder.DataLayer.CLS_FILE01
    End Sub
    Public Sub New(ConnectionString As String)
        er = New CoreFoundation.Estuder.DataLayer.CLS_FILE01(ConnectionString)
    End Sub
    ''' <summary>
    ''' The getter returns the local field, which neither constructor fills, so it stays Nothing
    ''' until the setter runs. The setter also passes the value on to er.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return _ConnectionString
        End Get
        Set(value As String)
            _ConnectionString = value
            If Not Me.er Is Nothing Then
                er.ConnectionString = value
            End If
        End Set
    End Property
    Public Function GetEntityObject(Id As Integer, IncludeFile As Boolean) As EntityObjects.CLS_MenuOptionInfo
        Return er.GetEntityObject(Id, IncludeFile)
    End Function

    ''' <summary>
    ''' Id 0 inserts and any other Id updates. The Integer comes back as the data object returns it.
    ''' </summary>
    Public Function Save(ItemConfig As EntityObjects.CLS_MenuOptionInfo) As Integer
        If ItemConfig.Id = 0 Then
            Save = er.Insert(ItemConfig)
        Else
            Save = er.Update(ItemConfig)
        End If
    End Function

    Public Function FindBy(ItemConfig As EntityObjects.CLS_MenuOptionInfo, IncludeFile As Boolean) As List(Of EntityObjects.CLS_MenuOptionInfo)
        Return er.FindBy(ItemConfig, IncludeFile)
    End Function
    ''' <summary>
    ''' Only MenuId is set on the search object, and the first match is returned without file data.
    ''' With no match the inner exception is caught and wrapped, so the message reads "Error al leer
    ''' datos del menú. Error: No se pudo localizar la información."
    ''' </summary>
    Public Function GetMenuOption(MenuId As Integer) As EntityObjects.CLS_MenuOptionInfo
        Try
            Dim Search As New EntityObjects.CLS_MenuOptionInfo
            Search.MenuId = MenuId
            Dim ListOption As List(Of EntityObjects.CLS_MenuOptionInfo) = FindBy(Search, False)
            If Not ListOption Is Nothing Then
                If ListOption.Count > 0 Then
                    GetMenuOption = ListOption(0)
                    Exit Function
                End If
            End If
            Throw New Exception("No se pudo localizar la información.")
        Catch ex As Exception
            Dim Message As String = String.Format("Error al leer datos del menú. Error: {0}", ex.Message)
            Console.WriteLine(Message)
            Throw New Exception(Message)
        End Try
    End Function
    Public Function GetOptionTable() As DataTable
        Return er.GetOptionTable()
    End Function
    Public Function GetOptionTable(IncludeFileData As Boolean) As DataTable
        Return er.GetOptionTable(IncludeFileData)
    End Function

End Class
End Namespace
