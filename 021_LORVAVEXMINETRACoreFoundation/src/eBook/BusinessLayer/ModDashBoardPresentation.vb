Namespace eBook.BusinessLayer
    ''' <summary>
    ''' Column names of the presentation table CLS_DashBoard builds. NIVELD and DEPTO are also the
    ''' names of the stored procedure's level and department columns.
    ''' </summary>
    Friend Module ModDashBoardPresentation
        Friend Const TBL_TMP_PRESENTATION_INITIAL As String = "TMP_PRESENTATION_INITIAL"
        Friend Const GLOBAL_ENCABEZADO As String = "ENCABEZADO"
        Friend Const GLOBAL_NIVELD As String = "NIVELD"
        Friend Const GLOBAL_DEPARTAMENTO As String = "DEPTO"
        Friend Const GLOBAL_SIZEHEADER As String = "SIZEHEADER"
        Friend Const GLOBAL_BOLD As String = "BOLD"
        Friend Const GLOBAL_BOLD_FLAG As String = "S"
        Friend Const GLOBAL_CRYSTAL1 As String = "CRYSTAL1"
        Friend Const GLOBAL_CRYSTAL2 As String = "CRYSTAL2"
        Friend Const GLOBAL_CRYSTAL3 As String = "CRYSTAL3"
        Friend Const GLOBAL_CUENTA_CONTABLE As String = "CUENTA_CONTABLE"
        ''' <summary>Suffix of each value column's percentage column.</summary>
        Friend Const GLOBAL_VAR_PERCENT_COL As String = "_PORC"
        ''' <summary>Separator (punto y coma) between the level codes of a NivelD key.</summary>
        Friend Const GLOBAL_PC_SEPARATOR As String = ";"
    End Module

    ''' <summary>
    ''' The presentation program. Its name is the program key under which a presentation's
    ''' published Excel format is attached (CLS_FileAttach ProgramSec).
    ''' </summary>
    Friend NotInheritable Class CLS_Presentation
        Friend Const UserName As String = "CLS_Presentation"
    End Class
End Namespace
