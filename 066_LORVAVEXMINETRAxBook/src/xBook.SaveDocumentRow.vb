Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports System.Console
Imports System.Math
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Windows.Forms
Partial Public Class xBook


#Region "VALORH"

    Private Shared Function SaveDocumentRow(ByVal argdg As Object, ByVal argdgv As Object) As Boolean
        ' REALIZA TODAS LAS VALIDACIONE DE LA COLUMNA VALORH
        Dim BDA As String ' Variable para almacenar las consultas a la base de datos
        Dim dt As DataTable ' Variable para almacenar las tablas resultantes
        Dim dgv As DataGridView ' Variable en la qué se almacena la DataGridView actual
        Dim Num_Cta As String ' Almacena el número de cuenta de la fila actual
        Dim CampoContable As String ' Almacena el campo contable
        Dim DTS As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
        Dim bookdoc As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document

        Dim Num_DctoCtb As String = String.Empty ' Almacena el número de documento contable
        Dim GET_VAL_ANT As Double = Nothing ' Almacena el numero de valor anterior
        Dim GET_VAL_SIG As Double = Nothing ' Almacena el numero de VALOR ACTUAL

        BDA = String.Empty ' Inicializa la consulta a la base de datos vacia
        CampoContable = String.Empty ' Inicializa el campo contable en blanco

        Try
            dgv = argdgv   ' Almacena la  DataGridView actual
        Catch
            Return True   ' Si hay error la funcion regresa un valor True
        End Try
        bookdoc = New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.GetString(1078657448)))
        bookdoc.SetNumDocto(1)
        Dim dtLibro As DataTable
        Dim CurrentRow2 As Double
        Dim obJCtaByP As String


        obJCtaByP = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078698448)).ToString.Trim()


        If obJCtaByP = String.Empty Or obJCtaByP = StringLookup.GetString(1078657395) Then ' obvia la validacion y sale

            MessageBox.Show(StringLookup.GetString(1078698490), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True   ' Regresa un valor True
        End If
        Try
            If Not String.IsNullOrEmpty(dgv.CurrentRow.Cells(StringLookup.GetString(1078657314)).Value) AndAlso dgv.CurrentRow.Cells(StringLookup.GetString(1078657314)).Value.ToString.Trim <> String.Empty Then
                ' Obtiene el número de cuenta de la fila Actual y lo guarda
                Num_Cta = dgv.CurrentRow.Cells(StringLookup.GetString(1078657314)).Value
                Try
                    CurrentRow2 = dgv.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value
                Catch
                End Try

                If CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get) IsNot Nothing Then

                    obJCtaByP = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078698448)).ToString.Trim()
                    Dim CtaAuxVacia As Boolean = (CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078698380)).ToString.Trim() = String.Empty)

                    Dim ConsultaLibro As String = String.Format(StringLookup.GetString(1078698428), StringLookup.GetString(1078698448), obJCtaByP)
                    DTS = New CLS_BookDataset(StringLookup.GetString(1078698412), ConsultaLibro)
                    Try
                        If (DTS Is Nothing) OrElse (DTS.HeaderTable.Rows.Count <= 0) Then
                            Throw New System.Exception(String.Format(StringLookup.GetString(1078698324), obJCtaByP))
                        End If
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.GetString(1078698265), ex.Message, ConsultaLibro), MsgBoxStyle.OkOnly)
                        Return False
                    End Try

                    If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078658501)), True) = 0 Then
                        BDA = StringLookup.GetString(1078657850)
                        dt = SqlHelper.ExecuteDatatable(BDA, CONFIG.SystemConnectionString)
                        If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                            If dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim <> String.Empty Then CampoContable = dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim
                        End If
                        BDA = String.Format(StringLookup.GetString(1078698185) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        Num_DctoCtb = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                        dgv.CurrentRow.Cells(StringLookup.GetString(1078698216)).Value = Num_DctoCtb
                    End If

                    If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078657361)), True) = 0 Then
                        BDA = StringLookup.GetString(1078657850)
                        dt = SqlHelper.ExecuteDatatable(BDA, CONFIG.SystemConnectionString)
                        If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                            If dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim <> String.Empty Then CampoContable = dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim
                        End If
                        BDA = String.Format(StringLookup.GetString(1078698185) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        Num_DctoCtb = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                        dgv.CurrentRow.Cells(StringLookup.GetString(1078698216)).Value = Num_DctoCtb

                        ' Obtiene el valor anterior
                        BDA = String.Format(StringLookup.GetString(1078698134) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        GET_VAL_ANT = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)

                        dgv.CurrentRow.Cells(StringLookup.GetString(1078657594)).Value = GET_VAL_ANT

                        ' Obtiene el valor siguiente
                        BDA = String.Format(StringLookup.GetString(1078698160) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        GET_VAL_SIG = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)

                        dgv.CurrentRow.Cells(StringLookup.GetString(1078658527)).Value = GET_VAL_SIG
                    End If

                    If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078658422)), True) = 0 Then
                        Dim strValorDebito As String = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078698062)).ToString.Trim()
                        If (strValorDebito = String.Empty) Or (strValorDebito = String.Empty) Then 'obvia la validacion y sale
                            MsgBox(StringLookup.GetString(1078698107), MsgBoxStyle.OkOnly)
                            Return False   ' Regresa un valor False
                        End If
                        BDA = StringLookup.GetString(1078657850)
                        dt = SqlHelper.ExecuteDatatable(BDA, CONFIG.SystemConnectionString)
                        If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) Then
                            If dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim <> String.Empty Then CampoContable = dt.Rows(0).Item(StringLookup.GetString(1078657652)).ToString.Trim
                        End If

                        BDA = String.Format(StringLookup.GetString(1078698185) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        Num_DctoCtb = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                        dgv.CurrentRow.Cells(StringLookup.GetString(1078698216)).Value = Num_DctoCtb

                        'Obtenemos la descripcion de la cuenta
                        Dim DTS1 As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_BookDataset
                        DTS1 = New CLS_BookDataset(StringLookup.GetString(1078698003), StringLookup.GetString(1078698042) & Num_Cta.Replace("'", "''") & StringLookup.GetString(1078698018) & strValorDebito & StringLookup.GetString(1078698948))
                        If (DTS1 Is Nothing) OrElse (DTS1.HeaderTable.Rows.Count <= 0) Then ' Error in Dataset
                        Else ' Datset Load Ok!
                            dgv.CurrentRow.Cells(StringLookup.GetString(1078657960)).Value = DTS1.HeaderTable.Rows(0).Item(StringLookup.GetString(1078699004))
                        End If
                        Dim LoadType As Integer = If(String.IsNullOrWhiteSpace(CallByName(CallByName(argdg, StringLookup.GetString(1078660741), CallType.Get), StringLookup.GetString(1078660789), CallType.Get)), 0, CInt(CallByName(CallByName(argdg, StringLookup.GetString(1078660741), CallType.Get), StringLookup.GetString(1078660789), CallType.Get)))
                        ' Load Balance
                        If LoadType = 0 Then ' Get Partial
                            BDA = String.Format(StringLookup.GetString(1078698134) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                            GET_VAL_ANT = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                        Else ' Get All
                            Dim strFiltCta As String = CallByName(argdg, StringLookup.GetString(1078698985), CallType.Get).ToString
                            Dim Tabla_Documento As String = String.Empty
                            BDA = String.Format(StringLookup.GetString(1078698906), strFiltCta)
                            dt = SqlHelper.ExecuteDatatable(BDA, CONFIG.SystemConnectionString)
                            If (dt IsNot Nothing) AndAlso (dt.Rows.Count > 0) AndAlso (dt.Rows(0).Item(StringLookup.GetString(1078698800)).ToString.Trim <> String.Empty) Then
                                Tabla_Documento = dt.Rows(0).Item(StringLookup.GetString(1078698800)).ToString.Trim
                                Dim ValorCelda As String = dgv.CurrentRow.Cells(StringLookup.GetString(1078698786)).Value.ToString
                                BDA = String.Format(StringLookup.GetString(1078698710), Tabla_Documento, LoadType, ValorCelda.Replace("'", "''"))
                                dtLibro = SqlHelper.ExecuteDatatable(BDA, CONFIG.SystemConnectionString)
                                If (dtLibro IsNot Nothing) AndAlso (dtLibro.Rows.Count > 0) Then
                                    Dim CtaLibro As String = dtLibro.Rows(0).Item(StringLookup.GetString(1078674666)).ToString.Trim
                                    If Num_Cta = CtaLibro Then
                                        GET_VAL_ANT = CDbl(dtLibro.Rows(0).Item(StringLookup.GetString(1078698686)).ToString.Trim)
                                    End If
                                Else
                                    BDA = String.Format(StringLookup.GetString(1078698134) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                                    GET_VAL_ANT = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                                End If
                            End If
                        End If

                        dgv.CurrentRow.Cells(StringLookup.GetString(1078657594)).Value = GET_VAL_ANT
                        ' Obtiene el valor siguiente
                        BDA = String.Format(StringLookup.GetString(1078698160) & CampoContable & StringLookup.GetString(1078657638), Num_Cta.Replace("'", "''"))
                        GET_VAL_SIG = SqlHelper.ExecuteScalar(BDA, CONFIG.SystemConnectionString)
                        dgv.CurrentRow.Cells(StringLookup.GetString(1078658527)).Value = GET_VAL_SIG

                    End If
                    Dim DocCampoContDebito As String = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657349)).ToString.Trim()

                    Try


                        For Each R As DataGridViewRow In dgv.Rows


                            If (R.Index <> dgv.CurrentRow.Index) AndAlso (Not IsDBNull(R.Cells(StringLookup.GetString(1078657314)).Value)) AndAlso (R.Cells(StringLookup.GetString(1078657314)).Value = Num_Cta) Then

                                If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078658422)), True) = 0 AndAlso DocCampoContDebito <> StringLookup.GetString(1078657395) Then
                                    WriteDocumentTotals(argdg, argdgv)
                                    Return True
                                End If

                                MsgBox(String.Format(StringLookup.GetString(1078698672), Num_Cta), MsgBoxStyle.OkOnly)
                                Return False

                            End If

                        Next
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.GetString(1078698561), ex.Message, BDA), MsgBoxStyle.OkOnly)
                        Return False
                    End Try


                    If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078658422)), True) = 0 Then
                        WriteDocumentTotals(argdg, argdgv)
                    End If

                    If String.Compare(DTS.HeaderTable.Rows(0).Item(StringLookup.GetString(1078698448)), bookdoc.dtEnc.Rows(0).Item(StringLookup.GetString(1078657361)), True) = 0 Then
                        WriteDocumentTotals(argdg, argdgv)
                    End If


                    Return True   ' Regresa un valor True
                End If

                MessageBox.Show(String.Format(StringLookup.GetString(1078698550), StringLookup.GetString(1078699481)))
            End If
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078699506), ex.Message, BDA), MsgBoxStyle.OkOnly)
        End Try
    End Function

