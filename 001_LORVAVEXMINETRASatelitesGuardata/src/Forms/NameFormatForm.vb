' Lets the user build a name format from bracketed column tokens and checks it before handing it
' back. Each column of the supplied collection is listed as an uppercase "[CAPTION]" entry, which
' can be put into the format editor by double-click, Enter or drag and drop. The caller sets
' NameFormat and ColumnsCollection before the form loads. On Accept the text is validated, and
' only if it passes is the trimmed text stored in NameFormat and the form closed. The MousePressed
' flag links MouseDown to MouseMove so that a drag can start.
Namespace Forms
Public Class NameFormatForm

#Region " Declarations "

    ''' <summary>
    ''' Set on a left press while an item is selected, and cleared on MouseUp, after every MouseMove
    ''' and after a drop, so a drag starts only on the first move after a press.
    ''' </summary>
    Dim MousePressed As Boolean = False
    Property ColumnsCollection As DataColumnCollection
    Property NameFormat As String

#End Region

#Region " Events "

    Private Sub NameFormatForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try


            FormNameBarStaticItem.Caption = Me.Name
            ' NameFormat must be set before Load; if it is Nothing, Trim throws, and the Catch
            ' below reports it in a message box.
            FormatTextEdit.Text = NameFormat.Trim
            If Not ColumnsCollection Is Nothing Then
                For Each DataColumn As DataColumn In ColumnsCollection
                    ' Validation compares typed tokens against these exact strings, so a caption
                    ' "Fecha" gives "[FECHA]", and a hand-typed "[fecha]" is rejected as a missing
                    ' field.
                    FieldsListBoxControl.Items.Add(String.Format("[{0}]", DataColumn.Caption.ToUpper))
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format("NameFormatForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub AcceptBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles AcceptBarButtonItem.ItemClick
        If IsValidNameFormat(FormatTextEdit.Text) Then
            ' The stored value is trimmed, so leading and trailing spaces in the editor are not
            ' kept.
            NameFormat = FormatTextEdit.Text.Trim
            Me.Close()
        End If
    End Sub

    Private Sub FieldsListBoxControl_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles FieldsListBoxControl.MouseDoubleClick
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If Not FieldsListBoxControl.SelectedValue Is Nothing Then
                InsertString(FormatTextEdit, FieldsListBoxControl.SelectedValue.ToString)
            End If
        End If
    End Sub

    Private Sub FieldsListBoxControl_KeyDown(sender As Object, e As KeyEventArgs) Handles FieldsListBoxControl.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Return Then 'Verificamos la tecla
            If Not FieldsListBoxControl.SelectedValue Is Nothing Then
                InsertString(FormatTextEdit, FieldsListBoxControl.SelectedValue.ToString)
            End If
        End If
        ' Ctrl+C copies the selected token text to the clipboard so it can be pasted elsewhere.
        If e.Control And e.KeyCode = Windows.Forms.Keys.C Then
            If Not FieldsListBoxControl.SelectedValue Is Nothing Then
                Clipboard.SetText(FieldsListBoxControl.SelectedValue.ToString)
            End If
        End If
    End Sub

    Private Sub FieldsListBoxControl_MouseDown(sender As Object, e As MouseEventArgs) Handles FieldsListBoxControl.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left And Not FieldsListBoxControl.SelectedValue Is Nothing Then
            MousePressed = True
        End If
    End Sub

    Private Sub FieldsListBoxControl_MouseUp(sender As Object, e As MouseEventArgs) Handles FieldsListBoxControl.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MousePressed = False
        End If
    End Sub

    Private Sub FieldsListBoxControl_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles FieldsListBoxControl.MouseMove
        If (MousePressed) Then
            If (FieldsListBoxControl.Items.Count = 0) Then Exit Sub
            Dim index As Integer = FieldsListBoxControl.SelectedIndex
            If (index >= 0) Then
                Dim selectedItem As String = FieldsListBoxControl.Items(index).ToString
                ' The item is passed as a plain string, which the editor's DragDrop handler reads
                ' back through DataFormats.StringFormat.
                Dim result As DragDropEffects = DoDragDrop(selectedItem, DragDropEffects.All)
            End If
        End If

        MousePressed = False
    End Sub

    Private Sub FormatTextEdit_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FormatTextEdit.DragOver
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub FormatTextEdit_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles FormatTextEdit.DragDrop
        If (e.Data.GetDataPresent(DataFormats.StringFormat)) Then
            Dim stringData As String = e.Data.GetData(DataFormats.StringFormat).ToString
            InsertString(FormatTextEdit, stringData)
        End If

        MousePressed = False
    End Sub


#End Region

#Region " Private "

    ''' <summary>
    ''' Returns True without any checks for null or empty input. Each rule breaks by throwing inside
    ''' the Try, and the Catch shows the message and returns False.
    ''' </summary>
    Private Function IsValidNameFormat(NameFormat As String) As Boolean
        Try
            If Not String.IsNullOrEmpty(NameFormat) Then
                Dim strInvalidFormatNameFileMessage As String = "La cadena no tiene el formato correcto."

                Dim IsFieldBuild As Boolean = False
                Dim strFieldBuild As String = String.Empty
                Dim Pointer As Integer = -1
                ' Pointer is the zero-based index of the current character. For "A[X]" with "[X]"
                ' not listed, Pointer is 3 at the closing bracket and the token length is 3, so
                ' the selection starts at 3 - 2 = 1 and covers the three characters "[X]".
                For Each CharFrom As Char In NameFormat
                    Pointer += 1
                    If CharFrom = "[" Then
                        IsFieldBuild = True
                    End If
                    If IsFieldBuild Then
                        ' A second "[" before the token closes, as in "[A[B]", is a nesting error.
                        If (CharFrom = "[") And strFieldBuild.Contains("[") Then
                            Throw New Exception(strInvalidFormatNameFileMessage)
                        End If

                        strFieldBuild &= CharFrom

                        If CharFrom = "]" Then
                            If Not FieldsListBoxControl.Items.Contains(strFieldBuild) Then
                                FormatTextEdit.Select(Pointer - (strFieldBuild.Length - 1), strFieldBuild.Length)
                                FormatTextEdit.Focus()

                                Throw New Exception(String.Format("No existe el campo: {0}", strFieldBuild))
                            Else
                                IsFieldBuild = False
                                strFieldBuild = String.Empty
                            End If
                        End If
                    Else
                        ' A "]" outside any open token, as in "AB]", is rejected.
                        If CharFrom = "]" Then
                            Throw New Exception(strInvalidFormatNameFileMessage)
                        End If
                    End If
                Next
                ' A token still open at the end, as in "ABC[D", is rejected.
                If IsFieldBuild Then
                    Throw New Exception(strInvalidFormatNameFileMessage)
                End If

                ' Runs only after the bracket checks pass, so a format with both kinds of error
                ' reports the bracket error first.
                Dim ListInvalidCharsNameFiles() As Char = System.IO.Path.GetInvalidFileNameChars()
                For Each CharFrom As Char In ListInvalidCharsNameFiles
                    If NameFormat.Contains(CharFrom) Then
                        Throw New Exception("Existen caracteres no válidos para nombres de archivos.")
                    End If
                Next
            End If

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try
    End Function

    Private Sub InsertString(DevTextEdit As DevExpress.XtraEditors.TextEdit, StringValue As String)
        ' Inserts at the caret without replacing any selected text, then moves the caret to the
        ' end of the whole text rather than just past the insertion.
        DevTextEdit.Text = DevTextEdit.Text.Insert(DevTextEdit.SelectionStart, StringValue)
        DevTextEdit.SelectionStart = DevTextEdit.Text.Length
    End Sub

#End Region

End Class
End Namespace
