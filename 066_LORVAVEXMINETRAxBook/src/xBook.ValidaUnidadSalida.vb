Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Public Class xBook

    Public Shared Function Inventarios_ValidaUnidadSalida(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean

        Dim dgwDetalle As DataGridView
        Try
            dgwDetalle = CType(ClaveControl, DataGridView)
        Catch
            Return (True)
        End Try


        If Not String.IsNullOrEmpty(dgwDetalle.CurrentRow.Cells("CANTIDAD").Value) AndAlso dgwDetalle.CurrentRow.Cells("CANTIDAD").Value.ToString().Trim() <> String.Empty AndAlso Not String.IsNullOrEmpty(dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value) AndAlso dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value.ToString().Trim() <> String.Empty Then

            Dim Linea As String
            Dim opBookDoc As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658196)))
            opBookDoc.SetNumDocto(1)
            Dim EntradaUnidadMedida As String = ClientForm.odoEncabezado.Fields("UNIDAD").ToString().Trim()
            If EntradaUnidadMedida = String.Empty Or EntradaUnidadMedida = "" Then
                MessageBox.Show("La Factura no contiene ninguna unidad de medida, si continua la unidad de medida de la salida no estara asociada a la factura", String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return True
            End If

            Dim folio As String
            Dim EntradaCriterioIngresoSalida As String

            Try

                EntradaCriterioIngresoSalida = ClientForm.odoEncabezado.Fields("UNIDAD").ToString().Trim()
                folio = ClientForm.odoEncabezado.Fields("folio").ToString().Trim()
                If folio = String.Empty Then
                    folio = ""
                End If
                Dim query As String = String.Format(StringLookup.dc(1078698428), "UNIDAD", EntradaCriterioIngresoSalida)
                Dim total As Double
                Dim Criterio As String
                Try
                    Dim opBookDataset As New CLS_BookDataset("BOOK_GETHEADER", query)
                    Criterio = opBookDataset.HeaderTable.Rows(0)("ConversionCriterioUnidad")
                Catch err As Exception
                    MsgBox(String.Format("Error al obtenenr los datos del detalle {0},{1}", err.Message, query))
                    Return False
                End Try

                If Criterio.ToUpper() = "SI" Then
                    Dim Cantidad As Integer = opBookDoc.dtEnc.Rows(0)("ConversionFactorUnidad")
                    If EntradaCriterioIngresoSalida = Cantidad Then
                        If Not String.IsNullOrEmpty(dgwDetalle.CurrentRow.Cells("CANTIDAD").Value) AndAlso dgwDetalle.CurrentRow.Cells("CANTIDAD").Value.ToString().Trim() <> String.Empty Then

                            Dim CantidadActual As Double
                            Linea = dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value
                            Dim dttFactor As New DataTable

                            dttFactor = SqlHelper.ExecuteDatatable(StringLookup.dc(1078657850), CONFIG.SystemConnectionString)
                            Dim CantidadExcedida As String = String.Empty

                            If dttFactor IsNot Nothing AndAlso dttFactor.Rows.Count > 0 Then
                                If dttFactor.Rows(0)("factor").ToString().Trim() <> String.Empty Then
                                    CantidadExcedida = dttFactor.Rows(0)("factor").ToString().Trim()
                                End If
                            End If

                            total = SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078708330), folio, Linea, EntradaCriterioIngresoSalida), CONFIG.SystemConnectionString)
                            CantidadActual = SqlHelper.ExecuteScalar(String.Format(String.Concat(StringLookup.dc(1078709116), CantidadExcedida, StringLookup.dc(1078657638)), Linea), CONFIG.SystemConnectionString)

                            If Math.Round(CDbl(dgwDetalle.CurrentRow.Cells("CANTIDAD").Value), 4) > Math.Round(CantidadActual + total, 4) Then
                                MsgBox(String.Format("La cantidad de la linea no deberia de ser mayor a {0}" & vbCr, Math.Round(CantidadActual + total, 4)))
                                dgwDetalle.CurrentRow.Cells("CANTIDAD").Value = CantidadActual
                                Return False
                            End If
                        End If
                        Return True
                    End If
                    Return True
                End If

                Return True
            Catch ex As Exception
                MsgBox(String.Format("Error al obtener el criterio de Ingreso-Salida {0}", ex.Message))
                Return True
            End Try


        End If

        Return True

    End Function

    Private Shared Function ValidateAmountAgainstLimit(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim dgwDetalle As DataGridView
        Try
            dgwDetalle = CType(ClaveControl, DataGridView)
        Catch
            Return (True)
        End Try

        Try
            If Not String.IsNullOrEmpty(dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078664048)).Value) AndAlso dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078664048)).Value.ToString().Trim() <> String.Empty Then
                Dim _cantidad As Double = dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078664048)).Value
                Dim _limite As Double = dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078658445)).Value

                If Math.Round(_cantidad, 4) > Math.Round(_limite, 4) Then
                    MsgBox(String.Format(StringLookup.dc(1078707791), Math.Round(_limite, 4)))
                    Return False
                End If
            End If

            Return True

        Catch ex As Exception
            MsgBox(String.Format(StringLookup.dc(1078707291), ex.Message))
        End Try

        Return False
    End Function

    Private Shared Function ConfirmPriceRange(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim query As String
        Dim ldbPrecioPlan As Double
        Dim rs As DataTable
        Dim ldbPrecioPlanMin As Double
        Dim dgwDetalle As DataGridView
        Try
            dgwDetalle = CType(ClaveControl, DataGridView)
        Catch
            Return (True)
        End Try

        Dim sUnidad As String
        Dim ldbPrecioPlanMax As Double
        Dim sControlPlan As String
        Dim sMovimiento As String
        Try
            sMovimiento = dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value
        Catch
            Return (True)
        End Try

        If ClientForm.odoEncabezado IsNot Nothing Then
            query = String.Empty
            sUnidad = ClientForm.odoEncabezado.Fields("UNIDAD").ToString().Trim()
            Dim rsFactor As DataTable

            Try
                Dim sConsulta As String = String.Format(StringLookup.dc(1078698428), "UNIDAD", sUnidad)
                sControlPlan = New CLS_BookDataset("BOOK_GETHEADER", sConsulta).HeaderTable.Rows(0)("ConversionCriterioUnidad")
            Catch ex As Exception
                MsgBox(String.Format(StringLookup.dc(1078707812), ex.Message, query))
                Return (False)
            End Try

            If sControlPlan.ToUpper().Trim() = StringLookup.dc(1078661766) Then
                query = StringLookup.dc(1078657850)
                rsFactor = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)
                query = String.Format(StringLookup.dc(1078657611) & rsFactor.Rows(0)("factor").ToString().Trim() & StringLookup.dc(1078657638), sMovimiento)
                rs = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)

                If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then

                    Try
                        Dim drDetalle As DataRow = rs.Rows(0)
                        ldbPrecioPlan = dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078657960)).Value
                        ldbPrecioPlanMin = CDbl(drDetalle("DESDE_cantidad").ToString())
                        ldbPrecioPlanMax = CDbl(drDetalle("hasta_cantidad").ToString())


                        If ldbPrecioPlan < ldbPrecioPlanMin Or ldbPrecioPlan > ldbPrecioPlanMax Then
                            If ldbPrecioPlan < ldbPrecioPlanMin Then
                                Return MsgBox(String.Format("La existencia es menor al rango: {0} permitido", ldbPrecioPlanMin.ToString), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                            End If

                            Return MsgBox(String.Format("La existencia es mayor al rango: {0} permitido", ldbPrecioPlanMax.ToString), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                        End If
                    Catch ex As Exception
                        MsgBox(String.Concat("Error obteniendo el precio para la existecia:", ex.Message))
                    End Try
                End If
            End If
        End If

        Return True
    End Function

    Private Shared Function CanOverrideLimit(ByVal ClientForm As Object) As Boolean
        Return (False)
    End Function

    Private Shared Function ValidateOutputStock(ByVal ClientForm As Object, ByVal ClaveControl As Object) As Boolean
        Dim query As String
        Dim drDetalle As DataRow
        Dim rs As DataTable
        Dim dgwDetalle As DataGridView
        Try
            dgwDetalle = CType(ClaveControl, DataGridView)
        Catch
            Return (True)
        End Try

        Dim ldbPrecio As Double
        Dim ldbPrecioUnitario As Double
        Dim ldbDiferencia As Double
        Dim sControlPlan As String
        Dim ldbPrecioPlanMin As Double
        Dim rsFactor As DataTable
        Dim sMovimiento As String
        Try
            sMovimiento = dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value
        Catch
            Return (True)
        End Try

        Dim ldbPrecioPlanMax As Double
        Dim sUnidad As String
        Dim ldbTolerancia As Double
        Dim sConsulta As String
        Try
            If Not String.IsNullOrEmpty(dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value) AndAlso dgwDetalle.CurrentRow.Cells("id_MOVIMIENTO").Value.ToString().Trim() <> String.Empty Then
                Try
                    Dim ldbCantidad As Double = dgwDetalle.CurrentRow.Cells("CANTIDAD").Value
                Catch
                End Try

                If ClientForm.odoEncabezado IsNot Nothing Then
                    query = String.Empty
                    sUnidad = ClientForm.odoEncabezado.Fields("UNIDAD").ToString().Trim()

                    Try
                        sConsulta = String.Format(StringLookup.dc(1078698428), "UNIDAD", sUnidad)
                        sControlPlan = New CLS_BookDataset("BOOK_GETHEADER", sConsulta).HeaderTable.Rows(0)("ConversionCriterioUnidad")
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.dc(1078707812), ex.Message, query))
                        Return False
                    End Try

                    If sControlPlan IsNot Nothing AndAlso sControlPlan.ToUpper().Trim() = StringLookup.dc(1078661766) Then
                        Dim opBookDoc As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658196)))
                        opBookDoc.SetNumDocto(1)
                        If opBookDoc.dtEnc.Rows(0)(StringLookup.dc(1078704974)) = "SI" Then
                            query = StringLookup.dc(1078657850)
                            rsFactor = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)
                            query = String.Format(String.Concat(StringLookup.dc(1078657611), rsFactor.Rows(0)("factor").ToString().Trim(), StringLookup.dc(1078657638)), sMovimiento)
                            rs = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)

                            If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                                Try
                                    ldbPrecioPlanMin = 0
                                    ldbPrecioPlanMax = 0
                                    drDetalle = rs.Rows(0)
                                    ldbPrecio = dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078657960)).Value
                                    If Not IsDBNull(drDetalle("DESDE_cantidad")) Then
                                        ldbPrecioPlanMin = CDbl(drDetalle("DESDE_cantidad").ToString())
                                    End If
                                    If Not IsDBNull(drDetalle("hasta_cantidad")) Then
                                        ldbPrecioPlanMax = CDbl(drDetalle("hasta_cantidad").ToString())
                                    End If

                                    If ldbPrecio < ldbPrecioPlanMin Or ldbPrecio > ldbPrecioPlanMax Then
                                        If ldbPrecio < ldbPrecioPlanMin Then
                                            If MsgBox(String.Format("La existencia es menor al rango: {0} permitido", ldbPrecioPlanMin.ToString), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                                If CType(gUsuario, CLS_ELEMENTO).Nivel <> 1 Then
                                                    Return CanOverrideLimit(ClientForm)
                                                End If
                                                Return True
                                            End If
                                            Return False
                                        End If

                                        If MsgBox(String.Format("La existencia es mayor al rango: {0} permitido", ldbPrecioPlanMax.ToString), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            If CType(gUsuario, CLS_ELEMENTO).Nivel <> 1 Then
                                                Return CanOverrideLimit(ClientForm)
                                            End If
                                            Return True
                                        End If
                                        Return False
                                    End If
                                Catch ex As Exception
                                    MsgBox(String.Concat("Error obteniendo el precio para la existecia:", ex.Message))
                                End Try
                            End If
                        End If
                    End If

                    Try
                        query = StringLookup.dc(1078657850)
                        rsFactor = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)
                        query = String.Format(String.Concat(StringLookup.dc(1078657611), rsFactor.Rows(0)("factor").ToString().Trim(), StringLookup.dc(1078657638)), sMovimiento)
                        rs = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)

                        If rs IsNot Nothing AndAlso rs.Rows.Count > 0 Then
                            drDetalle = rs.Rows(0)
                            Try
                                ldbPrecioUnitario = CDbl(drDetalle(StringLookup.dc(1078707043)).ToString())
                                If CDbl(drDetalle(StringLookup.dc(1078712787)).ToString()) > 0 Then
                                    ldbPrecioUnitario = CDbl(drDetalle(StringLookup.dc(1078712768)).ToString()) / CDbl(drDetalle(StringLookup.dc(1078712787)).ToString())
                                End If
                            Catch
                                ldbPrecioUnitario = 0
                            End Try
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.dc(1078712817), ex.Message, query))
                        Return False
                    End Try

                    Try
                        If sControlPlan IsNot Nothing AndAlso sControlPlan.ToUpper().Trim() = StringLookup.dc(1078661766) AndAlso ldbPrecioUnitario > 0 Then
                            Dim opBookDocTolerancia As New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.dc(1078658196)))
                            opBookDocTolerancia.SetNumDocto(1)
                            ldbTolerancia = opBookDocTolerancia.dtEnc.Rows(0)(StringLookup.dc(1078704718))
                            ldbPrecio = dgwDetalle.CurrentRow.Cells(StringLookup.dc(1078657960)).Value
                            ldbDiferencia = (ldbPrecio - ldbPrecioUnitario) * 100 / ldbPrecio
                            ldbDiferencia = IIf(ldbDiferencia >= 0, ldbDiferencia, ldbDiferencia * -1)
                            If ldbDiferencia > ldbTolerancia Then
                                Return MsgBox(String.Format(StringLookup.dc(1078712736), Math.Round(ldbPrecioUnitario, 5).ToString()), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                            End If
                        End If
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.dc(1078712678), ex.Message, query))
                        Return False
                    End Try
                End If

                Return True
            End If

            MessageBox.Show(String.Format(StringLookup.dc(1078712524), StringLookup.dc(1078699481)))
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.dc(1078712553), ex.Message))
        End Try

        Return False
    End Function

End Class
