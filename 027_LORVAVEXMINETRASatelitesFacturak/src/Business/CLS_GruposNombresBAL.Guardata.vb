Namespace Business

    Partial Public Class CLS_GruposNombresBAL

        ''' <summary>Records the month and year of the group (Guardata's group creation window).</summary>
        Public Function GrabaMesAnioGrupo(ByVal IdGrupo As Integer, ByVal MesGrupo As Integer, ByVal AnioGrupo As Integer) As Boolean
            Return dq.GrabaMesAnioGrupo(IdGrupo, MesGrupo, AnioGrupo)
        End Function

    End Class

End Namespace
