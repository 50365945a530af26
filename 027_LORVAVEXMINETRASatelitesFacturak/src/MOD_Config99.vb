Imports System.Runtime.CompilerServices
Imports LORVAVEX.EVRERA.BusinessLayer

''' <summary>What Facturak reads from the program's configuration besides its own settings.</summary>
Public Module MOD_Config99
    ''' <summary>The field of the current books' table that names each book's version details (see CLS_VersionDetalleInfo).</summary>
    <Extension()>
    Public Function VersionNameField(ByVal Config As CLS_Config99) As String
        Return CLS_VersionDetalleInfo.DB_Columns.FieldName
    End Function
End Module
