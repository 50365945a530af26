' Declares a routine for importing sales operations whose body only tests whether the global
' gSystemConfig is Nothing, takes no action on the result and discards any exception.
Namespace DataLayer.Interfaces


    Public Class CLS_AlmacenInterfaseDAO
        Inherits CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Funcion para importar operaciones (Ventas).
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ImportDocuments()

            Try
                If gSystemConfig Is Nothing Then
                End If

            Catch ex As Exception

            End Try

        End Sub

    End Class
End Namespace
