Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class xBook
    Private Shared Function SaveCurrentRow(ByVal record As Object, ByVal gridSource As Object) As Boolean
        '-------------------------------------------------------------------------------------------------------
        '|Nombre:         SaveCurrentRow                                                                      |
        '|SubSistema:     xBook                                                                               |
        '|Finalidad:      Validar los limites del Line Item Amount                                            |
        '|Argumentos:     "record: objeto de asientos, gridSource: objeto de la grilla"                       |
        '|Valor reno:     Verdadero o Falso                                                                   |
        '-------------------------------------------------------------------------------------------------------

        Dim myGrid As DataGridView
        Dim mydataTable As DataTable
        Dim IdItem As String
        Dim ItemsTable As DataTable
        Dim CLS_Encabezado As BusinessLayer.CLS_Book_Document
        Dim LineItemLimitQty As Double = 0
        Dim DocType As String
        Dim DocNumber As String
        Dim AccumulatedQtyPending As Double

        Dim TypeProcessWarehouse As Integer
        Dim TypeProcessTransOut As Integer

        Dim dr As DataRow
        Dim mydrow As DataRow

        Dim ItemGrid As DataGridViewRow

        Dim AccumulateQtyReserved As Double = 0.0
        Dim HeaderName As String = String.Empty
        Dim AccumulatedQtyReceipt As Double = 0.0
        Dim ebookdocref2 As Double = 0.0
        Dim Query As String
        Dim DocIdAGR As String

        AccumulatedQtyPending = 0.0
        Query = String.Empty
        DocIdAGR = String.Empty

        Try
            myGrid = gridSource
        Catch
            Return True
        End Try

        CLS_Encabezado = New BusinessLayer.CLS_Book_Document(New BusinessLayer.CLS_Book().GetBook(StringLookup.dc(1078658196))) 'GET lOCAL cLASS
        CLS_Encabezado.SetNumDocto(1) 'SET NUMBER OF RECORD

        If CallByName(record, StringLookup.dc(1078660334), CallType.Get) Is Nothing Then
            MessageBox.Show(String.Format(StringLookup.dc(1078706300), StringLookup.dc(1078699481)))
            Return False
        End If

        DocType = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString().Trim
        If (DocType = String.Empty Or DocType = StringLookup.dc(1078657395)) Then
            MessageBox.Show(StringLookup.dc(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If

        Try

            If String.IsNullOrEmpty(myGrid.CurrentRow.Cells(StringLookup.dc(1078657314)).Value) OrElse myGrid.CurrentRow.Cells(StringLookup.dc(1078657314)).Value.ToString.Trim() = String.Empty Then Return False

            'CAPTURE ITEM NUMBER
            IdItem = myGrid.CurrentRow.Cells(StringLookup.dc(1078657314)).Value

            Try
                LineItemLimitQty = myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value
            Catch
                LineItemLimitQty = 0
            End Try

            Dim DocTypeItem As String
            Dim Document As String
            Dim ExistHeaderTable As String
            Dim Estado As String

            If CallByName(record, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then

                DocType = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078657470)).ToString().Trim()
                DocNumber = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078698380)).ToString().Trim()
                If (DocNumber = String.Empty) Then
                    DocNumber = StringLookup.dc(1078657395)
                End If

                Document = String.Format(StringLookup.dc(1078698428), StringLookup.dc(1078657470), DocType)

                Try
                    DocTypeItem = New BusinessLayer.CLS_BookDataset(StringLookup.dc(1078708458), Document).HeaderTable.Rows(0).Item(StringLookup.dc(1078708370))
                Catch fail As Exception
                    MsgBox(String.Format(StringLookup.dc(1078708414), fail.Message, Document))
                    Return False
                End Try

                'OBTENER EL PEDIDO AGREGADO
                Query = StringLookup.dc(1078657850)
                Dim dt_DocumentRef As DataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)
                If (dt_DocumentRef IsNot Nothing AndAlso dt_DocumentRef.Rows.Count > 0) Then
                    If dt_DocumentRef.Rows(0).Item(StringLookup.dc(1078657652)).ToString().Trim() <> String.Empty Then
                        DocIdAGR = dt_DocumentRef.Rows(0).Item(StringLookup.dc(1078657652)).ToString().Trim()
                    End If
                End If

                Query = String.Format(StringLookup.dc(1078708330), DocNumber, IdItem, DocType)
                AccumulateQtyReserved = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Query, CONFIG.SystemConnectionString)

                'OBTENER LAS PENDIENTES
                Query = String.Format(StringLookup.dc(1078709116) & DocIdAGR & StringLookup.dc(1078657638), IdItem)
                AccumulatedQtyPending = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Query, CONFIG.SystemConnectionString)

                'BUSCAR EL NOMBRE DEL CAMPO DE CANTIDAD PARA CALCULORIO
                Query = String.Format(StringLookup.dc(1078698185) & DocIdAGR & StringLookup.dc(1078657638), IdItem)
                HeaderName = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Query, CONFIG.SystemConnectionString)

                myGrid.CurrentRow.Cells(StringLookup.dc(1078698216)).Value = HeaderName
                'GET DOCREF
                Query = String.Format(StringLookup.dc(1078698134) & DocIdAGR & StringLookup.dc(1078657638), IdItem)
                AccumulatedQtyReceipt = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Query, CONFIG.SystemConnectionString)

                'GET DOCREF2
                Query = String.Format(StringLookup.dc(1078698160) & DocIdAGR & StringLookup.dc(1078657638), IdItem)
                ebookdocref2 = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(Query, CONFIG.SystemConnectionString)

                'VERIFY IF THE TABLE OPEN DOCUMENT EXIST OR NO
                ExistHeaderTable = CoreFoundation.eBOOK.DataLayer.Functions.GetHeaderTableName(StringLookup.dc(1078658210))
                'GET ESTADO
                Estado = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078658280)).ToString().Trim()

                If String.IsNullOrEmpty(ExistHeaderTable) Then
                    myGrid.CurrentRow.Cells(StringLookup.dc(1078657594)).Value = AccumulatedQtyReceipt
                    myGrid.CurrentRow.Cells(StringLookup.dc(1078658527)).Value = ebookdocref2
                ElseIf Estado.Length = 0 Then
                    myGrid.CurrentRow.Cells(StringLookup.dc(1078657594)).Value = AccumulatedQtyReceipt
                    myGrid.CurrentRow.Cells(StringLookup.dc(1078658527)).Value = ebookdocref2
                End If
                '-------------------------------------------------------------------------------------------
                'VALIDATE DIFFERENT LINES (dOCUMENTcODE)
                Try
                    For Each ItemGrid In myGrid.Rows
                        If Not ItemGrid.Index = myGrid.CurrentRow.Index Then
                            If (IsDBNull(ItemGrid.Cells(StringLookup.dc(1078657314)).Value)) = False Then
                                If (ItemGrid.Cells(StringLookup.dc(1078657314)).Value = IdItem) Then
                                    MsgBox(String.Format(StringLookup.dc(1078698672), IdItem), MsgBoxStyle.OkOnly)
                                    Return False
                                End If
                            End If
                        End If
                    Next
                Catch fail As Exception
                    MsgBox(String.Format(StringLookup.dc(1078708998), fail.Message, Query))
                    Return False
                End Try

                If DocTypeItem.ToUpper() = StringLookup.dc(1078663543) Then

                    Query = String.Format(StringLookup.dc(1078708987) & DocIdAGR & StringLookup.dc(1078657638), IdItem)
                    mydataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                    If mydataTable IsNot Nothing AndAlso mydataTable.Rows.Count > 0 Then
                        dr = mydataTable.Rows(0)
                        AccumulatedQtyPending = CDbl(dr.Item(StringLookup.dc(1078708897))) + AccumulateQtyReserved

                        If LineItemLimitQty > AccumulatedQtyPending Then

                            MessageBox.Show(String.Format(StringLookup.dc(1078708814), IdItem, AccumulatedQtyPending), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)

                            myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value = AccumulatedQtyPending

                            If AccumulatedQtyPending <= 0 Then
                                myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value = 0
                            End If

                            Return False
                        Else
                            myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(CDbl(dr.Item(StringLookup.dc(1078708758))) / CDbl(dr.Item(StringLookup.dc(1078708897))), 5)

                            If AccumulatedQtyPending = LineItemLimitQty Then
                                myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = CDbl(dr.Item(StringLookup.dc(1078708758))) / LineItemLimitQty
                            End If
                            Call UpdateInvoiceLineTotals(record, gridSource)
                        End If
                    Else
                        Return False
                    End If

                    'VALIDATE OF WAREHOUSE
                    TypeProcessWarehouse = CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078708743)).ToString
                    If Not DocType = TypeProcessWarehouse Then

                    Else

                        Dim Idproveedor As Integer = CInt(CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078708795)).ToString().Trim)
                        Dim AmountGrid As Double
                        Dim AmountProp As Double
                        Dim AmountTotal As Double

                        Query = String.Format(StringLookup.dc(1078708773), Idproveedor.ToString(), IdItem, CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078658222)))

                        mydataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                        If mydataTable IsNot Nothing AndAlso mydataTable.Rows.Count > 0 Then

                            AmountProp = 0
                            AmountGrid = 0
                            AmountTotal = 0
                            dr = mydataTable.Rows(0)
                            AmountGrid = dr.Item(StringLookup.dc(1078657307))

                            'GET THE PER QTY ON ANOTHER DOCUMENT WITH THE SAME DOCREF AND ITEM
                            Query = String.Format(StringLookup.dc(1078709465), Idproveedor.ToString(), IdItem, TypeProcessWarehouse.ToString(), DocNumber)

                            ItemsTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                            If ItemsTable IsNot Nothing AndAlso ItemsTable.Rows.Count > 0 Then

                                mydrow = ItemsTable.Rows(0)

                                Try
                                    AmountProp = mydrow.Item(StringLookup.dc(1078657307))
                                Catch
                                    AmountProp = 0
                                End Try
                            End If

                            AmountTotal = AmountGrid - AmountProp
                            If (LineItemLimitQty > AmountTotal) Then
                                If AmountTotal > 0 Then
                                    MsgBox(String.Format(StringLookup.dc(1078710223), AmountTotal.ToString()), MsgBoxStyle.OkOnly, Nothing)

                                    myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value = AmountTotal
                                Else
                                    MsgBox(StringLookup.dc(1078710243), MsgBoxStyle.OkOnly, Nothing)
                                    Return False
                                End If
                            End If

                            'Calculate PreviusPer

                            myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(dr.Item(StringLookup.dc(1078657960)), 5)

                        Else
                            MsgBox(StringLookup.dc(1078710109), MsgBoxStyle.OkOnly, Nothing)
                            Return False
                        End If

                        'END VALIDATE WAREHOUSE
                    End If

                End If

                If DocTypeItem.ToUpper() = StringLookup.dc(1078661766) Then

                    Dim TypeProcessCheck As Integer
                    Dim TypeProcessPacking As Integer
                    Dim FixedProcessType1 As Integer
                    Dim FixedProcessType2 As Integer

                    TypeProcessTransOut = IIf(CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078710047)).ToString().Trim() = String.Empty, 0, CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078710047)).ToString())
                    TypeProcessCheck = IIf(CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078658222)).ToString().Trim() = String.Empty, 0, CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078658222)).ToString())
                    TypeProcessPacking = IIf(CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078658237)).ToString().Trim() = String.Empty, 0, CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078658237)).ToString())
                    FixedProcessType1 = 14
                    FixedProcessType2 = 15

                    If DocType = TypeProcessTransOut Then

                        Dim Idproveedor As Integer = CInt(CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078710035)).ToString().Trim)
                        Dim AmountTransOutGrill As Double
                        Dim AmountProp As Double
                        Dim TotQtyTransOut As Double

                        'GET THE AMOUNT OF THE ITEM WHICH HAS SAME ACC LINE AND IT IS IN TRANS OUT
                        Query = String.Format(StringLookup.dc(1078710079), Idproveedor.ToString(), IdItem, CLS_Encabezado.dtEnc.Rows(0).Item(StringLookup.dc(1078709817)))
                        mydataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                        If mydataTable IsNot Nothing AndAlso mydataTable.Rows.Count > 0 Then
                            AmountProp = 0
                            AmountTransOutGrill = 0
                            TotQtyTransOut = 0
                            dr = mydataTable.Rows(0)
                            AmountTransOutGrill = dr.Item(StringLookup.dc(1078657307))

                            DocNumber = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078709805)).ToString().Trim()
                            Query = String.Format(StringLookup.dc(1078706653), Idproveedor.ToString(), IdItem.ToString(), TypeProcessTransOut.ToString(), DocNumber.ToString())
                            ItemsTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                            If ItemsTable IsNot Nothing AndAlso ItemsTable.Rows.Count > 0 Then
                                mydrow = ItemsTable.Rows(0)
                                Try
                                    AmountProp = mydrow.Item(StringLookup.dc(1078657307))
                                Catch
                                    AmountProp = 0
                                End Try
                            End If

                            TotQtyTransOut = AmountTransOutGrill - AmountProp
                            If LineItemLimitQty > TotQtyTransOut Then
                                If TotQtyTransOut <= 0 Then
                                    MsgBox(StringLookup.dc(1078710243), MsgBoxStyle.OkOnly, Nothing)
                                    Return False
                                End If
                                MsgBox(String.Format(StringLookup.dc(1078710223), TotQtyTransOut.ToString()), MsgBoxStyle.OkOnly, Nothing)
                                myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value = TotQtyTransOut
                            End If

                            myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(dr.Item(StringLookup.dc(1078657960)), 5)
                        Else
                            MsgBox(StringLookup.dc(1078706380), MsgBoxStyle.OkOnly, Nothing)
                            Return False
                        End If
                    End If

                    'TYPE OF PACKING SLIPS
                    If DocType = TypeProcessCheck Or DocType = TypeProcessPacking Then

                        Query = String.Format(StringLookup.dc(1078706321), DocIdAGR, IdItem)
                        mydataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)
                        Dim ImportPercent As Double = 0

                        If mydataTable IsNot Nothing AndAlso mydataTable.Rows.Count > 0 Then
                            If myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value.ToString().Trim() = String.Empty Then
                                ImportPercent = CDbl(mydataTable.Rows(0).Item(0).ToString())
                                myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = ImportPercent
                            End If
                        Else
                            Return False
                        End If
                    End If

                    If DocType = FixedProcessType1 Or DocType = FixedProcessType2 Then

                        Dim Idproveedor As Integer = CInt(CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078710035)).ToString().Trim)
                        Dim AmountGrid As Double
                        Dim AmountProp As Double
                        Dim AmountTotal As Double

                        Query = String.Format(StringLookup.dc(1078710079), Idproveedor.ToString(), IdItem, StringLookup.dc(1078706247))
                        mydataTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                        If mydataTable IsNot Nothing AndAlso mydataTable.Rows.Count > 0 Then
                            AmountProp = 0
                            AmountGrid = 0
                            AmountTotal = 0
                            dr = mydataTable.Rows(0)
                            AmountGrid = dr.Item(StringLookup.dc(1078657307))

                            DocNumber = CallByName(CallByName(record, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078709805)).ToString().Trim()
                            Query = String.Format(StringLookup.dc(1078706653), Idproveedor.ToString(), IdItem.ToString(), FixedProcessType1, DocNumber.ToString())
                            ItemsTable = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(Query, CONFIG.SystemConnectionString)

                            If ItemsTable IsNot Nothing AndAlso ItemsTable.Rows.Count > 0 Then
                                mydrow = ItemsTable.Rows(0)
                                Try
                                    AmountProp = mydrow.Item(StringLookup.dc(1078657307))
                                Catch
                                    AmountProp = 0
                                End Try
                            End If

                            AmountTotal = AmountGrid - AmountProp
                            If LineItemLimitQty > AmountTotal Then
                                If AmountTotal <= 0 Then
                                    MsgBox(StringLookup.dc(1078710243), MsgBoxStyle.OkOnly, Nothing)
                                    Return False
                                End If
                                MsgBox(String.Format(StringLookup.dc(1078710223), AmountTotal.ToString()), MsgBoxStyle.OkOnly, Nothing)
                                myGrid.CurrentRow.Cells(StringLookup.dc(1078657307)).Value = AmountTotal
                            End If

                            myGrid.CurrentRow.Cells(StringLookup.dc(1078657960)).Value = Math.Round(dr.Item(StringLookup.dc(1078657960)), 5)
                        Else
                            MsgBox(StringLookup.dc(1078706380), MsgBoxStyle.OkOnly, Nothing)
                            Return False
                        End If
                    End If
                End If

                Return True
            Else
                MessageBox.Show(String.Format(StringLookup.dc(1078706300), StringLookup.dc(1078699481)))
            End If
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.dc(1078706203), ex.Message, Query))
        End Try
    End Function

End Class
