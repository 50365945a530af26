' Holds four string constants that name connection setting fields: server, database, user and
' password.
Imports System.Data.SqlClient

Namespace EntityObjects.Interfaces
    Public Class CLS_InterfazMsDynamicsGPInfo

#Region "Mapeo de los campos"

        Public Class FieldName
            ''' <summary>
            ''' Two values differ from their member names: ServidorSql maps to "Servidorsql" and
            ''' Usuario maps to "UsuarioSql".
            ''' </summary>
            Public Const ServidorSql As String = "Servidorsql"
            Public Const BasedeDatos As String = "BasedeDatos"
            Public Const Usuario As String = "UsuarioSql"
            Public Const Contrasea As String = "Contrasea"

        End Class

#End Region

    End Class

End Namespace
