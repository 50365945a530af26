Option Explicit On
Imports System.Windows.Forms

Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess


Partial Public Class xBook

#Region "VALIDADORES"

    Private Shared Function ValidatePersonaFisicaRfcWithHyphen(ByVal oForm As Object) As Boolean
        Try
            If CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty Then
                If Not (CLS_RegEx.IsRFCValidPersonaFisica_Guion(CStr(CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get)))) Then
                    MsgBox(StringLookup.dc(1078695018))
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(StringLookup.dc(1078694426) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Shared Function ValidateRfc(ByVal oForm As Object) As Boolean
        Try
            If CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty Then
                If Not (CLS_RegEx.IsRFCValid(CStr(CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get)))) Then
                    MsgBox(StringLookup.dc(1078694961))
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(StringLookup.dc(1078695927) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Function

    Private Shared Function SaveRecordFromControls(ByVal oForm As Object, ByVal oTable As Object) As Boolean
        Dim sMonRef As String = String.Empty
        Dim sTipCam As String = String.Empty
        Dim FecInicial As String = String.Empty
        Dim FecFinal As String = String.Empty
        Dim oCtrl As Object
        Dim sdt As DataTable
        Dim sdtoTable As DataTable
        Dim sdr As DataRow
        Dim objCtrl As Object
        Try
            If Not Mod_Global.gConfig Is Nothing AndAlso CONFIG.SystemConnectionString <> String.Empty Then
                sdt = SqlHelper.ExecuteDatatable(StringLookup.dc(1078695823), CONFIG.SystemConnectionString)
                If Not sdt Is Nothing AndAlso sdt.Rows.Count > 0 AndAlso sdt.Rows(0)(StringLookup.dc(1078657652)).ToString.Trim <> String.Empty Then
                    sdtoTable = SqlHelper.ExecuteDatatable(StringLookup.dc(1078657611) & sdt.Rows(0)(StringLookup.dc(1078657652)).ToString.Trim & StringLookup.dc(1078695616), CONFIG.SystemConnectionString)
                    If Not sdtoTable Is Nothing AndAlso sdtoTable.Rows.Count > 0 Then
                        sdr = sdtoTable.Rows(0)
                        If Not oForm Is Nothing Then
                            For Each oCtrl In CallByName(CallByName(oForm, StringLookup.dc(1078695654), CallType.Get), StringLookup.dc(1078695570), CallType.Get)
                                If Not CType(oCtrl, Control).Tag Is Nothing AndAlso GetType(String).Equals(CType(oCtrl, Control).Tag.GetType) AndAlso _
                                    (CBool(CType(oCtrl, Control).Tag = StringLookup.dc(1078695557)) OrElse CBool(CType(oCtrl, Control).Tag = StringLookup.dc(1078665053)) OrElse _
                                    CBool(CType(oCtrl, Control).Tag = StringLookup.dc(1078695609)) OrElse CBool(CType(oCtrl, Control).Tag = StringLookup.dc(1078695597))) Then

                                    objCtrl = CallByName(CallByName(CallByName(oCtrl, StringLookup.dc(1078695518), CallType.Get), StringLookup.dc(1078657253), CallType.Get), StringLookup.dc(1078695501), CallType.Get)
                                    If objCtrl = sdr(StringLookup.dc(1078695551)).ToString.Trim.ToUpper Then

                                        Try
                                            FecInicial = (CType(CallByName(oCtrl, StringLookup.dc(1078695531), CallType.Get), DateTimePicker)).Value.ToString(StringLookup.dc(1078695444))
                                        Catch
                                            Throw
                                        End Try

                                    Else
                                        If objCtrl = sdr(StringLookup.dc(1078695429)).ToString.Trim.ToUpper Then
                                            Try
                                                sMonRef = CStr(CallByName(CallByName(CallByName(oCtrl, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get))
                                            Catch
                                                Throw
                                            End Try
                                        Else
                                            If objCtrl = sdr(StringLookup.dc(1078695471)).ToString.Trim.ToUpper Then
                                                Try
                                                    FecFinal = (DateAdd(DateInterval.Second, 1, CType(CallByName(oCtrl, StringLookup.dc(1078700505), CallType.Get), DateTimePicker).Value)).ToString(StringLookup.dc(1078700482))
                                                    Dim oCt As Control = oCtrl
                                                Catch
                                                    Throw
                                                End Try
                                            Else
                                                If objCtrl = sdr(StringLookup.dc(1078700533)).ToString.Trim.ToUpper Then
                                                    Try
                                                        sTipCam = (CType(CallByName(oCtrl, StringLookup.dc(1078700505), CallType.Get), DateTimePicker)).Value.ToString(StringLookup.dc(1078700482))
                                                    Catch
                                                        Throw
                                                    End Try
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    End If

                    If FecInicial.Trim = String.Empty OrElse sMonRef.Trim = String.Empty OrElse _
                        FecFinal.Trim = String.Empty OrElse sTipCam.Trim = String.Empty Then
                        Return True
                    End If

                    sdtoTable = SqlHelper.ExecuteDatatable(StringLookup.dc(1078700513) & sdr(StringLookup.dc(1078700390)) & StringLookup.dc(1078700308), CONFIG.SystemConnectionString)
                    If Not sdtoTable Is Nothing AndAlso sdtoTable.Rows.Count > 0 AndAlso sdtoTable.Rows(0)(StringLookup.dc(1078657652)).ToString.Trim <> String.Empty Then
                        Dim sdtGuardar As DataTable
                        Dim oIdForma As Object = CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get)
                        Dim iIdForma As Integer = 0
                        If CBool(oIdForma <> String.Empty AndAlso IsNumeric(oIdForma)) Then
                            iIdForma = CInt(oIdForma)
                        End If
                        sdtGuardar = SqlHelper.ExecuteDatatable(StringLookup.dc(1078657611) & sdtoTable.Rows(0)(StringLookup.dc(1078657652)).ToString.Trim & StringLookup.dc(1078700321) & sdr(StringLookup.dc(1078700227)).ToString.Trim & StringLookup.dc(1078700269) & Replace(sMonRef, "'", "''") & StringLookup.dc(1078700256) & sdr(StringLookup.dc(1078695551)).ToString.Trim & StringLookup.dc(1078700165) & FecInicial & StringLookup.dc(1078700192) & sdr(StringLookup.dc(1078700159)).ToString.Trim & _
                        StringLookup.dc(1078700137) & FecFinal & StringLookup.dc(1078700048) & sTipCam & StringLookup.dc(1078700034) & sdr(StringLookup.dc(1078700067)).ToString.Trim & StringLookup.dc(1078700137) & FecFinal & StringLookup.dc(1078700048) & sTipCam & StringLookup.dc(1078701007) & _
                        IIf(iIdForma > 0, _
                        StringLookup.dc(1078700996) & iIdForma.ToString(System.Globalization.CultureInfo.InvariantCulture), String.Empty) & StringLookup.dc(1078701039), CONFIG.SystemConnectionString)
                        If Not sdtGuardar Is Nothing AndAlso sdtGuardar.Rows.Count > 0 Then
                            System.Windows.Forms.MessageBox.Show(StringLookup.dc(1078701031), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            For Each oCtrl In CallByName(CallByName(oForm, StringLookup.dc(1078695654), CallType.Get), StringLookup.dc(1078695570), CallType.Get)
                                If Not CType(oCtrl, Control).Tag Is Nothing AndAlso GetType(String).Equals(CType(oCtrl, Control).Tag.GetType) AndAlso _
                                CType(oCtrl, Control).Tag = StringLookup.dc(1078695557) AndAlso _
                                CallByName(oCtrl, StringLookup.dc(1078695518), CallType.Get).ToString.Trim.ToUpper = sdr(StringLookup.dc(1078695429)).ToString.Trim.ToUpper Then
                                    CallByName(CallByName(oCtrl, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, String.Empty)
                                End If
                            Next

                            SaveRecordFromControls = False
                            Exit Function
                        End If
                    End If
                End If
            Else
                System.Windows.Forms.MessageBox.Show(StringLookup.dc(1078700874), StringLookup.dc(1078700810), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

            SaveRecordFromControls = True
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(StringLookup.dc(1078700859) & ex.TargetSite.Name & StringLookup.dc(1078689782) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)

            SaveRecordFromControls = True
        End Try

    End Function

    Private Shared Function CheckDuplicateRecord(ByVal oForm As Object, ByVal oTable As Object) As Boolean
        Dim bValido As Boolean = True
        Try
            If Not String.IsNullOrEmpty(CStr(CallByName(CallByName(CallByName(oTable, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get))) AndAlso _
                (CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078660741), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get) = String.Empty Or _
                CallByName(CallByName(CallByName(oForm, StringLookup.dc(1078660741), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078657253), CallType.Get) = StringLookup.dc(1078657395)) Then
                Dim sCampoInc As String = CStr(CallByName(CallByName(oTable, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get))
                Dim sdt As DataTable = SqlHelper.ExecuteDatatable(String.Format(StringLookup.dc(1078700746), Replace(sCampoInc, "'", "''")), CONFIG.SystemConnectionString)
                If Not sdt Is Nothing AndAlso sdt.Rows.Count > 0 Then
                    System.Windows.Forms.MessageBox.Show(StringLookup.dc(1078700690), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    bValido = False
                End If
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(String.Format(StringLookup.dc(1078700623), ex.Message))
        End Try
        Return bValido

    End Function

#End Region


End Class
