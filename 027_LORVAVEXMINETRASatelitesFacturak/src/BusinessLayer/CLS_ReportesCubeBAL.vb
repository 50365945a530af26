Namespace BusinessLayer
    ''' <summary>The OLAP cubes of the reports.</summary>
    Public Class CLS_ReportesCubeBAL
        ''' <summary>The program section a cube's layout is attached under (its cube's id is the attachment's IdSec), as the other satellites file it.</summary>
        Public Const cProgramSec As String = "OlapCubeLayout"
    End Class
End Namespace
