Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports System.Xml

Partial Public Class xBook

#Region "Lista de Custos"
    Private Shared Function SyncNumericFromDatabase(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            Dim _MASTERFIELDNAME As String = String.Empty
            Dim _DT As DataTable
            Dim _MASTERFIELDVALUE As Double
            Dim _SQLTEXT As String = String.Empty
            _MASTERFIELDVALUE = 0

            If Not _MTELA.DataSourceView.CurrentRow Is Nothing And Not _MTELA.DataSourceView.MasterRow Is Nothing Then
                _MASTERFIELDNAME = _MTELA.DataSourceView.CurrentRow.Item(CN_MASTERFIELDNAME).ToString.Trim
                _SQLTEXT = _MTELA.DataSourceView.MasterRow.Item(CN_SQLTEXT).ToString.Trim
            End If

            If Not String.IsNullOrEmpty(_SQLTEXT) Then
                If String.IsNullOrEmpty(_MASTERFIELDNAME) Then _MASTERFIELDNAME = XSELNB
                _DT = Nothing
                _DT = SqlHelper.ExecuteDatatable(Str_SelCusto & _SQLTEXT, CONFIG.SystemConnectionString)
                If (Not _DT Is Nothing) AndAlso (_DT.Rows.Count > 0) Then
                    Select Case _MASTERFIELDNAME
                        Case XSELNB
                            _MASTERFIELDVALUE = _DT.Rows(0).Item(CN_NRBENLST).ToString.Trim
                        Case NRREQUI
                            _MASTERFIELDVALUE = _DT.Rows(0).Item(CN_NRREQUI).ToString.Trim
                        Case NRDOCSL
                            _MASTERFIELDVALUE = _DT.Rows(0).Item(CN_NRDOCSL).ToString.Trim
                    End Select

                    _MTELA.DataSourceView.MasterRow.SetValue(CN_MASTERFIELDVALUE, _MASTERFIELDVALUE)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK012, ex.Message))
        End Try
        Return Nothing
    End Function
#End Region

#Region "Lista de Evento"
    Private Shared Function LoadTextFromDatabase(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            Dim _MASTERFIELDNAME As String = String.Empty
            Dim _DT As DataTable
            Dim _MASTERFIELDVALUE As String
            Dim _SQLTEXT As String = String.Empty

            If Not _MTELA.DataSourceView.CurrentRow Is Nothing Then
                _MASTERFIELDNAME = _MTELA.DataSourceView.CurrentRow.Item(CN_MASTERFIELDNAME).ToString.Trim
                _SQLTEXT = _MTELA.DataSourceView.MasterRow.Item(CN_CDCODIGO).ToString.Trim

                If String.IsNullOrEmpty(_MASTERFIELDNAME) And Not String.IsNullOrEmpty(_SQLTEXT) Then
                    _DT = Nothing
                    _DT = SqlHelper.ExecuteDatatable(Str_SelEvento & _SQLTEXT.Replace("'", "''") & Str_EndEvento, CONFIG.SystemConnectionString)
                    If (Not _DT Is Nothing) AndAlso (_DT.Rows.Count > 0) Then
                        _MASTERFIELDVALUE = String.Empty
                        _MASTERFIELDVALUE = _DT.Rows(0).Item(CN_MASTERFIELDNAME).ToString.Trim

                        _MTELA.DataSourceView.CurrentRow.SetValue(CN_MASTERFIELDNAME, _MASTERFIELDVALUE)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK013, ex.Message))
        End Try
        Return Nothing
    End Function

#End Region

#Region "Códigos do Registro"
    Private Shared Function ApplyRecordCodes(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            If Not _MTELA.BindingSource.Current Is Nothing Then
                Dim _INDCOPIA As String = _MTELA.BindingSource.Current.Item(CN_INDCOPIA).ToString.Trim
                Dim _CODIGO1 As String = _MTELA.BindingSource.Current.Item(CN_CODIGO1).ToString.Trim
                Dim _CODIGO2 As String = _MTELA.BindingSource.Current.Item(CN_CODIGO2).ToString.Trim

                If Not String.IsNullOrEmpty(_INDCOPIA) AndAlso _INDCOPIA.ToString.ToUpper = SIM Then
                    _MTELA.BindingSource.Current.SetValue(CN_DESTINO1, _CODIGO1)
                    _MTELA.BindingSource.Current.SetValue(CN_DESTINO2, _CODIGO2)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK015, ex.Message))
        End Try
        Return Nothing
    End Function
