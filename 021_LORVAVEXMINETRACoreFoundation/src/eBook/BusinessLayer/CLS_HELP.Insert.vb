Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Namespace eBook.BusinessLayer
    Partial Public Class CLS_HELP
        ''' <summary>Stores a new help; returns its Id.</summary>
        Public Function Insert(ByVal HelpInfo As CLS_TabEstInfo) As Integer
            Return New eBOOK.DataLayer.CLS_HELP().Insert(HelpInfo)
        End Function
    End Class
End Namespace
