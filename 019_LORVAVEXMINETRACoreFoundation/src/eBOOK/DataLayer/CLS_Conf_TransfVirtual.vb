Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer

Namespace eBOOK.DataLayer
    ''' <summary>
    ''' Where a virtual book takes its data from (table CONF_TRANSFVIRTUAL): a file and worksheet,
    ''' or a table of another database with its key columns and equivalences.
    ''' </summary>
    Public Class CLS_Conf_TransfVirtual
        Public Const TableName As String = "CONF_TRANSFVIRTUAL"

        Public Property UId As Integer
        Public Property UseFile As Integer
        Public Property UCve_bloq As Integer
        Public Property UServidor As String = String.Empty
        Public Property UUsuario As String = String.Empty
        Public Property UPassword As String = String.Empty
        Public Property UDatabase As String = String.Empty
        Public Property UTableSchema As String = String.Empty
        Public Property UTable As String = String.Empty
        ''' <summary>The key columns, separated by commas.</summary>
        Public Property UKeyCol As String = String.Empty
        Public Property UTabEquiv As String = String.Empty
        Public Property UStoredProcedure As String = String.Empty
        Public Property UAvanceAct As Integer
        Public Property FileName As String = String.Empty
        Public Property WorkSheet As String = String.Empty
        Public Property Protocolo As String = String.Empty
        Public Property Puerto As Integer
        Public Property Service_Name As String = String.Empty
        Public Property ProveedorBD As Integer

        ''' <summary>The database servers a virtual book reads from (ProveedorBD).</summary>
        Public Enum ProveedorBDV
            SQLSERVER = 0
            ORACLE = 1
        End Enum

        Public ReadOnly Property KeyColNames As String()
            Get
                Return UKeyCol.Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(k) k.Trim()).ToArray()
            End Get
        End Property

        ''' <summary>The configuration of the book (a new one when it has none).</summary>
        Public Shared Function getObjectFromBookId(ByVal BookId As Integer) As CLS_Conf_TransfVirtual
            Return If(FirstOrNothing(Of CLS_Conf_TransfVirtual)(GetTable(PROCNASA.GLOBAL.CONFIG.SystemConnectionString, String.Format("SELECT * FROM [{0}] WHERE [UCve_bloq] = @p0", TableName), BookId)),
                      New CLS_Conf_TransfVirtual With {.UCve_bloq = BookId})
        End Function
    End Class
End Namespace
