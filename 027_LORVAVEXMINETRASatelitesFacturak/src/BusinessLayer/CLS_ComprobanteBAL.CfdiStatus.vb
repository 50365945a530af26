' Wraps comprobante data-access calls for folio/serie checks, purchase-order validation, UUID
' uniqueness and issued-comprobante queries, passing arguments straight to the class's
' m_ComprobanteDAO. Some wrappers rethrow failures as a new Exception with a Spanish context
' prefix that keeps only the original message. GetCfdiStatus is shared and uses no DAO. It sends a
' SOAP consultation built from both RFCs, the total and the UUID, reads the XML reply into a
' DataSet, and maps the first row of its Consulta table into a CLS_CfdiStatusInfo, or returns
' Nothing.
Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccessObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common
Imports ConnectorSATCore.BusinessLayer.CLS_WebService
Imports LORVAVEX.EVRERA.BusinessLayer.Cryptography
Imports LORVAVEX.MINETRA.Core.Common
Imports LORVAVEX.MINETRA.Procnasa.DataAccessObjects
Imports System.Web.Services.Protocols
Imports LORVAVEX.MINETRA.Core.Desktops
Imports LORVAVEX.MINETRA.Procnasa.BusinessLayer
Imports LORVAVEX.MINETRA.Procnasa.Entities
Imports LORVAVEX.EVRERA.Security.Cryptography.EntityObjects
Imports LORVAVEX.MINETRA.Procnasa.Cryptography
Imports LORVAVEX.MINETRA.Logic
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.Satelites.Facturak.Common.Utils


Namespace BusinessLayer
Partial Public Class CLS_ComprobanteBAL

    Public Function ValidFolioSerie(ByVal FolioSerie As String) As DataTable
        ValidFolioSerie = Nothing

        Try
            ValidFolioSerie = m_ComprobanteDAO.ValidFolioSerie(FolioSerie)

        Catch ex As Exception
            ' Gives any DAO failure a folio/serie context, but the caught exception is not
            ' attached as the inner exception.
            Throw New Exception(String.Format("Error al consultar el Folio y Serie. ({0})", ex.Message))

        End Try
    End Function

    Public Function ValidarOC(ByVal OrdenCompra As String, ByVal BookName As String) As Integer


        ' Unlike its neighbours, this passes DAO exceptions to the caller unwrapped.
        Return m_ComprobanteDAO.ValidarOC(OrdenCompra, BookName)

    End Function

    Public Function UniqueUUIDSerie(ByVal UUID As String, ByVal TabEnc As String) As Boolean
        UniqueUUIDSerie = False

        Try
            UniqueUUIDSerie = m_ComprobanteDAO.UniqueUUIDSerie(UUID, TabEnc)

        Catch ex As Exception
            Throw New Exception(String.Format("Error al verificar existencia de UUID. ({0})", ex.Message))
        End Try
    End Function

    Public Shared Function GetCfdiStatus(ByVal RfcEmisor As String,
                                         ByVal RfcReceptor As String,
                                         ByVal Total As Double,
                                         ByVal UUID As String) As CLS_CfdiStatusInfo
        Try
            Dim soapService As New SOAP("consulta.SolicitaConsulta")

            Dim wsRequestInfo As New SOAP.WsRequestInfo() With {
                .SoapAction = "http://tempuri.org/TimbreKey",
                .MethodName = "SolicitaConsulta",
                .Params = New Dictionary(Of String, String)
            }

            ' The RFCs and UUID are trimmed before sending, but the returned object keeps the
            ' caller's untrimmed values. Total is formatted with the current culture, so 1160.5
            ' gives tt=1160.5 where the decimal separator is a dot.
            wsRequestInfo.Params.Add("EXPRESION", String.Format("re={0}&rr={1}&tt={2}&id={3}", RfcEmisor.Trim, RfcReceptor.Trim, Total, UUID.Trim))

            Dim wsResponseInfo As SOAP.WsResponseInfo = soapService.Invoke(wsRequestInfo)

            ' An empty or whitespace reply returns Nothing before the exception info is checked,
            ' so a fault that arrives with no response text is never raised.
            If wsResponseInfo Is Nothing OrElse String.IsNullOrWhiteSpace(wsResponseInfo.ResponseString) Then
                Return Nothing
            Else
                If Not (wsResponseInfo.ResponseExceptionInfo Is Nothing) Then
                    Throw New Exception(String.Format("{0} - {1}", wsResponseInfo.ResponseExceptionInfo.Status, wsResponseInfo.ResponseExceptionInfo.Message))
                End If

                Using responseDataSet As New DataSet()
                    Using responseStringReader As New StringReader(wsResponseInfo.ResponseString)
                        ' ReadXml infers the tables from the reply, so a Consulta table exists
                        ' only if the reply contains such elements.
                        responseDataSet.ReadXml(responseStringReader)
                    End Using

                    Dim responseDataTable As DataTable

                    Const responseTable As String = "Consulta"

                    If (Not responseDataSet Is Nothing) AndAlso responseDataSet.Tables.Contains(responseTable) Then
                        responseDataTable = responseDataSet.Tables(responseTable)
                        If responseDataTable.Rows.Count > 0 Then
                            ' Only the first row is used. If any of the four columns is missing,
                            ' this throws and ends in the wrapped exception below.
                            Return New CLS_CfdiStatusInfo() With {
                                .RfcEmisor = RfcEmisor,
                                .RfcReceptor = RfcReceptor,
                                .Total = CStr(Total),
                                .UUID = UUID,
                                .CodigoEstatus = CStr(responseDataTable.Rows(0).Item("CodigoEstatus")),
                                .EsCancelable = CStr(responseDataTable.Rows(0).Item("EsCancelable")),
                                .Estado = CStr(responseDataTable.Rows(0).Item("Estado")),
                                .EstatusCancelacion = CStr(responseDataTable.Rows(0).Item("EstatusCancelacion"))
                                }
                        End If
                    End If
                End Using

                ' Reached when the Consulta table is missing or has no rows.
                Return Nothing
            End If
        Catch ex As Exception
            ' This also wraps the status/message exception thrown above, so that text appears
            ' nested inside this message.
            Throw New Exception(String.Format("Error al consultar el estado del CFDI en el SAT. ({0})", ex.Message))
        End Try
    End Function

    Public Function GetComprobantesEmitidos33ConPagos(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataSet
        Return m_ComprobanteDAO.GetComprobantesEmitidos33ConPagos(ClientRFC, EbookDataBase)
    End Function

    Public Function GetComprobantesDocumentRelation(ByVal RFC As String, ByVal UUID As String, FolioNumber As Decimal, Serie As String) As DataSet
        ' CInt rounds half to even, so a folio of 12.5 becomes 12 and 13.5 becomes 14. Values
        ' outside the Integer range throw OverflowException.
        Return m_ComprobanteDAO.GetComprobantesDocumentRelation(RFC, UUID, CInt(FolioNumber), Serie)
    End Function

    Public Function GetComprobantesEmitidosCliente(ByVal ClientRFC As String, ByVal EbookDataBase As String) As DataTable
        Return m_ComprobanteDAO.GetComprobantesEmitidosCliente(ClientRFC, EbookDataBase)
    End Function

End Class
End Namespace
