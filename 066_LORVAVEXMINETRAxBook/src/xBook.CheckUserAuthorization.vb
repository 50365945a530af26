Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.Classes
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer


Partial Public Class xBook
    Private Shared Function CheckUserAuthorization(ByVal objCells As Object, ByVal objSend As Object) As Boolean
        Try
            If String.IsNullOrEmpty(CStr(CallByName(CallByName(objCells, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699553)))) Then
                Return True
            End If

            Dim strCodigo As String = CallByName(CallByName(objCells, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699553)).ToString().Trim()
            Dim Usuario As String = [GLOBAL].gUsuario.Login
            Dim Headertablename As String

            Dim s As New CLS_MAESTRA
            s.ConnectionString = [GLOBAL].CONFIG.CONN_STRING_BOOK
            Headertablename = s.GetHeaderTableName("Book")

            If String.IsNullOrEmpty(Headertablename) Then Return True

            Dim SQL As String

            SQL = String.Format("SELECT * FROM T_USER_TABLES WHERE TableName = '{0}'", Replace(Headertablename, "'", "''"))

            Dim Permisos As New DataTable

            Permisos = SqlHelper.ExecuteDatatable(SQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)
            If Permisos Is Nothing OrElse Permisos.Rows.Count <= 0 Then Return True

            SQL = String.Format("SELECT * FROM T_USER_TABLES WHERE TableName = '{0}' AND Usuario = '{1}'", Replace(Headertablename, "'", "''"), Replace(Usuario, "'", "''"))
            Permisos = SqlHelper.ExecuteDatatable(SQL, [GLOBAL].CONFIG.CONN_STRING_BOOK)

            Dim Existe As Boolean = False
            For Each row As DataRow In Permisos.Rows
                If row.Item("BookNumber").ToString() = strCodigo Then
                    Existe = True
                End If
            Next

            If Existe Then
                Return True
            Else
                MessageBox.Show("El Usuario: " + Usuario + ", no tiene permitido el acceso a este Libro.", "xBook", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return False
            End If

        Catch ex As Exception
            MsgBox(String.Format("Error al tratar de ejecutar la validación del Libro. Mensaje del Sistema: {0}", ex.Message))
        End Try
    End Function

    Private Shared Function ValidateDocumentSequence(ByVal objContext As Object, ByVal objSend As Object) As Boolean

        Try
            Dim strAutorizador As String = String.Empty
            Dim strSegunda As String = String.Empty
            Dim strDocument As String = String.Empty
            Dim intNumdoc As Integer = 0

            strDocument = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, "BookNumber").ToString().Trim()
            strAutorizador = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, "BookRevisorRegister").ToString().Trim()
            strSegunda = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, "BookRevisorRegister2").ToString().Trim()
            intNumdoc = 0

            Dim neBook As New CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("Book"))
            neBook.SetNumDocto(1)

            If Not neBook.dtEnc Is Nothing AndAlso neBook.dtEnc.Rows.Count > 0 Then
                If neBook.dtEnc.Rows(0)("Revision") = strDocument Then

                    If CallByName(CallByName(CallByName(objContext, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get) <> String.Empty Then intNumdoc = Convert.ToInt32(CallByName(CallByName(CallByName(objContext, StringLookup.GetString(1078658059), CallType.Get), StringLookup.GetString(1078658107), CallType.Get), StringLookup.GetString(1078657253), CallType.Get))
                    If intNumdoc > 0 And Not strSegunda = "AUTOR" Then
                        Dim eBook2 As New CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("Book"))
                        eBook2.SetNumDocto(intNumdoc)
                        If Not eBook2.dtEnc Is Nothing AndAlso eBook2.dtEnc.Rows.Count > 0 Then

                            If eBook2.dtEnc.Rows(0)("BookRevisorRegister").ToString().Trim() = strAutorizador Then
                                MsgBox("El Usuario que elaboró el Libro no puede revisar el mismo." & eBook2.dtEnc.Rows(0)("BookRevisorRegister"))
                                Return False
                            End If
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            MsgBox(String.Format("El objeto Cell no ha sido instaciado.  Mensaje del Sistema: {0}", ex.Message))
        End Try


    End Function

    Private Shared Function RefreshRowHeaderValue(ByVal objContext As Object, ByVal objSend As Object) As Boolean

        Dim objData As System.Windows.Forms.DataGridView
        Dim intActual As Integer = 0
        Dim strCodigo As String = String.Empty

        Try
            objData = objSend

        Catch ex As Exception
            Return True

        End Try

        Try
            intActual = objData.CurrentRow.Cells("ID").Value.ToString()
            strCodigo = objData.CurrentRow.Cells("Material_Service_SAP").Value.ToString
        Catch ex As Exception
            Return True

        End Try

        Try
            Dim strAutorizador As String = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, "BookNumber").ToString().Trim()
            Dim eBook As New CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("Book"))
            eBook.SetNumDocto(1)


            If eBook.dtEnc IsNot Nothing AndAlso eBook.dtEnc.Rows.Count > 0 AndAlso eBook.dtEnc.Rows(0)("Revision").ToString() = strAutorizador Then

                If Not String.IsNullOrEmpty(objData.CurrentRow.Cells("Material_Service_SAP").Value) AndAlso Not objData.CurrentRow.Cells("Material_Service_SAP").Value.ToString().Trim() = String.Empty AndAlso Not String.IsNullOrEmpty(objData.CurrentRow.Cells("ID").Value) AndAlso Not objData.CurrentRow.Cells("ID").Value.ToString.Trim = String.Empty Then

                    Dim strRevision As String = String.Empty

                    Dim strRevision2 As String = String.Empty

                    strRevision = SqlHelper.ExecuteScalar(String.Format(StringLookup.GetString(1078704244), "BookRevision", "Book"), [GLOBAL].CONFIG.SystemConnectionString)
                    strRevision2 = CStr(SqlHelper.ExecuteScalar(String.Format("select Revision From CatalogVersion where Codigo = '{0}' and  Linea = '{1}'", strRevision.ToString(), intActual), [GLOBAL].CONFIG.SystemConnectionString))

                    Dim catBook As New CLS_BookDataset("Book", String.Format("Select * from Book where ID = '{0}' and BookRevision = '{1}' AND BookStatus = '2'", Replace(strCodigo, "'", "''"), Replace(strRevision2, "'", "''")))

                    Dim DBValue As Double = 0
                    If Not catBook.HeaderTable Is Nothing AndAlso catBook.HeaderTable.Rows.Count > 0 AndAlso catBook.HeaderTable.Rows(0)("BookTotal") <> 0 Then
                        DBValue = catBook.HeaderTable.Rows(0)("BookTotal")
                        objData.Rows(objData.CurrentRow.Index).Cells("Total").Value = DBValue
                    Else
                        objData.Rows(objData.CurrentRow.Index).Cells("Total").Value = DBNull.Value
                    End If
                End If
            End If

            Return True

        Catch ex As Exception
            MsgBox(String.Format("El objeto Cell no ha sido instaciado.  Mensaje del Sistema: {0}", ex.Message))

        End Try

    End Function

    Private Shared Function ValidateRowLimits2(ByVal objContext As Object, ByVal objSend As Object) As Boolean
        Dim dblDifference As Double
        Dim objData As System.Windows.Forms.DataGridView

        Try
            objData = objSend
        Catch ex As Exception
            Return True
        End Try

        Dim strSql As String
        Dim dblValue As Double
        Dim eBook As CLS_Book_Document
        Dim dblTolerance As Double
        Dim rowLimits As DataRow
        Dim catBook As CLS_BookDataset
        Dim catBook2 As CLS_BookDataset
        Dim strCodigo As String

        Try
            strCodigo = CStr(objData.CurrentRow.Cells("Material_Service_SAP").Value)
        Catch ex As Exception
            Return True
        End Try

        Try
            If Not String.IsNullOrEmpty(CStr(objData.CurrentRow.Cells("Material_Service_SAP").Value)) AndAlso objData.CurrentRow.Cells("Material_Service_SAP").Value.ToString().Trim() <> String.Empty Then
                Try
                    Dim dblQuantity As Double = CDbl(objData.CurrentRow.Cells(StringLookup.GetString(1078657307)).Value)
                Catch ex As Exception
                End Try

                If CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get) IsNot Nothing Then
                    strSql = String.Empty
                    Dim dblMin As Double
                    Dim dtLimits As DataTable
                    Dim strRevision As String
                    Dim dblTotal As Double
                    Dim dblTotal2 As Double
                    Dim dblMax As Double
                    Dim strVersion As String
                    Dim strRevision2 As String
                    Dim strNumber As String
                    Dim dtConfig As DataTable
                    Dim dblRevision As Double = 0

                    strNumber = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, "BookNumber").ToString().Trim()

                    Try
                        Dim strQuery As String = String.Format(StringLookup.GetString(1078698428), "BookNumber", Replace(strNumber, "'", "''"))
                        dblRevision = CDbl(New CLS_BookDataset(StringLookup.GetString(1078698412), strQuery).HeaderTable.Rows(0)("BookNumber"))
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.GetString(1078705055), ex.Message, strSql))
                        Return False
                    End Try

                    eBook = New CLS_Book_Document(New CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBook("Book"))
                    eBook.SetNumDocto(1)

                    If eBook.dtEnc.Rows(0)(StringLookup.GetString(1078704974)) = StringLookup.GetString(1078663543) AndAlso eBook.dtEnc.Rows(0)(StringLookup.GetString(1078658422)) = dblRevision.ToString() Then
                        strSql = StringLookup.GetString(1078657850)
                        dtConfig = SqlHelper.ExecuteDatatable(strSql, [GLOBAL].CONFIG.SystemConnectionString)
                        strSql = String.Format(StringLookup.GetString(1078657611) & dtConfig.Rows(0)(StringLookup.GetString(1078657652)).ToString().Trim() & StringLookup.GetString(1078657638), Replace(strCodigo, "'", "''"))
                        dtLimits = SqlHelper.ExecuteDatatable(strSql, [GLOBAL].CONFIG.SystemConnectionString)

                        If dtLimits IsNot Nothing AndAlso dtLimits.Rows.Count > 0 Then
                            Try
                                dblMin = 0
                                dblMax = Double.MaxValue
                                rowLimits = dtLimits.Rows(0)
                                dblValue = CDbl(objData.CurrentRow.Cells("Total").Value)

                                If Not IsDBNull(rowLimits(StringLookup.GetString(1078705018))) Then
                                    dblMin = CDbl(rowLimits(StringLookup.GetString(1078705018)).ToString())
                                End If
                                If Not IsDBNull(rowLimits(StringLookup.GetString(1078705001))) Then
                                    dblMax = CDbl(rowLimits(StringLookup.GetString(1078705001)).ToString())
                                End If

                                If dblValue < dblMin Or dblValue > dblMax Then
                                    If dblValue < dblMin Then
                                        If MsgBox(String.Format(StringLookup.GetString(1078704916), dblMin.ToString()), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                            If CType([GLOBAL].gUsuario, CLS_ELEMENTO).Nivel <> 1 Then
                                                Return CanOverrideLimit(objContext)
                                            End If
                                            Return True
                                        End If
                                        Return False
                                    End If

                                    If MsgBox(String.Format(StringLookup.GetString(1078704855), dblMax.ToString()), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                        If CType([GLOBAL].gUsuario, CLS_ELEMENTO).Nivel <> 1 Then
                                            Return CanOverrideLimit(objContext)
                                        End If
                                        Return True
                                    End If
                                    Return False
                                End If
                            Catch ex As Exception
                                MsgBox(StringLookup.GetString(1078704790) & ex.Message)
                                Return False
                            End Try
                        End If
                    End If

                    Try
                        If eBook.dtEnc.Rows(0)(StringLookup.GetString(1078658422)) = dblRevision.ToString() Then
                            strRevision = CallByName(CallByName(objContext, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078698062)).ToString().Trim()

                            If strRevision = String.Empty Or strRevision = String.Empty Then
                                MsgBox(StringLookup.GetString(1078698107))
                                Return False
                            End If

                            catBook = New CLS_BookDataset("Book", String.Format("Select * from Book where ID = '{0}' and BookRevision = '{1}' AND BookStatus = '2'", Replace(strCodigo, "'", "''"), Replace(strRevision, "'", "''")))
                            dblTotal = 0

                            If catBook.HeaderTable IsNot Nothing AndAlso catBook.HeaderTable.Rows.Count > 0 AndAlso catBook.HeaderTable.Rows(0)("BookTotal") <> 0 Then
                                dblTotal = CDbl(catBook.HeaderTable.Rows(0)("BookTotal"))
                                dblTolerance = CDbl(eBook.dtEnc.Rows(0)(StringLookup.GetString(1078704718)))
                                dblValue = CDbl(objData.CurrentRow.Cells("Total").Value)
                                dblDifference = (dblValue - dblTotal) * 100 / dblValue
                                dblDifference = CDbl(IIf(dblDifference >= 0, dblDifference, dblDifference * -1))

                                If dblDifference > dblTolerance Then
                                    Return MsgBox(String.Format(StringLookup.GetString(1078704763), Math.Round(dblTolerance, 5).ToString(), Math.Round(dblTotal, 5)), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                                End If
                            End If
                        End If

                        If eBook.dtEnc IsNot Nothing AndAlso eBook.dtEnc.Rows.Count > 0 AndAlso eBook.dtEnc.Rows(0)("Revision") = dblRevision.ToString() Then
                            If String.Empty <> objData.CurrentRow.Cells("ID").Value.ToString() Then
                                If objData.CurrentRow.Cells("ID").Value.ToString().Trim() <> String.Empty Then
                                    Dim intLinea As Integer = CInt(objData.CurrentRow.Cells("ID").Value)
                                    strVersion = String.Empty
                                    strRevision2 = String.Empty

                                    strSql = String.Format(StringLookup.GetString(1078704244), "BookRevision", "Book")
                                    strVersion = CStr(SqlHelper.ExecuteScalar(strSql, [GLOBAL].CONFIG.SystemConnectionString))
                                    strSql = String.Format("select Revision From CatalogVersion where Codigo = '{0}' and  Linea = '{1}'", strVersion.ToString(), intLinea)
                                    strRevision2 = CStr(SqlHelper.ExecuteScalar(strSql, [GLOBAL].CONFIG.SystemConnectionString))

                                    catBook2 = New CLS_BookDataset("Book", String.Format("Select * from Book where ID = '{0}' and BookRevision = '{1}' AND BookStatus = '2'", Replace(strCodigo, "'", "''"), Replace(strRevision2, "'", "''")))
                                    dblTotal2 = 0

                                    If catBook2.HeaderTable IsNot Nothing AndAlso catBook2.HeaderTable.Rows.Count > 0 AndAlso catBook2.HeaderTable.Rows(0)("BookTotal") <> 0 Then
                                        dblTotal2 = CDbl(catBook2.HeaderTable.Rows(0)("BookTotal"))
                                        dblTolerance = CDbl(eBook.dtEnc.Rows(0)(StringLookup.GetString(1078704718)))
                                        dblValue = CDbl(objData.CurrentRow.Cells("Total").Value)
                                        dblDifference = (dblValue - dblTotal2) * 100 / dblValue
                                        dblDifference = CDbl(IIf(dblDifference >= 0, dblDifference, dblDifference * -1))

                                        If dblDifference > dblTolerance Then
                                            Return MsgBox(String.Format(StringLookup.GetString(1078704763), Math.Round(dblTolerance, 5).ToString(), Math.Round(dblTotal2, 5)), MsgBoxStyle.YesNo) = MsgBoxResult.Yes
                                        End If
                                    End If
                                Else
                                    MsgBox(StringLookup.GetString(1078705619))
                                    Return False
                                End If
                            Else
                                MsgBox(StringLookup.GetString(1078705619))
                                Return False
                            End If
                        End If

                        Return True
                    Catch ex As Exception
                        MsgBox(String.Format(StringLookup.GetString(1078705642), ex.Message, strSql))
                        Return False
                    End Try
                End If

                Return True
            End If

            MessageBox.Show(String.Format(StringLookup.GetString(1078705493), StringLookup.GetString(1078699481)))
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078705522), ex.Message))
        End Try
    End Function

End Class