#End Region

#Region "Validar Debito"

    Private Shared Function ApplyAmountFromRow(ByVal argdg As Object, ByVal argdgv As Object) As Boolean
        Dim dgv As DataGridView
        Try
            dgv = argdgv
        Catch
            Return True
        End Try

        Try
            Dim dt, ds As New DataTable
            Dim StrValorDebito As String
            Dim DTA As String
            Dim GET_VAL_SIG As Double

            StrValorDebito = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657470)).ToString.Trim()
            DTA = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657349)).ToString.Trim()
            Dim BookDctoLoad As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
            BookDctoLoad = New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.GetString(1078657448)))
            BookDctoLoad.SetNumDocto(1)

            ' Vericamos que la cuenta esta dentro de los valores de Debito 2 y tipo de documento
            If (BookDctoLoad.dtEnc IsNot Nothing) AndAlso (BookDctoLoad.dtEnc.Rows.Count > 0) AndAlso (BookDctoLoad.dtEnc.Rows(0).Item(StringLookup.GetString(1078657361)) = StrValorDebito) AndAlso (Not String.IsNullOrEmpty(dgv.CurrentRow.Cells(StringLookup.GetString(1078657939)).Value)) AndAlso dgv.CurrentRow.Cells(StringLookup.GetString(1078657939)).Value.ToString.Trim <> String.Empty Then
                'Obtiene los valores para almacenar en las variables
                Dim GET_VALD As Double = 0 ' Valor Anterior
                Dim GET_VALA As Double = 0 ' Valor Actual
                Dim GET_VALS As Double = 0

                GET_VAL_SIG = 0
                GET_VALD = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658471)).Value)
                GET_VALA = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658373)).Value)
                GET_VALS = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658445)).Value)
                'Obtiene el valor ingresado se guarda en la variable GET_VAL_SIG
                GET_VAL_SIG = dgv.CurrentRow.Cells(StringLookup.GetString(1078657939)).Value
                If GET_VAL_SIG < 0 Then
                    MsgBox(StringLookup.GetString(1078699398), MsgBoxStyle.OkOnly)
                    Return False
                End If
                If DTA = StringLookup.GetString(1078657395) Then
                    dgv.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value = GET_VAL_SIG
                End If
            End If

            Return True

        Catch ex As Exception

            MsgBox(String.Format(StringLookup.GetString(1078699339), ex.Message), MsgBoxStyle.OkOnly)
        End Try

    End Function

