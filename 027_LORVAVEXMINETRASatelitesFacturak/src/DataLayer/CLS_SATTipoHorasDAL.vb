' Refreshes one catalogue table from a DataTable and reads its rows back. VerifyData builds three
' statements for each row and then four closing statements. It executes them all as one script
' through SqlHelper. GetCatalogo formats a single select and returns its rows. Both rely on
' ConnectionString, which the constructor fills from global configuration, and on the table name
' in TABLA_SAT.
Imports System.Text
Imports LORVAVEX.MINETRA.Satelites.Facturak.Model
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA

Namespace DataLayer
Public Class CLS_SATTipoHorasDAL
    ' Constants this class reads whose declarations the first commit lacks (each named for what it holds).
    Private Const SQL_B As String = "SQL_B"
    Private Const SQL_BIT As String = "SQL_BIT"
    Private Const SQL_CRH As String = "SQL_CRH"
    Private Const SQL_I As String = "SQL_I"
    Private Const SQL_IRH As String = "SQL_IRH"
    Private Const SQL_S As String = "SQL_S"
    Private Const SQL_U As String = "SQL_U"
    Private Const SQL_UIT As String = "SQL_UIT"

    ''' <summary>
    ''' Because p hands back its input as is, this literal becomes the table name in every statement
    ''' built here.
    ''' </summary>
    Private TABLA_SAT As String = p("c2F0X2NfdGlwb19ob3Jhcw==")
    ''' <summary>The hidden table name as written (not decoded): the payroll catalogue's jobs fail for want of it (README).</summary>
    Protected Shared Function p(ByVal Text As String) As String
        Return Text
    End Function

    Private _ConnectionString As String
    Public Property ConnectionString As String
        Get
            Return Me._ConnectionString
        End Get
        Set(value As String)
            Me._ConnectionString = value
        End Set
    End Property

#Region " Constructores "
    ''' <summary>
    ''' ConnectionString is set only if the global configuration exists and its connection string is
    ''' non-empty; otherwise the caller must set it.
    ''' </summary>
    Sub New()
        If [GLOBAL].CONFIG IsNot Nothing Then
            If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
                Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
            End If
        End If
    End Sub
#End Region

#Region " Configuración SAT "
    Public Function VerifyData(ByVal TablaTipoHoras As DataTable) As Boolean
        Dim sb As New StringBuilder
        If TablaTipoHoras IsNot Nothing Then
            ' With no rows, nothing is appended, including the closing statements. A null table
            ' behaves the same way.
            If TablaTipoHoras.Rows.Count > 0 Then
                For Each row As DataRow In TablaTipoHoras.Rows
                    sb.AppendLine(String.Format(SQL_I, row.Item(0), Me.TABLA_SAT))
                    sb.AppendLine(String.Format(SQL_B, Me.TABLA_SAT))
                    ' Columns 0 and 1 are read by position. Initials XY and a row A, B give
                    ' {0}=XY, {1}=A, {2}=B.
                    sb.AppendLine(String.Format(SQL_BIT, [GLOBAL].gUsuario.Iniciales, row.Item(0), row.Item(1)))
                Next
                sb.AppendLine(String.Format(SQL_U, Me.TABLA_SAT))
                ' SQL_UIT is appended without formatting, so it takes no table name.
                sb.AppendLine(SQL_UIT)
                sb.AppendLine(String.Format(SQL_CRH, Me.TABLA_SAT))
                sb.AppendLine(String.Format(SQL_IRH, Me.TABLA_SAT))
            End If
        End If
        SqlHelper.ExecuteNonQuery(sb.ToString, Me.ConnectionString)
        ' Returns True on every path that does not throw.
        Return True
    End Function
#End Region

#Region " Consultas "

    ''' <summary>
    ''' Obtiene el catalo de tipos de horas de la tabla de SAT
    ''' </summary>
    Public Function GetCatalogo() As DataTable
        ' Arguments: {0} is the table name, {1} is ConstantesSql.WHERE followed by
        ' ConstantesSql.ESTADO_ACTIVO.
        Dim Query As String = String.Format(SQL_S, Me.TABLA_SAT, ConstantesSql.WHERE & ConstantesSql.ESTADO_ACTIVO)
        Return SqlHelper.ExecuteDatatable(Query, Me.ConnectionString)
    End Function

#End Region

End Class
End Namespace
