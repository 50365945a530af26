' Reads and saves per-user project permissions, keyed by a string of initials, through a
' data-layer object that holds the connection string. Permissions come back as a Hashtable indexed
' by project, and UserHasPermitionToProject decides access from that table.
Namespace ABCP.BusinessLayer
    Public Class CLS_ProjectPermit
        Private objDAC As New DataLayer.CLS_ProjectPermit
        Property ConnectionString As String
            Get
                Return objDAC.ConnectionString
            End Get
            Set(value As String)
                objDAC.ConnectionString = value
            End Set
        End Property
        Public Function GetProjectPermitions(Iniciales As String) As Hashtable
            Return objDAC.GetProjectPermitions(Iniciales)
        End Function
        Public Function SaveProjectPermitions(Iniciales As String, ProjectPermitions As Hashtable) As Boolean
            Return objDAC.SaveProjectPermitions(Iniciales, ProjectPermitions)
        End Function

        Public Function GetProjectPermitionsDbMinetra(Iniciales As String) As List(Of (ProjectKey As String, Selected As Boolean, ProjectId As Integer))
            Return objDAC.GetProjectPermitionsDbMinetra(Iniciales)
        End Function
        ''' <summary>
        ''' Access defaults to True: blank initials, a project Id of zero or less, and a missing or
        ''' empty table all allow it. Only a non-empty table whose value for this project Id is
        ''' False denies it; for example, with {5: False}, project 5 returns False.
        ''' </summary>
        Public Function UserHasPermitionToProject(Iniciales As String, ProjectId As Integer) As Boolean
            If Not String.IsNullOrEmpty(Iniciales) AndAlso ProjectId > 0 Then
                Dim projectPermitions = GetProjectPermitions(Iniciales)
                If Not projectPermitions Is Nothing AndAlso projectPermitions.Keys.Count > 0 Then
                    ' Si existe el proyecto como llave, verificar si el valor tambien es cierto, en caso contrario indica que el usuario no tiene permiso.
                    If Not projectPermitions(ProjectId) Then Return False
                End If
            End If
            Return True
        End Function
    End Class
End Namespace
