Namespace Entity
    Partial Public Class CLS_GeneralConfigInfo
        ''' <summary>The TXT layout of the Guardata program's import (1, 2, or another value for the default one).</summary>
        Public Property LayoutToUse As Integer
    End Class
End Namespace
