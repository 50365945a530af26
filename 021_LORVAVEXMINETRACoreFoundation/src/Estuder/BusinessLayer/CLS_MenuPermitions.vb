' Passes menu permission reads and writes straight through to one data-layer object of the same
' name, with no checks or changes of its own. Permissions are saved and read at three levels,
' keyed by user initials, by position code or by group code, and one query takes all three keys at
' once. The connection string is held only on that data object, so it has to be set before any
' other call reaches the database.
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.DataLayer
Namespace Estuder.BusinessLayer
Public Class CLS_MenuPermitions
    ''' <summary>
    ''' Created along with this object and never replaced, so every method below shares its
    ''' connection setting.
    ''' </summary>
    Private mOBJMenuPermitions As New DataLayer.CLS_MenuPermitions
    Public Property ConnectionString() As String
        Get
            Return mOBJMenuPermitions.ConnectionString
        End Get
        Set(ByVal value As String)
            mOBJMenuPermitions.ConnectionString = value
        End Set
    End Property
   

    Public Function SaveMenuPermition(ByVal Initials As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
        Return mOBJMenuPermitions.SaveMenuPermition(Initials, ItemId, Permition)
    End Function
    Public Function SavePositionMenuPermition(ByVal PositionCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
        Return mOBJMenuPermitions.SavePositionMenuPermition(PositionCode, ItemId, Permition)
    End Function
    Public Function SaveGroupMenuPermition(ByVal GroupCode As String, ByVal ItemId As Integer, ByVal Permition As Boolean) As Boolean
        Return mOBJMenuPermitions.SaveGroupMenuPermition(GroupCode, ItemId, Permition)
    End Function
    Public Function GetMenuPermitionsByUser(ByVal Initials As String) As DataTable
        Return mOBJMenuPermitions.GetMenuPermitionsByUser(Initials)
    End Function
    Public Function GetMenuPermitionByPositionCode(ByVal PositionCode As String) As DataTable
        Return mOBJMenuPermitions.GetMenuPermitionByPositionCode(PositionCode)
    End Function
    Public Function GetMenuPermitionByGroupCode(ByVal GroupCode As String) As DataTable
        Return mOBJMenuPermitions.GetMenuPermitionByGroupCode(GroupCode)
    End Function
    ''' <summary>
    ''' Each of the three keys is handed on unchanged; any combining of user, position and group
    ''' permissions happens in the data layer, not here.
    ''' </summary>
    Public Function GetAllUserPermitions(ByVal Initials As String, ByVal PositionCode As String, ByVal GroupCode As String) As DataTable
        Return mOBJMenuPermitions.GetAllUserPermitions(Initials, PositionCode, GroupCode)
    End Function
    Public Function ActivateMenuForUser(ByVal Initials As String) As Boolean
        Return mOBJMenuPermitions.ActivateMenuForUser(Initials)
    End Function
End Class
End Namespace
