Namespace Entity
    Partial Public Class CLS_GeneralConfigInfo
        ''' <summary>The TXT layout of the Guardata program's import (1, 2, or another value for the default one).</summary>
        Public Property LayoutToUse As Integer
        ''' <summary>The migration kind of Guardata's general settings book (its column TipoMigracion), which the high-volume windows copy into their settings.</summary>
        Public Property TipoMigracion As Integer
    End Class
End Namespace
