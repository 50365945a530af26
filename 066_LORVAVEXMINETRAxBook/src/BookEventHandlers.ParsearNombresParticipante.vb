Partial Public Class BookEventHandlers

    ''' <summary>
    ''' Splits a name entry into marked surnames (opened by "*", closed by "{"), details (opened
    ''' by "{", closed by "}"), plain words and any leftover text. Returns Nothing for Nothing or
    ''' blank input; any failure is rethrown as a new Exception carrying only the inner message.
    ''' (The member the C# half of this class, 065's BookEventHandlers.cs, holds.)
    ''' </summary>
    Private Shared Function ParsearNombresParticipante(ByVal nombres As String) As Hashtable
        Dim result As Hashtable = Nothing
        Try
            If nombres Is Nothing OrElse String.IsNullOrEmpty(nombres.Trim()) Then
                result = Nothing
            Else
                Dim apellidos As New List(Of String)()
                Dim detalles As New List(Of String)()
                Dim referencias As New List(Of String)()
                Dim token As String = String.Empty
                Dim capturando As Boolean = False
                Dim hashtable As New Hashtable()
                hashtable.Add("m_arrDetails", detalles)
                hashtable.Add("m_arrApellidos", apellidos)
                hashtable.Add("m_arrReferencias", referencias)
                Dim texto As String = nombres
                For indice As Integer = 0 To texto.Length - 1
                    Dim caracter As String = CStr(texto(indice))
                    If caracter = "*" Then
                        capturando = True
                    End If
                    If capturando Then
                        token &= caracter
                        If (caracter = "*" AndAlso token <> "*") OrElse caracter = "}" Then
                            capturando = False
                            token = String.Empty
                        End If
                        If caracter = "{" Then
                            capturando = False
                            If token.Trim() <> "*" Then
                                apellidos.Add(token)
                            End If
                            token = String.Empty
                        End If
                    End If
                Next
                If capturando Then
                    capturando = False
                    token = String.Empty
                End If
                For i As Integer = 0 To apellidos.Count - 1
                    nombres = nombres.Replace(apellidos(i), String.Empty)
                    apellidos(i) = apellidos(i).Replace("*", String.Empty).Replace("{", String.Empty)
                Next
                For Each letra As Char In nombres
                    Dim caracter As String = CStr(letra)
                    If caracter = "{" Then
                        capturando = True
                    End If
                    If capturando Then
                        token &= caracter
                        If caracter = "*" OrElse (caracter = "{" AndAlso token <> "{") Then
                            capturando = False
                            token = String.Empty
                        End If
                        If caracter = "}" Then
                            capturando = False
                            If token.Trim() <> "}" Then
                                detalles.Add(token)
                            End If
                            token = String.Empty
                        End If
                    End If
                Next
                If capturando Then
                    capturando = False
                    detalles.Add(token.Trim())
                    token = String.Empty
                End If
                For j As Integer = 0 To detalles.Count - 1
                    nombres = nombres.Replace(detalles(j), String.Empty)
                    detalles(j) = detalles(j).Replace("}", String.Empty)
                Next
                nombres = nombres.Trim()
                Dim palabras As String() = nombres.Split(New Char() {" "c})
                For Each palabra As String In palabras
                    If palabra.Trim().Length > 0 AndAlso Not palabra.Contains("*") AndAlso Not palabra.Contains("{") AndAlso Not palabra.Contains("}") Then
                        referencias.Add(palabra.Trim())
                    End If
                Next
                For k As Integer = 0 To referencias.Count - 1
                    nombres = System.Text.RegularExpressions.Regex.Replace(nombres, "(?<!\S)" & System.Text.RegularExpressions.Regex.Escape(referencias(k)) & "(?!\S)", String.Empty)
                    referencias(k) = referencias(k)
                Next
                If Not String.IsNullOrEmpty(nombres.Trim()) Then
                    hashtable.Add("m_strNamesString", nombres.Trim())
                End If
                result = hashtable
                Return result
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Error al parsear los nombres del Particpante {0}", ex.Message))
        End Try
        Return result
    End Function

End Class
