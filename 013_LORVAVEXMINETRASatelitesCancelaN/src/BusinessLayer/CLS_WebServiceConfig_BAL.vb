Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.DataLayer
Imports LORVAVEX.MINETRA.Satelites.CancelaNET.EntityObjects

Namespace BusinessLayer

    ''' <summary>
    ''' The WebServiceConfig book: the address (URL) and namespace (XMLNS) of each web service the
    ''' cancellation calls, found by its key (Clave).
    ''' </summary>
    Public Class CLS_WebServiceConfig_BAL

        Public Property WebServiceConfigDAL As New CLS_WebServiceConfig_DAL

        Public Function GetBookStructure(ByVal AssemblyName As String) As CLS_BookStructure
            Return CLS_BookFields.GetBookStructure(AssemblyName, CLS_WebServiceConfig_DAL.BookName, "1.0.0.0",
                {CLS_WebServiceConfig_Info.FieldName.Clave, "TEXTO", "100"},
                {CLS_WebServiceConfig_Info.FieldName.URL, "TEXTO", "500"},
                {CLS_WebServiceConfig_Info.FieldName.XMLNS, "TEXTO", "500"})
        End Function

        Public Function GetEntityObject(ByVal Clave As String) As CLS_WebServiceConfig_Info
            Return WebServiceConfigDAL.GetEntityObject(Clave)
        End Function

        ''' <summary>Stores the settings: a new record when it has no Id yet.</summary>
        Public Function Save(ByVal EntityObject As CLS_WebServiceConfig_Info) As Integer
            If EntityObject IsNot Nothing AndAlso EntityObject.Id > 0 Then
                WebServiceConfigDAL.Update(EntityObject)
            ElseIf EntityObject IsNot Nothing Then
                EntityObject.Id = WebServiceConfigDAL.Insert(EntityObject)
            Else
                Return WebServiceConfigDAL.Insert(EntityObject)
            End If
            Return EntityObject.Id
        End Function

    End Class

End Namespace
