' Writes an operation's CFD identifiers back into its record in the book identified by the
' operation's BookId. The method packs CfdId and CfdBookId as string field values and hands them
' to Functions.UpdateinBook along with the operation's Id and the connection string.
Imports LORVAVEX.Comunes.Utilerias

Imports LORVAVEX.MINETRA.CoreFoundation.Common
Imports LORVAVEX.MINETRA.CoreFoundation.Common.Traductor
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.SystemLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.Facturak
Imports LORVAVEX.MINETRA.Facturak.FacturakEnums
Imports LORVAVEX.Comunes.SatEnums
Imports LORVAVEX.Comunes.SatEnums.TipoContabilidadDE

Partial Public Class CLS_OperacionDAO
    Inherits CLS_BaseDataObject

#Region " Métodos "

    ''' <summary>
    ''' Returns OperacionInfo.Id when the update reports a positive count, otherwise 0.
    ''' </summary>
    Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer

        Try

            Dim _CfdPath As String = String.Format(ebc(917070294), ebc(917363768), OperacionInfo.TipoComprobante.TipoCfd.ToString)

            Dim _Path = String.Format(ebc(917041400), _CfdPath, OperacionInfo.FechaFactura.Year.ToString(ebc(917357564)), OperacionInfo.FechaFactura.Month.ToString(ebc(917215566)))
            Dim _Idbook As Integer = OperacionInfo.BookId
            Dim _Values As New List(Of CLS_FieldValues)
            With OperacionInfo
                ' Both identifiers are converted with CStr and stored as character fields,
                ' whatever their numeric type.
                _Values.Add(New CLS_FieldValues(ebc(917030874), CStr(.CfdId), ModEnums.FieldType.CadenaCaracteres))
                _Values.Add(New CLS_FieldValues(ebc(917030830), CStr(.CfdBookId), ModEnums.FieldType.CadenaCaracteres))
            End With

            ' For example, with Id 15, an update count of 1 returns 15 and a count of 0 returns 0.
            Return CInt(IIf(Functions.UpdateinBook(_Idbook, _Values, Nothing, OperacionInfo.Id, ConnectionString) > 0, OperacionInfo.Id, 0))

        Catch ex As Exception

            ' Failures reach the caller instead of becoming a 0 result.
            Throw (ex)

        End Try

    End Function

#End Region

End Class
