Imports System.Text
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class BookEventHandlers

    Public Shared Sub EventosNetLlenarCamposDefault(ByVal eBookForm As Object)
        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.GetType().Name = StringLookup.dc(1078668575) AndAlso CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get) IsNot Nothing Then
                Dim tiposValidos As String() = New String() {StringLookup.dc(1078672832), StringLookup.dc(1078672878)}
                If CallByName(eBookForm, StringLookup.dc(1078672788), CallType.Get) IsNot Nothing AndAlso tiposValidos.Contains(CallByName(eBookForm, StringLookup.dc(1078672788), CallType.Get).GetType().Name) Then
                    Dim origen As Object = CallByName(eBookForm, StringLookup.dc(1078672788), CallType.Get)
                    CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078661798), CallByName(origen, StringLookup.dc(1078672771), CallType.Get))
                    CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078669180), CallByName(origen, StringLookup.dc(1078672823), CallType.Get))
                    CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078669169), CallByName(origen, StringLookup.dc(1078672771), CallType.Get))
                    CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078668695), CallType.Get), StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078669153), CallByName(origen, StringLookup.dc(1078672823), CallType.Get))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.dc(1078672813), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Public Shared Function combinadatosfront(ByVal eBookForm As Object, ByVal InParameters As String, ByVal OutParameters As String, ByVal ConnectionString As String) As Boolean
        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.GetType().Name = StringLookup.dc(1078672706) Then
                Dim codigoDestino As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672755)).ToString().Trim()
                If codigoDestino <> String.Empty Then
                    Dim codigoOrigen As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672738)).ToString().Trim()
                    codigoDestino = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672755)).ToString().Trim()
                    Dim celda As String = CallByName(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078660171), CallType.Get), StringLookup.dc(1078660223), CallType.Get, 0), StringLookup.dc(1078672660), CallType.Get, 2).ToString()
                    Dim idOrigen As Integer = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672644), codigoOrigen), ConnectionString))
                    Dim idDestino As Integer = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672644), codigoDestino), ConnectionString))
                    Dim datosOrigen As String = SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672587), codigoOrigen, idOrigen), ConnectionString).ToString()
                    Dim datosDestino As String = SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672587), codigoDestino, idDestino), ConnectionString).ToString()
                    Dim combinados As String = datosOrigen & StringLookup.dc(1078672570) & datosDestino
                    CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078672560), combinados)
                Else
                    Dim codigo As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672738)).ToString().Trim()
                    Dim celda As String = CallByName(CallByName(CallByName(CallByName(eBookForm, StringLookup.dc(1078660189), CallType.Get), StringLookup.dc(1078660171), CallType.Get), StringLookup.dc(1078660223), CallType.Get, 0), StringLookup.dc(1078672660), CallType.Get, 2).ToString()
                    Dim id As Integer = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672644), codigo), ConnectionString))
                    Dim datos As String = SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078672587), codigo, id), ConnectionString).ToString()
                    CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078665682), CallType.Method, StringLookup.dc(1078672560), datos)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.dc(1078672546), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
        Return False
    End Function

    Public Shared Function insertinfdes82(ByVal eBookForm As Object, ByVal InParameters As String, ByVal ConnectionString As String) As Boolean
        Try
            If eBookForm IsNot Nothing AndAlso eBookForm.GetType().Name = StringLookup.dc(1078672706) Then
                Dim numero As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078672461), CallType.Get).ToString()
                Dim valorNumero As Integer
                If Mid(numero, 36).Trim() = String.Empty Then
                    valorNumero = CInt(SqlHelper.ExecuteScalar(StringLookup.dc(1078672505), ConnectionString))
                Else
                    valorNumero = Convert.ToInt32(Mid(numero, 36).Trim())
                End If
                numero = CStr(valorNumero)
                Dim valor1 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672394)).ToString().Trim()
                Dim valor2 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672445)).ToString().Trim()
                Dim valor3 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078672429)).ToString().Trim()
                Dim valor4 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078673372)).ToString().Trim()
                Dim valor5 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078673358)).ToString().Trim()
                Dim valor6 As String = CallByName(CallByName(eBookForm, StringLookup.dc(1078660334), CallType.Get), StringLookup.dc(1078657502), CallType.Get, StringLookup.dc(1078673345)).ToString().Trim()
                Dim idRegistro As Integer = CInt(SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078673392)).ToString(), ConnectionString))
                Dim usuario As String = gUsuario.Login
                Dim sql As New StringBuilder()
                sql.AppendFormat(StringLookup.dc(1078673325), InParameters, Convert.ToInt32(numero))
                sql.AppendFormat(StringLookup.dc(1078673268), InParameters, idRegistro, usuario, numero, valor1)
                sql.AppendFormat(StringLookup.dc(1078673106), valor2, valor3, valor4, valor5, valor6, numero)
                sql.Append(StringLookup.dc(1078673074))
                sql.Append(StringLookup.dc(1078673063))
                sql.AppendFormat(StringLookup.dc(1078672938), idRegistro, Convert.ToInt32(numero), usuario, valor1, valor2, valor3, valor4, valor5, valor6)
                SqlHelper.ExecuteScalar(sql.ToString(), ConnectionString)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringLookup.dc(1078672546), ex.Message), StringLookup.dc(1078668536), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
        Return False
    End Function

    Private Shared Function ParseSearchTerms(ByVal text As String) As Hashtable
        Dim result As Hashtable
        Try
            Dim words As String() = text.Split(New Char() {" "c})
            Dim quoted As New List(Of String)()
            Dim plain As New List(Of String)()
            Dim excluded As New List(Of String)()
            For Each word As String In words
                If word.Contains(StringLookup.dc(1078669801)) Then
                    quoted.Add(word)
                End If
                If Not word.Contains(StringLookup.dc(1078669801)) AndAlso Not word.Contains(StringLookup.dc(1078669793)) Then
                    plain.Add(word)
                End If
                If word.Contains(StringLookup.dc(1078669793)) Then
                    excluded.Add(word)
                End If
            Next
            result = BuildTermTable(quoted, excluded, plain)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            result = Nothing
        End Try
        Return result
    End Function

    Private Shared Function BuildTermTable(ByVal quoted As List(Of String), ByVal excluded As List(Of String), ByVal plain As List(Of String)) As Hashtable
        Dim result As Hashtable
        Try
            Dim table As New Hashtable()
            Dim term As String = String.Empty
            For Each item As String In quoted
                If item.Contains(StringLookup.dc(1078669801)) Then
                    term = (term & " " & item.Replace(StringLookup.dc(1078669801), String.Empty)).Trim()
                End If
            Next
            If term <> String.Empty Then
                table.Add(StringLookup.dc(1078661916), String.Format(StringLookup.dc(1078669721), term))
            End If
            Dim plainTerm As String = String.Empty
            For Each item As String In plain
                If Not item.Contains(StringLookup.dc(1078669801)) AndAlso Not item.Contains(StringLookup.dc(1078669793)) AndAlso Not String.IsNullOrWhiteSpace(item) Then
                    plainTerm = (plainTerm & " " & item).Trim()
                End If
            Next
            If plainTerm <> String.Empty Then
                table.Add(StringLookup.dc(1078669711), String.Format(StringLookup.dc(1078669721), plainTerm))
            End If
            For Each item As String In excluded
                If item.Contains(StringLookup.dc(1078669793)) Then
                    term = item.Substring(1)
                    table.Add(StringLookup.dc(1078669756), String.Format(StringLookup.dc(1078669721), term))
                End If
            Next
            result = table
        Catch ex As Exception
            MessageBox.Show(ex.Message, StringLookup.dc(1078660634), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            result = Nothing
        End Try
        Return result
    End Function

    Private Shared Function ParseFilterString(ByVal text As String) As Hashtable
        Dim result As Hashtable
        Try
            If text Is Nothing OrElse String.IsNullOrEmpty(text.Trim()) Then
                Return Nothing
            End If
            Dim quoted As New List(Of String)()
            Dim words As New List(Of String)()
            Dim excluded As New List(Of String)()
            Dim current As String = String.Empty
            Dim inside As Boolean = False
            Dim table As New Hashtable()
            table.Add(StringLookup.dc(1078657947), quoted)
            table.Add(StringLookup.dc(1078662327), words)
            table.Add(StringLookup.dc(1078661766), excluded)
            For Each character As String In text
                If character = StringLookup.dc(1078669801) Then
                    inside = True
                End If
                If inside Then
                    current &= character
                    If (character = StringLookup.dc(1078669801) AndAlso current <> StringLookup.dc(1078669801)) OrElse character = StringLookup.dc(1078669793) Then
                        inside = False
                        current = String.Empty
                    End If
                    If character = StringLookup.dc(1078669735) Then
                        inside = False
                        If current.Trim() <> StringLookup.dc(1078669663) Then
                            quoted.Add(current)
                        End If
                        current = String.Empty
                    End If
                End If
            Next
            If inside Then
                inside = False
                current = String.Empty
            End If
            For index As Integer = 0 To quoted.Count - 1
                text = text.Replace(quoted(index), String.Empty)
                quoted(index) = quoted(index).Replace(StringLookup.dc(1078669801), String.Empty).Replace(StringLookup.dc(1078669735), String.Empty)
            Next
            For Each character As String In text
                If character = StringLookup.dc(1078669793) Then
                    inside = True
                End If
                If inside Then
                    current &= character
                    If character = StringLookup.dc(1078669801) OrElse character = StringLookup.dc(1078669735) OrElse (character = StringLookup.dc(1078669793) AndAlso current <> StringLookup.dc(1078669793)) Then
                        inside = False
                        current = String.Empty
                    End If
                    If character = StringLookup.dc(1078669652) Then
                        inside = False
                        If current.Trim() <> StringLookup.dc(1078669793) Then
                            excluded.Add(current)
                        End If
                        current = String.Empty
                    End If
                End If
            Next
            If inside Then
                inside = False
                excluded.Add(current.Trim())
                current = String.Empty
            End If
            For index As Integer = 0 To excluded.Count - 1
                text = text.Replace(excluded(index), String.Empty)
                excluded(index) = excluded(index).Replace(StringLookup.dc(1078669793), String.Empty)
            Next
            text = text.Trim()
            For Each word As String In text.Split(New Char() {" "c})
                If Not word.Contains(StringLookup.dc(1078669801)) AndAlso Not word.Contains(StringLookup.dc(1078669735)) AndAlso Not word.Contains(StringLookup.dc(1078669793)) AndAlso word.Trim() <> String.Empty Then
                    words.Add(word.Trim())
                End If
            Next
            For index As Integer = 0 To words.Count - 1
                text = text.Replace(words(index), String.Empty)
                words(index) = words(index)
            Next
            If Not String.IsNullOrEmpty(text.Trim()) Then
                table.Add(StringLookup.dc(1078669644), text.Trim())
            End If
            result = table
        Catch ex As Exception
            Throw New Exception(String.Format(StringLookup.dc(1078669636), ex.Message))
        End Try
        Return result
    End Function

End Class
