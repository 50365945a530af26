' Holds one project's migration state as plain properties: its indexes, id and name, progress,
' current step and process type, status, and a normal and an error message.
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes.Funciones
Namespace Controls
Public Class ProcessStatus
    Public Property Index As Integer
    Public Property ProjectIndex As Integer
    Public Property ProjectId As Integer
    Public Property ProjectName As String
    Public Property Progress As Decimal
    ''' <summary>
    ''' Both enum types are nested in MigrateProjectsXtraUserControl.
    ''' </summary>
    Public Property StepProcess As MigrateProjectsXtraUserControl.StepProcess
    Public Property TypeProcess As MigrateProjectsXtraUserControl.TypeProcess
    Public Property Status As StatusProcess
    Public Property Message As String
    Public Property MessageError As String
End Class

End Namespace
