' Provides the lookup and update side of the payment-reception logic. Almost every method passes
' its arguments to `_RecepcionPagosDAO` and returns the result unchanged, so the rules about what
' is found or written live in that data object. The exceptions are `GetResourceIcon_Path`, which
' writes an embedded button image to a temporary PNG and returns the file path, and the `CLS_Pago`
' overload of `UpdatePagoGen`. That overload updates the payment first. It then re-links each
' related document to its stored row and saves it through `Update3` from the Public part of this
' class.
#Region "Imports"
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer
Imports System.Drawing
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.Satelites.Procnasa.Core.EntityObjects

#End Region

Namespace Global.LORVAVEX.MINETRA.Satelites.Guardata.Core.BusinessLayer.Complementos

    Partial Public Class CLS_RecepcionPagosBAL

#Region "Public Methods"
        ''' <summary>
        ''' Maps a fixed button key to an embedded bitmap and saves it under a `CXCTmp` folder in
        ''' the current working directory. The file name is the key plus a timestamp to the second.
        ''' For example, `BtnVerXML` gives `BtnVerXML_` followed by fourteen digits and `.PNG`. Two
        ''' calls with the same key in the same second produce the same path, so the second call
        ''' overwrites the first file.
        ''' </summary>
        Private Function GetResourceIcon_Path(ByVal btnIcon As String) As String
            Try
                Dim TempFolder As String = IO.Path.Combine(Environment.CurrentDirectory, "CXCTmp")
                Dim TempFileName As String = String.Format("{0}_{1}.PNG", btnIcon, Format(Now, "yyyyMMddHHmmss"))
                Dim TempImagePath As String = IO.Path.Combine(TempFolder, TempFileName)
                ' The folder is created before the key is checked, so an unrecognised key still
                ' leaves the folder behind.
                If Not IO.Directory.Exists(TempFolder) Then IO.Directory.CreateDirectory(TempFolder)

                Dim btnImage As Bitmap = Nothing

                Select Case btnIcon
                    Case "BtnTimbRet"
                        btnImage = Facturak.My.Resources.Resources.Documents_Check
                    Case "BtnVerXML"
                        btnImage = Facturak.My.Resources.Resources.XML_Data_2
                    Case "BtnCancelRet"
                        btnImage = Facturak.My.Resources.Resources.Documents_Delete
                    Case "BtnExpXML"
                        btnImage = Facturak.My.Resources.Resources.ExportXML
                    Case "BtnExpPDF"
                        btnImage = Facturak.My.Resources.Resources.PDF
                    Case "BtnVerRPT"
                        btnImage = Facturak.My.Resources.Resources.Documents_Search
                    Case "BtnEnvio"
                        btnImage = Facturak.My.Resources.Resources.email_templates
                    Case "BtnTimbrado"
                        btnImage = Facturak.My.Resources.Resources.Barcode_Progress
                    Case "BtnImport2Guardata"
                        btnImage = Facturak.My.Resources.Resources.guardata_02
                    Case "BtnSuprimirPago"
                        btnImage = Facturak.My.Resources.Resources.Symbol_Delete
                    Case "RPT"
                        btnImage = Facturak.My.Resources.Resources.RPT
                    Case Else
                        ' Unknown keys return an empty string without writing any file, so callers
                        ' must test for it before using the path.
                        Return ""
                End Select

                ' The `Finally` disposes the bitmap whether or not `Save` succeeds. A save failure
                ' then reaches the outer `Catch` and is thrown again.
                Try
                    btnImage.Save(TempImagePath)
                Finally
                    btnImage.Dispose()
                End Try

                Return TempImagePath
            Catch ex As Exception
                Throw ex
            End Try
        End Function

        Public Function PagoActual(ByVal Id As Integer) As DataRow
            Return _RecepcionPagosDAO.PagoActual(Id)
        End Function

        Public Function GetComplementoByRFC(ByVal RFC As String, ByVal Generated As String) As List(Of CLS_Pago)

            Return _RecepcionPagosDAO.GetComplementoByRFC(RFC, Generated)

        End Function

        Public Function GetDocuByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)

            Return _RecepcionPagosDAO.GetDocByUUID(UUID)

        End Function
        '*******************************FUNCION BUSCA DOCUMENTO RELACIONADO***************************
        Public Function GetXMLByOperacionID(ByVal OpID As String)
            ' Has no `As` clause, so the result is typed `Object` and callers must cast it to
            ' whatever the data object returns.
            Return _RecepcionPagosDAO.GetXMLByOperationID(OpID)
        End Function
        ''' <summary>
        ''' Also untyped; both the document number and the UUID are passed through to the data
        ''' object.
        ''' </summary>
        Public Function GetCFDXMLByPagos(ByVal Num_Doc As String, ByVal UUID As String)
            Return _RecepcionPagosDAO.GetCFDXMLFactByPago(Num_Doc, UUID)
        End Function
        Public Function GetDocumentsByUUID(ByVal UUID As String) As List(Of CLS_DoctoRelacionado)
            Return _RecepcionPagosDAO.GetDocumentsByUUID(UUID)
        End Function
        Public Function GetComprobantesByUUID(ByVal UUID As String) As DataTable
            Return _RecepcionPagosDAO.GetComprobantesByUUID(UUID)
        End Function
        '***********************************************************************************************

        Public Function UpdatePagoGen(PagoId As Integer, ComprobanteId As Integer, ComprobanteBookId As Integer, OperacionId As Integer) As Integer
            Dim result As Integer

            ' Whatever the data object returns is passed back unchanged. The `CLS_Pago` overload
            ' below treats a value above zero as success.
            result = _RecepcionPagosDAO.UpdatePagoGen(PagoId, ComprobanteId, ComprobanteBookId, OperacionId)

            Return result

        End Function
        ''' <summary>
        ''' Does nothing to the documents unless the payment update returns more than zero. It
        ''' mutates the caller's `Pago.Documentos` by copying stored `Id` and `OperacionId` values
        ''' onto them. If any document update returns zero, it stops at once and returns 0. By then
        ''' the payment row and any earlier documents are already updated, and later documents are
        ''' skipped.
        ''' </summary>
        Public Function UpdatePagoGen(ByVal Pago As CLS_Pago,
                                    ByVal ComprobanteId As Integer, ByVal ComprobanteBookId As Integer, ByVal OperacionId As Integer) As Integer

            Dim result As Integer
            Dim Docs As Integer

            result = _RecepcionPagosDAO.UpdatePagoGen(
                Pago, ComprobanteId, ComprobanteBookId, Operacionid)

            If result > 0 Then
                For Each Doc As CLS_DoctoRelacionado In Pago.Documentos
                    ' Reset for each document so a count from the previous document cannot carry
                    ' over.
                    Docs = 0
                    For Each doc2 As CLS_DoctoRelacionado In _RecepcionPagosDAO.GetDocByUUID(Doc.IdDocumento)
                        ' A stored row matches only if it belongs to this payment and its paid
                        ' amount is exactly equal. For example, with `Pago.Id` 15 and a paid
                        ' amount of 1000.00, the rows (Id 7, op 12, 1000) and (Id 9, op 15, 1000)
                        ' lead to Id 9. If several rows match, the first one wins.
                        If doc2.OperacionId = Pago.Id AndAlso doc2.ImpPagado = Doc.ImpPagado Then
                            Doc.Id = doc2.Id
                            Doc.OperacionId = doc2.OperacionId
                            Exit For
                        End If
                    Next

                    ' Documents with no matching row are left as they are and not updated, unless
                    ' they already carried an `Id` above zero with this payment's operation id.
                    If Doc.Id > 0 AndAlso Doc.OperacionId = Pago.Id Then
                        Docs = Update3(Doc)
                        If Docs = 0 Then
                            Return 0
                        End If
                    End If
                Next
            End If


            ' Returns the payment update's result when every document update succeeded, or when
            ' the payment update itself returned zero or less.
            Return result

        End Function

        Public Function UpdateCuentaPago(ByVal PagoId As Integer, ByVal CuentaPago As String) As Integer
            Dim result As Integer

            result = _RecepcionPagosDAO.UpdatePagoCuenta(PagoId, CuentaPago)

            Return result

        End Function
        Public Function GetComplementoByNumOperacion2(ByVal NumOperacion As String) As List(Of CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByNumOperacion2(NumOperacion)
        End Function

        ''' <summary>
        ''' Takes the book id together with the operation id and returns the whole reception record
        ''' as one `CLS_RecepcionPagosInfo`.
        ''' </summary>
        Public Function GetComplementoByOperationId(ByVal OperationBookId As Integer,
                                                    ByVal OperationId As Integer) As CLS_RecepcionPagosInfo
            Return _RecepcionPagosDAO.GetComplementoByOperationId(OperationBookId, OperationId)
        End Function
        ''' <summary>
        ''' Variants 2 to 6 each take the same operation id and return one level of the complement,
        ''' as their return types show: payments, related documents, tax groups, retentions and
        ''' transfers.
        ''' </summary>
        Public Function GetComplementoByOperationId2(ByVal OperationId As Integer) As List(Of CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByOperationId2(OperationId)
        End Function
        Public Function GetComplementoByOperationId3(ByVal OperationId As Integer) As List(Of CLS_DoctoRelacionado)
            Return _RecepcionPagosDAO.GetComplementoByOperationId3(OperationId)
        End Function
        Public Function GetComplementoByOperationId4(ByVal OperationId As Integer) As List(Of CLS_Impuestos)
            Return _RecepcionPagosDAO.GetComplementoByOperationId4(OperationId)
        End Function
        Public Function GetComplementoByOperationId5(ByVal OperationId As Integer) As List(Of CLS_Retencion)
            Return _RecepcionPagosDAO.GetComplementoByOperationId5(OperationId)
        End Function
        Public Function GetComplementoByOperationId6(ByVal OperationId As Integer) As List(Of CLS_Traslado)
            Return _RecepcionPagosDAO.GetComplementoByOperationId6(OperationId)
        End Function

        ''' <summary>
        ''' Returns a single payment for the document number, while `GetComplementoByNumDocMulti`
        ''' below returns a list for the same kind of key.
        ''' </summary>
        Public Function GetComplementoByNumDoc(ByVal NumDoc As Integer) As CLS_Pago
            Return _RecepcionPagosDAO.GetComplementoByNumDoc(NumDoc)
        End Function
        Public Function GetComplementoByNumDocMulti(ByVal Num_Doc As Integer) As List(Of CLS_Pago)
            Return _RecepcionPagosDAO.GetComplementoByNumDocmMulti(Num_Doc)
        End Function
        ''' <summary>
        ''' Untyped like `GetXMLByOperacionID`; the operation id is passed as a string.
        ''' </summary>
        Public Function GetNum_DocBookIdByOperationID(ByVal OpId As String)
            Return _RecepcionPagosDAO.GetNum_DocBookIdByOperationID(OpId)
        End Function
#End Region

    End Class

End Namespace