#End Region

#Region "Idade"
    Private Shared Function SetAgeInYears(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            Dim _IDADE As Integer
            Dim _DTNASC As Date

            If Not _MTELA.BindingSource.Current Is Nothing Then
                _DTNASC = _MTELA.BindingSource.Current.Item(CN_DTNASC)
                _IDADE = Date.Today.Year - _DTNASC.Year
                If _DTNASC.Date.AddYears(_IDADE) > Date.Today Then _IDADE -= 1
                _MTELA.BindingSource.Current.SetValue(CN_IDADE, _IDADE)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK016, ex.Message))
        End Try
        Return Nothing
    End Function
#End Region

#Region "Lista de XML Cadastrais - Sicaf"
    Private Shared Function LoadXmlSettingValue(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            Dim _FILENAME As String = _MTELA.Current.Item(XFILNAM).ToString.Trim
            If Not String.IsNullOrEmpty(_FILENAME) Then
                If Not FileIO.FileSystem.FileExists(_FILENAME) Then
                    MessageBox.Show(RS08287 & _FILENAME, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Function
                End If

                Dim _XMLDOC As New XmlDocument()
                _XMLDOC.XmlResolver = Nothing
                _XMLDOC.Load(_FILENAME)
                Dim _XFILNAM As String = _XMLDOC.DocumentElement.SelectSingleNode(crCPFCGC).InnerText
                _MTELA.Current.SetValue(XCPFCGC, _XFILNAM)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK010, ex.Message))
        End Try
    End Function

#End Region

#Region "CTRL+F - PROGRAMAÇÃO DE PAGAMENTO"
    Private Shared Function LoadValueFromCode(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            Dim NRSEIOS As String
            Dim _DT As DataTable
            Dim _SQLTEXT As String
            Dim _NRSEQOS As Double
            Dim _ano As String
            Dim _mes As String
            Dim _Nrrepj2 As Long

            If Not _MTELA.Current Is Nothing Then
                NRSEIOS = _MTELA.Current.Item(XNRSEIOS).ToString.Trim

                If Not String.IsNullOrEmpty(NRSEIOS) Then
                    _ano = Long.Parse(Mid(NRSEIOS, 1, 3), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    _mes = Long.Parse(Mid(NRSEIOS, 5, 3), System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture)
                    _Nrrepj2 = Mid(NRSEIOS, 9, 9)

                    _SQLTEXT = Str_SelBook
                    _SQLTEXT = _SQLTEXT & " WHERE B.Anosei = " & _ano & " And B.Messeq = " & _mes & " And B.Nrrepj2 = " & _Nrrepj2
                    _SQLTEXT &= ConstSql

                    _DT = SqlHelper.ExecuteDatatable(_SQLTEXT, CONFIG.SystemConnectionString)

                    If (Not _DT Is Nothing) AndAlso (_DT.Rows.Count > 0) Then
                        _NRSEQOS = 0
                        _NRSEQOS = _DT.Rows(0)(NRSEQOS)
                        _MTELA.Current.SetValue(XNRSEQOS, _NRSEQOS)
                    End If

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK014, ex.Message))
        End Try
    End Function
#End Region

#Region "CTRL+C TABELA DE CONTAS, ZOOM"
    Private Shared Function LaunchWithCredentials(ByVal _MTELA As Object, ByVal _SPARS As Object) As Boolean
        Try
            If Not _MTELA.Current Is Nothing Then
                Dim SELENTX As String = _MTELA.Current.Item(XSELCTN).ToString.Trim()

                If Not String.IsNullOrEmpty(SELENTX) Then
                    Dim _STREXEC As String = String.Empty
                    _STREXEC = gUsuario.Login & " " & gUsuario.Password & " NRSELENT " & SELENTX
                    Call Shell(LNKACSPG2 & SPC & _STREXEC, AppWinStyle.NormalFocus)
                Else
                    MessageBox.Show(RS08279, String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(MSG_ERRO_RSK011, ex.Message))
        End Try
        Return Nothing
    End Function
#End Region

End Class
