''' <summary>
''' Facturak's constants that its code names through Constants (versions of the CFDI and payroll
''' complements, Guardata's component books, the import folders, field names). The first commit
''' lacks their declarations: versions hold the version they name, folder formats the folders the
''' import moves files into, and book and field names hold their own names.
''' </summary>
Public NotInheritable Class Constants
    Private Sub New()
    End Sub

    Public Const Version32 As String = "3.2"
    Public Const Version33 As String = "3.3"
    ''' <summary>The payroll complement's version.</summary>
    Public Const Version12 As String = "1.2"
    ''' <summary>The separator of a list of mail addresses.</summary>
    Public Const cCommaBlankSpace As String = ", "

    ' Guardata's books of the components of a receipt.
    Public Const I_NB_COMPO_TAX As String = "I_NB_COMPO_TAX"
    Public Const I_NB_COMPO_TAXTRANSFER As String = "I_NB_COMPO_TAXTRANSFER"
    Public Const I_NB_COMPO_AGREGATION As String = "I_NB_COMPO_AGREGATION"
    Public Const P_NB_COMPO_TAX As String = "P_NB_COMPO_TAX"
    Public Const P_NB_COMPO_TAXRETENCION As String = "P_NB_COMPO_TAXRETENCION"
    Public Const P_NB_COMPO_TAXTRANSFER As String = "P_NB_COMPO_TAXTRANSFER"
    Public Const P_NB_COMPO_RELATEDDOCUMENT As String = "P_NB_COMPO_RELATEDDOCUMENT"
    Public Const RECIBOS As String = "RECIBOS"
    Public Const COMERCIOEXTERIOR As String = "COMERCIOEXTERIOR"
    Public Const COMERCIOEXTERIOR_MERCANCIA As String = "COMERCIOEXTERIOR_MERCANCIA"
    Public Const COMERCIOEXTERIOR_MERCANCIA_DESCRIPCIONESPECIFICA As String = "COMERCIOEXTERIOR_MERCANCIA_DESCRIPCIONESPECIFICA"

    ' Folders under the import's processed folder: direction, then the date or the receiver's RFC
    ' and the date; deleted and failed files keep their name.
    Public Shared ReadOnly cnstFolderCFDProcessedFormat As String = IO.Path.Combine("{0}", "{1}")
    Public Shared ReadOnly cnstFolderCFDProcessedFormat2 As String = IO.Path.Combine("{0}", "{1}", "{2}")
    Public Shared ReadOnly cnstFolderCFDDeleteFormat As String = IO.Path.Combine("{0}", "Eliminados", "{1}")
    Public Shared ReadOnly cnstFolderCFDDeleteFailedFormat As String = IO.Path.Combine("{0}", "EliminacionFallida", "{1}")
    Public Const cnstFolderCFDFailed As String = "Fallidos"

    ''' <summary>Where the data of a receipt comes from.</summary>
    Public NotInheritable Class OrigenData
        Public Const Nomina As String = "Nomina"
    End Class

    ''' <summary>Fields that tie a record to its operation.</summary>
    Public NotInheritable Class Fields
        Public Const OPERACION_ID As String = "OPERACION_ID"
        Public Const OPERACION_LIBRO_ID As String = "OPERACION_LIBRO_ID"
    End Class

    Public NotInheritable Class BITACORAS
        Public Const BK_OPERACIONES_FACTURAK As String = "BK_OPERACIONES_FACTURAK"
    End Class
End Class
