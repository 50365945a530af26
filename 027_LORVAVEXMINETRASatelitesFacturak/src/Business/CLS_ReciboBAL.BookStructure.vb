' Assembles the book description for CLS_ReciboBAL. GetBookStructure pairs module metadata with an
' entry template whose fields come from the class's GetTemplateFieldCollection, and any failure
' surfaces as one exception formatted with g.M2092.
Imports System.Transactions
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Logging.ExceptionManagement
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.EVRERA.BusinessLayer


Namespace Business
    Partial Public Class CLS_ReciboBAL

        ''' <summary>
        ''' Returns a structure only when every step succeeds; the Nothing default is never handed
        ''' back, because each exception is rethrown with the original kept as inner exception.
        ''' </summary>
        Public Overridable Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
            Dim result As CLS_BookStructure = Nothing
            Try
                Dim xObjInfo As New CLS_BookInfo
                With xObjInfo
                    .Description = g.M703
                    .IsForModule = True
                    .Name = g.M704
                End With
                Dim xTemp As New CLS_Template
                With xTemp
                    .Description = g.M704
                    .Fields = GetTemplateFieldCollection()
                    .Version = g.M705
                End With
                ' g.M704 is used both as the book's Name and as the template's Description, so the
                ' two labels stay the same.
                result = New CLS_BookStructure(AssemblyName, xObjInfo, g.M195, xTemp)
            Catch ex As Exception
                Throw New Exception(String.Format(g.M2092, ex.Message), ex)
            End Try
            Return result
        End Function
    End Class
End Namespace
