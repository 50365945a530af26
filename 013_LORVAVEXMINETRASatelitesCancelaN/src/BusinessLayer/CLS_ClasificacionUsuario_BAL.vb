Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' The ClasificacionUsuario book: a classification (Clave, Clasificacion) with its users in
    ''' the detail rows (Usuario_).
    ''' </summary>
    Public Class CLS_ClasificacionUsuario_BAL

        Public Const BookName As String = "ClasificacionUsuario"

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return CLS_BookFields.GetBookStructure(AssemblyName, BookName, "1.0.0.0",
                {CLS_ClasificacionUsuario_Info.FieldName.Clave, "TEXTO", "50"},
                {CLS_ClasificacionUsuario_Info.FieldName.Clasificacion, "TEXTO", "200"},
                {CLS_ClasificacionUsuario_Info.FieldName.Details.Usuario_, "TEXTO", "50", "D"})
        End Function

    End Class

End Namespace
