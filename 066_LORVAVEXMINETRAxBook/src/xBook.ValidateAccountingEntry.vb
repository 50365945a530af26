Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL

Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks


Partial Public Class xBook
       Private Shared Function ValidateAccountingEntry(ByVal editor As Object, ByVal navigator As Object) As Boolean
           Try

               Dim businessObject As String

               Dim searchText As String = String.Empty
               If CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) IsNot Nothing Then
                   searchText = CallByName(CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700605)).ToString.Trim
               End If
               Dim option1Msg As String = String.Empty
               If CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) IsNot Nothing Then
                   option1Msg = CallByName(CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700582)).ToString.Trim
               End If

               If Not String.IsNullOrEmpty(searchText) And Not String.IsNullOrEmpty(option1Msg) Then
                   ''
                   '' Verificando si ya tiene los datos de libro.
                   ''
                   Dim dtBook As DataTable = Nothing
                   dtBook = SqlHelper.ExecuteDatatable(String.Concat(StringLookup.dc(1078701520) & StringLookup.dc(1078701548) & searchText.Replace("'", "''") & StringLookup.dc(1078701007), StringLookup.dc(1078701453)), CONFIG.SystemConnectionString)
                   If Not dtBook Is Nothing Then
                       If dtBook.Rows.Count > 0 Then
                           businessObject = String.Empty
                           businessObject = dtBook.Rows(0)(StringLookup.dc(1078701492)).ToString.Trim
                           If ((businessObject = StringLookup.dc(1078701477)) Or (businessObject = StringLookup.dc(1078701405)) Or (businessObject = StringLookup.dc(1078701397))) And option1Msg <> StringLookup.dc(1078701389) Then
                               MessageBox.Show(StringLookup.dc(1078701378), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                               Return False
                           ElseIf ((businessObject = StringLookup.dc(1078701357)) Or (businessObject = StringLookup.dc(1078701349)) Or (businessObject = StringLookup.dc(1078701277))) And option1Msg = StringLookup.dc(1078701389) Then
                               CallByName(CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078701269), String.Empty)
                               MessageBox.Show(StringLookup.dc(1078701311), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                               Return False
                           End If
                       End If
                   End If

                   ''
                   '' Si no esta precargado, confirmando si existen registros en la tabla de libros.
                   ''
                   Dim dtMaestra As DataTable = Nothing
                   dtMaestra = SqlHelper.ExecuteDatatable(String.Concat(StringLookup.dc(1078701223) & StringLookup.dc(1078701548) & searchText.Replace("'", "''") & StringLookup.dc(1078701007), StringLookup.dc(1078701453)), CONFIG.SystemConnectionString)
                   If Not dtMaestra Is Nothing Then
                       If dtMaestra.Rows.Count > 0 Then
                           Dim empresaId As Integer = 0
                           empresaId = CInt(dtMaestra.Rows(0)(StringLookup.dc(1078661932)).ToString.Trim)

                           Dim dt As DataTable = Nothing
                           dt = SqlHelper.ExecuteDatatable(String.Concat(StringLookup.dc(1078701123) & StringLookup.dc(1078701083) & empresaId & StringLookup.dc(1078701056), StringLookup.dc(1078701453)), CONFIG.SystemConnectionString)
                           If Not dt Is Nothing Then
                               If dt.Rows.Count = 0 Then
                                   Return True
                               End If

                               'Libros Personalizados
                               Dim row() As DataRow = dt.Select(StringLookup.dc(1078701112) & option1Msg)
                               If row IsNot Nothing Then
                                   If row.Length <= 0 Then
                                       MessageBox.Show(StringLookup.dc(1078701091), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                       ''
                                       '' Limpiado el buscador v2.6
                                       ''
                                       CallByName(CallByName(navigator, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, String.Empty)
                                       Return False
                                   End If
                               End If
                           End If
                       End If
                   End If

               End If
               Return True
           Catch ex As Exception
               MessageBox.Show(StringLookup.dc(1078701978) & ex.Message)
           End Try
       End Function

       Private Shared Function ValidateBookRelation(ByVal editor As Object, ByVal navigator As Object) As Boolean
           Try

               Dim accountingSystemId As Integer = CInt(CallByName(editor, StringLookup.dc(1078702005), CallType.Get))
               If accountingSystemId = 0 Then Return True

               Dim objSistemaContable As CLS_AccountingSystemInfo = (New CLS_AccountingSystemBAL).GetEntityObjects(accountingSystemId)
               If objSistemaContable Is Nothing OrElse objSistemaContable.Id = 0 Then
                   Return True
               End If
               If objSistemaContable.BookRelacionCuentaDepto <= 0 Then
                   Return True
               End If

               Dim searchText As String = String.Empty
               If CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) IsNot Nothing Then
                   searchText = CallByName(CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700605)).ToString.Trim
               End If
               Dim option1Msg As String = String.Empty
               If CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get) IsNot Nothing Then
                   option1Msg = CallByName(CallByName(CallByName(editor, StringLookup.dc(1078700655), CallType.Get), StringLookup.dc(1078700565), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700582)).ToString.Trim
               End If
               If Not String.IsNullOrEmpty(searchText) And Not String.IsNullOrEmpty(option1Msg) Then

                   Dim objBook As CLS_BookInfo = (New CLS_Book).GetBook(objSistemaContable.BookRelacionCuentaDepto)
                   If objBook Is Nothing OrElse String.IsNullOrEmpty(objBook.HeaderTableName) Then Throw New Exception(StringLookup.dc(1078701914))

                   Dim dtMaestra As DataTable = Nothing
                   dtMaestra = SqlHelper.ExecuteDatatable(String.Concat(String.Concat(StringLookup.dc(1078701925) & objBook.HeaderTableName, StringLookup.dc(1078701548), searchText.Replace("'", "''"), StringLookup.dc(1078701007)), StringLookup.dc(1078701453)), CONFIG.SystemConnectionString)
                   If Not dtMaestra Is Nothing Then
                       If dtMaestra.Rows.Count > 0 Then
                           Dim empresaId As Integer = 0
                           empresaId = CInt(dtMaestra.Rows(0)(StringLookup.dc(1078661932)).ToString.Trim)

                           ''
                           '' Confirmando si existen registros en la tabla de libros contables
                           ''
                           Dim dt As DataTable = Nothing
                           dt = SqlHelper.ExecuteDatatable(String.Concat(String.Concat(StringLookup.dc(1078701925) & objBook.DetailTableName, StringLookup.dc(1078701083), CStr(empresaId), StringLookup.dc(1078701056)), StringLookup.dc(1078701453)), CONFIG.SystemConnectionString)
                           If Not dt Is Nothing Then
                               If dt.Rows.Count = 0 Then
                                   Return True
                               End If

                               'Libros Personalizados
                               Dim row() As DataRow = dt.Select(StringLookup.dc(1078701112) & option1Msg)
                               If row IsNot Nothing Then
                                   If row.Length <= 0 Then
                                       MessageBox.Show(StringLookup.dc(1078701091), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                       ''
                                       '' Limpiado el buscador v2.6
                                       ''
                                       CallByName(CallByName(navigator, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Let, String.Empty)
                                       Return False
                                   End If
                               End If
                           End If
                       End If
                   End If

               End If
               Return True
           Catch ex As Exception
               MessageBox.Show(String.Format(StringLookup.dc(1078701838), ex.Message))
           End Try
       End Function

       Private Shared Function ValidateCodeConsistency(ByVal editor As Object, ByVal navigator As Object) As Boolean
           Try
               Dim query As String
               Dim dt As DataTable

               Dim searchText As String = String.Empty
               If CallByName(editor, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                   searchText = CallByName(CallByName(editor, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700605)).ToString.Trim
               End If
               Dim option1Msg As String = String.Empty
               If CallByName(editor, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                   option1Msg = CallByName(CallByName(editor, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078700582)).ToString.Trim
               End If
               Dim option2Msg As String = String.Empty
               If CallByName(editor, StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                   option2Msg = CallByName(CallByName(editor, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078701887)).ToString.Trim
               End If
               Dim currentValue As String = String.Empty
               If CallByName(CallByName(CallByName(editor, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty Then
                   currentValue = CStr(CallByName(CallByName(CallByName(editor, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get))
               End If
               If Not String.IsNullOrEmpty(searchText) And Not String.IsNullOrEmpty(option1Msg) And Not String.IsNullOrEmpty(option2Msg) Then
                   query = String.Empty
                   dt = Nothing
                   query = StringLookup.dc(1078701869)
                   query = query & StringLookup.dc(1078701770) & searchText.Replace("'", "''") & StringLookup.dc(1078701804) & option1Msg.Replace("'", "''") & StringLookup.dc(1078701712) & option2Msg.Replace("'", "''") & StringLookup.dc(1078701056)
                   query &= StringLookup.dc(1078701755)
                   dt = SqlHelper.ExecuteDatatable(query, CONFIG.SystemConnectionString)
                   If Not dt Is Nothing Then
                       If dt.Rows.Count = 0 Then
                           Return True
                       End If
                       Dim storedValue As String = dt.Rows(0)(StringLookup.dc(1078701730)).ToString.Trim
                       If currentValue <> storedValue Then
                           MessageBox.Show(StringLookup.dc(1078701652) & storedValue & StringLookup.dc(1078701056), String.Empty, MessageBoxButtons.OK, MessageBoxIcon.Information)
                           Return False
                       End If
                   End If

               End If
               Return True
           Catch ex As Exception
               MessageBox.Show(String.Format(StringLookup.dc(1078701630), ex.Message))
           End Try
       End Function

   End Class
