' Builds one SQL batch for a date range and runs it through the inherited ExecuteDatatable,
' returning the rows it yields. Three header table names are first looked up through CLS_MAESTRA
' and then spliced into format templates. The third name goes into the statements before and after
' the main select, and the first two name the sources that select reads. Any failure in the
' lookups, in building the text or in running it reaches the caller as a new Exception built from
' the original message.
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer.Cls_Base


Namespace DataLayer.Interfaces
    ''' <summary>
    ''' DAO que genera el layout de los comprobantes recibidos
    ''' </summary>
    ''' <remarks></remarks>
    Public Class CLS_DorvovikDAO
        Inherits CLS_BaseDataObject

        ''' <summary>
        ''' Both dates are rendered with the same format string, so the two bounds reach the filter
        ''' template in the same textual form.
        ''' </summary>
        Public Function GetLayoutFromReceived(ByVal FechaInicial As DateTime, ByVal FechaFinal As DateTime) As DataTable
            Dim tablaEncabezado3 As String
            Dim resultado As DataTable
            Dim query As String
            Dim tablaEncabezado1 As String
            Dim tablaEncabezado2 As String
            Try
                ' The lookup helper gets this DAO's ConnectionString in its initializer, so it is
                ' set before any of the three GetHeaderTableName calls run.
                Dim maestra As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA() With {.ConnectionString = ConnectionString}
                tablaEncabezado1 = maestra.GetHeaderTableName(p.a(917075217))
                tablaEncabezado2 = maestra.GetHeaderTableName(p.a(917049960))
                tablaEncabezado3 = maestra.GetHeaderTableName(p.a(917427767))

                Dim sb As New System.Text.StringBuilder()
                sb.AppendFormat(p.a(917427728), tablaEncabezado3)
                sb.AppendLine()
                sb.AppendLine()
                sb.AppendFormat(p.a(917428730), tablaEncabezado3)
                sb.AppendLine()
                ' The literal 0 is the only value formatted into this template; the fragments
                ' appended after it are added as plain text and are not formatted.
                sb.AppendFormat(p.a(917426917), 0)
                sb.Append(p.a(917428281))
                sb.Append(p.a(917428272))
                sb.Append(p.a(917428227))
                sb.Append(p.a(917428240))
                sb.Append(p.a(917429197))
                sb.Append(p.a(917429158))
                sb.Append(p.a(917429133))
                sb.Append(p.a(917429151))
                sb.Append(p.a(917429057))
                sb.Append(p.a(917429026))
                sb.Append(p.a(917429004))
                sb.Append(p.a(917428935))
                sb.Append(p.a(917428910))
                sb.Append(p.a(917428877))
                sb.Append(p.a(917428887))
                sb.Append(p.a(917428783))
                sb.Append(p.a(917429732))
                sb.Append(p.a(917429693))
                sb.Append(p.a(917429663))
                sb.Append(p.a(917429607))
                sb.Append(p.a(917429596))
                sb.Append(p.a(917429478))
                sb.Append(p.a(917429460))
                sb.Append(p.a(917429438))
                sb.Append(p.a(917429405))
                sb.Append(p.a(917429347))
                sb.Append(p.a(917429325))
                sb.Append(p.a(917429288))
                sb.Append(p.a(917429310))
                sb.Append(p.a(917429272))
                sb.Append(p.a(917430247))
                sb.Append(p.a(917430221))
                sb.Append(p.a(917430180))
                sb.Append(p.a(917430150))
                sb.Append(p.a(917430143))
                sb.Append(p.a(917430105))
                sb.Append(p.a(917430062))
                sb.Append(p.a(917430025))
                sb.Append(p.a(917430042))
                sb.Append(p.a(917429999))
                sb.Append(p.a(917430003))
                sb.Append(p.a(917429978))
                sb.Append(p.a(917429935))
                sb.Append(p.a(917429936))
                sb.AppendLine()
                ' AppendFormat numbers its arguments by position, so the second header name fills
                ' {0} and the first fills {1}.
                sb.AppendFormat(p.a(917429892), tablaEncabezado2, tablaEncabezado1)
                sb.AppendLine()
                sb.AppendFormat(p.a(917429839), FechaInicial.ToString(p.a(917057176)), FechaFinal.ToString(p.a(917057176)))
                sb.AppendLine()
                sb.AppendLine()
                sb.AppendFormat(p.a(917422505), tablaEncabezado3)
                sb.AppendLine()
                sb.AppendLine()
                sb.AppendFormat(p.a(917422479), tablaEncabezado3)
                query = sb.ToString()

                ' No parameters go with the batch: every value, including both dates, is already
                ' embedded in the query text.
                resultado = ExecuteDatatable(query, Nothing, Nothing)
            Catch ex As Exception
                ' Callers receive a plain Exception whose message is formatted from the original
                ' one; the original exception is not attached as InnerException.
                Throw New Exception(String.Format(p.a(917423077), ex.Message))
            End Try
            Return resultado
        End Function

    End Class

End Namespace
