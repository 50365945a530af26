Imports System.Data.SqlClient
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity

Namespace Data

    Partial Public Class CLS_gMaestraDAL

        ''' <summary>
        ''' Whether the 80/20 purchases report reads the received XMLs (its source's name starts
        ''' with [Recepcion_XML): they state their exchange rate, so the TC columns are pesos.
        ''' </summary>
        Private Shared Function FiltrarXTipoCambioPesos(ByVal Fuente As String) As Boolean
            Return Fuente.StartsWith("[Recepcion_XML", StringComparison.OrdinalIgnoreCase)
        End Function

        ''' <summary>
        ''' Stamps the FenreVik documents staged in TablaActiva with their origin (PROVEEDOR,
        ''' ACREEDOR or CLIENTE) and returns the statement that reports, in Proveedor_creado, the
        ''' first one that names no supplier (RFCEMI) or client (CDGCLI); no row when all do.
        ''' </summary>
        Private Shared Function ComerPROV_Update_Proveedor(ByVal TablaActiva As String, ByVal Origen As String, ByVal ConnectionString As String, ByVal RFC_Empresa As String) As String
            Dim Clave As String = If(Origen = CLS_gMaestraInfo.TipoComprobanteFenreVik.CLIENTE.ToString(), "CDGCLI", "RFCEMI")
            Using Command As New SqlCommand(String.Format("UPDATE [{0}] SET Origen = @Origen WHERE RFCEMP = @RFC_Empresa OR CDGCLI = @RFC_Empresa", TablaActiva))
                Command.Parameters.AddWithValue("@Origen", Origen)
                Command.Parameters.AddWithValue("@RFC_Empresa", If(RFC_Empresa, String.Empty))
                SqlHelper.ExecuteNonQuery(Command, ConnectionString)
            End Using
            Return String.Format("SELECT TOP (1) CONCAT(N'El documento ', NUMFOL, N' no tiene {1}') AS Proveedor_creado FROM [{0}] WHERE COALESCE({1}, N'') = N''", TablaActiva, Clave)
        End Function

    End Class
End Namespace
