Namespace BusinessLayer

    ''' <summary>
    ''' Business side of the Digital_Documentos book; the setup calls it to install the SQL function
    ''' that the document queries compare control numbers with.
    ''' </summary>
    Public Class CLS_DigitalDocumentsBAL

        Public Function CreatefGetNumericValueString() As Integer
            Return New DataLayer.CLS_DigitalDocumentsDAL().CreatefGetNumericValueString()
        End Function

    End Class

End Namespace
