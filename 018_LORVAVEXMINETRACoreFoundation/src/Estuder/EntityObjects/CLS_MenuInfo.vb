' Describes one menu option: its code, name, description, active flag and program code, with
' ParentId holding another item's Id. FieldName maps stored fields such as "IdPadre00" to these
' properties. IsShortcut, Permit and SystemId have no field constant.
Namespace Estuder.EntityObjects
Public Class CLS_MenuInfo

    Public Sub New()
    End Sub

    Public Class FieldName
        Public Const Id As String = "Id"
        ''' <summary>
        ''' Every stored field name here ends in "00".
        ''' </summary>
        Public Const ParentId As String = "IdPadre00"
        Public Const Code As String = "Claves00"
        Public Const OptionName As String = "Opcion00"
        Public Const OptionDescription As String = "Descri00"
        Public Const IsActive As String = "Activa00"
        Public Const ProgramCode As String = "ProgramCode00"
        Public Const UniqueName As String = "UniqueName00"
    End Class

    Public Property Id As Integer
    Public Property ParentId As Integer
    Public Property Code As String = String.Empty
    Public Property OptionName As String = String.Empty
    Public Property Description As String = String.Empty
    ''' <summary>
    ''' IsActive and IsShortcut start False, and Permit and SystemId start at 0.
    ''' </summary>
    Public Property IsActive As Boolean
    Public Property IsShortcut As Boolean
    Public Property Permit As Integer

    Public Property SystemId As Integer
    ''' <summary>
    ''' ProgramCode has no initializer, so it starts as Nothing, while the other strings start as
    ''' String.Empty.
    ''' </summary>
    Public Property ProgramCode As String
    ''' <summary>The name by which a program that installs its menu finds the item again.</summary>
    Public Property UniqueName As String = String.Empty
End Class
End Namespace
