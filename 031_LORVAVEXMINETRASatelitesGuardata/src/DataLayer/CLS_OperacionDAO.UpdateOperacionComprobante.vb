' Writes an operation's comprobante link back to its book record. It builds two integer field
' values from the operation's CfdId and CfdBookId, then passes them with the operation's BookId
' and Id to Functions.UpdateinBook. The result of that call decides whether the operation's Id or
' zero is returned.
Imports System.Data.Common
Imports System.Data.OleDb
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Common.LogicLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.LogicLayer


Namespace DataLayer

    Partial Public Class CLS_OperacionDAO
        Inherits CLS_BaseDataObject

        Private Const m_BookNamePrefix As String = "eFact_Doc"

        Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
            Try

                Dim BookName As String = String.Format("{0}{1}", m_BookNamePrefix, OperacionInfo.TipoComprobante.TipoCfd.ToString)
                BookName = String.Format("{0}{1}{2}", BookName, OperacionInfo.FechaFactura.ToString("yy"), OperacionInfo.FechaFactura.ToString("MM"))
                Dim BookId As Integer = OperacionInfo.BookId

                Dim FieldsColln As List(Of CLS_FieldValues) = New List(Of CLS_FieldValues)
                With OperacionInfo
                    ' The strings are the field names sent to UpdateinBook, and both values are
                    ' typed as integers.
                    FieldsColln.Add(New CLS_FieldValues("ComprobanteID", .CfdId, ModEnums.FieldType.Numeric_Int))
                    FieldsColln.Add(New CLS_FieldValues("ComprobanteBookID", .CfdBookId, ModEnums.FieldType.Numeric_Int))
                End With

                Dim retVal As Integer = 0
                retVal = Functions.UpdateinBook(BookId, FieldsColln, Nothing, OperacionInfo.Id, ConnectionString)

                ' A positive result counts as success: with retVal 1 and Id 57 the method returns
                ' 57, while a zero or negative result returns 0.
                Return IIf(retVal > 0, OperacionInfo.Id, 0)

            Catch ex As Exception
                Throw ex
            End Try
        End Function

    End Class

End Namespace