#End Region

#Region "Validar Crédito"

    Private Shared Function ValidateRowLimits(ByVal argdg As Object, ByVal argdgv As Object) As Boolean
        Dim dgv As DataGridView

        Try
            dgv = argdgv
        Catch
            Return True
        End Try

        Try
            Dim dt, ds As New DataTable
            Dim BookDctoLoad As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book_Document
            Dim StrValorDebito As String

            StrValorDebito = CallByName(CallByName(argdg, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078657470)).ToString.Trim()

            BookDctoLoad = New CLS_Book_Document(New CLS_Book().GetBook(StringLookup.GetString(1078657448)))
            BookDctoLoad.SetNumDocto(1)
            If (BookDctoLoad.dtEnc IsNot Nothing) AndAlso (BookDctoLoad.dtEnc.Rows.Count > 0) AndAlso (BookDctoLoad.dtEnc.Rows(0).Item(StringLookup.GetString(1078658501)) = StrValorDebito) AndAlso dgv.Columns(StringLookup.GetString(1078658550)).Visible AndAlso (Not String.IsNullOrEmpty(dgv.CurrentRow.Cells(StringLookup.GetString(1078663311)).Value)) AndAlso (dgv.CurrentRow.Cells(StringLookup.GetString(1078663311)).Value.ToString.Trim <> String.Empty) AndAlso (Not String.IsNullOrEmpty(dgv.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value)) AndAlso (dgv.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value.ToString.Trim <> String.Empty) Then
                'Obtiene los valores para almacenar en las variables
                Dim vs As Double = 0
                Dim vh As Double = 0
                Dim minimo As Double = 0
                Dim maximo As Double = 0
                Dim va As Double = 0

                vh = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658550)).Value)
                va = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658445)).Value)
                vs = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078663311)).Value)
                If vs < 0 Then
                    MsgBox(StringLookup.GetString(1078699287), MsgBoxStyle.OkOnly)
                    Return False
                End If
                minimo = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658471)).Value)
                maximo = CDbl(dgv.CurrentRow.Cells(StringLookup.GetString(1078658373)).Value)
                If minimo > 0 AndAlso maximo > 0 Then
                    If vs + (va - vh) < minimo Then
                        MsgBox(StringLookup.GetString(1078699227) & (minimo - (va - vh)).ToString & StringLookup.GetString(1078699261), MsgBoxStyle.OkOnly)
                    End If
                    If vs + (va - vh) > maximo Then
                        MsgBox(StringLookup.GetString(1078699227) & (maximo - (va - vh)).ToString & StringLookup.GetString(1078699158), MsgBoxStyle.OkOnly)
                    End If
                End If
                dgv.CurrentRow.Cells(StringLookup.GetString(1078663395)).Value = vs

            End If
            Return True
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078699185), ex.Message), MsgBoxStyle.OkOnly)
        End Try
    End Function
#End Region

End Class
