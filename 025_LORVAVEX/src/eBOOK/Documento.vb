' Declares numdoc_bloque, a public integer in a module in the eBOOK namespace, so any code
' importing eBOOK, such as the main form, shares one copy.
#Region " Imports "
Imports LORVAVEX.MINETRA.CoreFoundation.Framework.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Framework.XtraExtensions
Imports LORVAVEX.MINETRA.CoreFoundation.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.BAL
#End Region '---------------------------------------------------------------------------------------------------------------------------------------

Namespace eBOOK
Module Documento
    Public numdoc_bloque As Integer
End Module
End Namespace
