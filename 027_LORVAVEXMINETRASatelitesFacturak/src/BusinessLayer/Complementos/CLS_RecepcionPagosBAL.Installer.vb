Imports LORVAVEX.MINETRA.Satelites.Facturak

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

        ''' <summary>
        ''' The print format the payments' reception wizard prints with: the print template of that
        ''' description, stored once when it is missing; its id.
        ''' </summary>
        Public Function GetOrCreateDefaultFormatPrint() As Integer
            Const Descripcion As String = "Recepción de pagos"
            Dim Templates As New CLS_PrintTemplateBAL
            Dim Found As List(Of CLS_PrintTemplateInfo) = Templates.FindBy(New CLS_PrintTemplateInfo With {.Descripcion = Descripcion})
            If Found IsNot Nothing AndAlso Found.Count > 0 Then Return Found(0).Id
            Return Templates.Save(New CLS_PrintTemplateInfo With {.Descripcion = Descripcion})
        End Function

    End Class

End Namespace

Namespace BusinessLayer.Complementos

    Partial Class CLS_CuentaPagoBAL

        ''' <summary>
        ''' The payment accounts every installation starts with; none stand in the repository, so the
        ''' book starts empty and its users fill it.
        ''' </summary>
        Public Sub GetDefaultData()
        End Sub

    End Class

End Namespace
