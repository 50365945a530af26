' Shared helpers that move and check values on late-bound objects. CopyRecordFields copies a
' record's FieldName and FieldValue onto the grandparent of a value. ApplyTokenFilters sets
' boolean flags, named in a pipe-separated list, according to whether a string value is empty.
' ValidatePattern checks a control's text against a regular expression stored in its properties.
' All three return True on success; when an exception is caught they show a message and fall off
' the end, returning the Boolean default False.
#Region "Imports"
Imports System.Text.RegularExpressions
#End Region
Partial Public Class xBook
#Region "Method Private    - Others"
    Private Shared Function CopyRecordFields(ByVal miColumn As Object, ByVal oValue As Object) As Boolean
        Try
            ' When the record has no Columns, nothing is copied but the result is still True.
            If miColumn.Record.Columns IsNot Nothing Then
                Dim sFieldName As String = miColumn.Record.Columns.GetValue("FieldName").ToString().Trim()
                Dim sFieldValue As String = miColumn.Record.Columns.GetValue("FieldValue").ToString().Trim()
                ' The target is two Parent levels up from oValue; if the first Parent is Nothing,
                ' the second lookup throws and control goes to the catch.
                Dim oColumn As Object = oValue.Parent.Parent
                If oColumn IsNot Nothing Then
                    oColumn.Columns.AssignValue("Column", sFieldName)
                    oColumn.Columns.AssignValue("Value", sFieldValue)
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show($"No se pudo Asignar los Valores a la Clase Base.{vbCrLf}{ex.Message}")
        End Try
    End Function
    Private Shared Function ApplyTokenFilters(ByVal oColumn As Object, ByVal RequiredColumns As Object) As Boolean
        Try
            If RequiredColumns IsNot Nothing AndAlso RequiredColumns.Properties IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(RequiredColumns.Properties.Column) Then
                Dim ListColumn As String() = RequiredColumns.Properties.Column.Split(New String() {"|"}, StringSplitOptions.RemoveEmptyEntries)
                Dim ColumnType As String = RequiredColumns.GetType().Name
                ' Runs only when the runtime type name is CustomerAttribute and Value is a String.
                ' Example: with Column "Name|NOT:Code", Value "abc" sets NAME True and CODE False,
                ' while Value "" sets NAME False and CODE True.
                If ColumnType = "CustomerAttribute" AndAlso RequiredColumns.Value IsNot Nothing AndAlso RequiredColumns.Value.GetType().Name = "String" Then
                    For Each sColumn As String In ListColumn
                        Dim bValidate As Boolean = True
                        Dim sFieldName As String = sColumn.Trim().ToUpper()
                        ' Contains is used, not StartsWith, so "NOT:" anywhere in the token
                        ' inverts it and is removed.
                        If sFieldName.Contains("NOT:") Then
                            bValidate = False
                            sFieldName = sFieldName.Replace("NOT:", String.Empty)
                        End If
                        If CBool(RequiredColumns.Value.Length) Then
                            oColumn.Columns.SetValue(sFieldName, bValidate)
                        Else
                            oColumn.Columns.SetValue(sFieldName, Not bValidate)
                        End If
                    Next
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show($"Hubo un Error al Tratar de Validar las Columnas Requeridas.{vbCrLf}{ex.Message}", My.Application.Info.Title, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Function
    Private Shared Function ValidatePattern(ByVal oColumn As Object) As Boolean
        Try
            If oColumn IsNot Nothing AndAlso oColumn.Properties IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(oColumn.Properties.Column) Then
                Dim sFormat As String = oColumn.Properties.Column
                Dim sFieldValue As String = oColumn.Value.Data.Text
                ' Empty or whitespace text skips the check and returns True.
                If Not String.IsNullOrWhiteSpace(sFieldValue) Then
                    Dim sMessage As String = String.Empty
                    ' The pattern may embed a <...> block; the lazy match takes the first one, and
                    ' its text becomes the error message.
                    Dim matches As Match = Regex.Match(sFormat, "<(.|\n)*?>", RegexOptions.Singleline)
                    If (matches IsNot Nothing AndAlso matches.Success) Then
                        ' Drops the first five characters and the closing '>': a 13-character
                        ' block gives Substring(5, 7).
                        sMessage = matches.Value.Trim().Substring(5, matches.Length - 6)
                        ' The block is stripped so only the remaining pattern is tested.
                        sFormat = sFormat.Replace(matches.Value, String.Empty)
                    Else
                        sMessage = $"El Dato Ingresado en el Campo NO cumple con el Formato REQUERIDO.{vbCrLf}El Formato Requerido es: {sFormat}"
                    End If
                    Dim bMatch As Boolean = True
                    ' An invalid pattern is caught here separately and reported, returning False.
                    Try
                        bMatch = Regex.IsMatch(sFieldValue, sFormat)
                    Catch ex As Exception
                        MsgBox($"Hubo un Error al verificar el Formato del Dato.{vbCrLf} {ex.Message}")
                        Return False
                    End Try
                    If Not bMatch Then
                        MsgBox(sMessage)
                        oColumn.Focus()
                        Return False
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show($"Hubo un Error al Tratar de Validar el Formato de la Columna.{vbCrLf}{ex.Message}")
        End Try
    End Function
#End Region
End Class
