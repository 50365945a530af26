' A dialog that builds a name out of column tags. On load it lists every caption in Columns,
' upper-cased and wrapped in '#'. The user inserts a tag into NameTextBox by double-click, by
' Enter or by dragging it there, and Ctrl+C copies the selected tag instead. OK runs
' validateFileName; only if that passes does ResultName get the trimmed text and the form close.
' canDrag ties MouseDown, MouseMove and MouseUp together, so a drag starts only after a left press
' on a selected item.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors

Public NotInheritable Class ColumnPickerForm


#Region "Atributos"

    ''' <summary>
    ''' Set by a left MouseDown with an item selected; cleared by MouseUp, by the next MouseMove and
    ''' by a drop.
    ''' </summary>
    Private canDrag As Boolean = False
    Private _datacol As DataColumnCollection
    Private _title As String


#End Region
#Region "Propiedades"

    ''' <summary>
    ''' Obtiene o establece el dataset columns
    ''' </summary>
    Public Property Columns As DataColumnCollection
        Get
            Return _datacol
        End Get

        Set(ByVal value As DataColumnCollection)
            _datacol = value
        End Set
    End Property


    Public Property ResultName As String
        Get
            Return _title
        End Get

        Set(ByVal value As String)
            _title = value
        End Set
    End Property


#End Region
#Region "Eventos"

    Private Sub Window_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            ' Any exception here or while listing columns is shown as a warning, and the remaining
            ' columns are not added.
            NameTextBox.Text = ResultName.Trim()

            If Columns Is Nothing = False Then
                For Each datacols As DataColumn In Columns
                    ' A caption "Date" becomes "#DATE#", the exact text validateFileName later
                    ' matches with Items.Contains.
                    ColumnListBox.Items.Add(String.Format("#{0}#", datacols.Caption.ToUpper()))
                Next
            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("An error occurred: {0}", ex.Message), "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    Private Sub SaveFileDialog_FileOk(ByVal sender As Object, ByVal e As ItemClickEventArgs) Handles OkButtonItem.ItemClick

        ' On failure the form stays open; validateFileName has already shown the reason.
        If validateFileName(NameTextBox.Text) Then
            ResultName = NameTextBox.Text.Trim
            Me.Close()
        End If

    End Sub

    Private Sub ListValues_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ColumnListBox.MouseDoubleClick
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If ColumnListBox.SelectedValue IsNot Nothing Then
                WriteTextInEditControl(NameTextBox, ColumnListBox.SelectedValue.ToString)
            End If
        End If
    End Sub

    Private Sub ListValues_KeyDown(sender As Object, e As KeyEventArgs) Handles ColumnListBox.KeyDown

        If e.KeyCode = Keys.Enter Then
            If ColumnListBox.SelectedValue IsNot Nothing Then
                WriteTextInEditControl(NameTextBox, ColumnListBox.SelectedValue.ToString)
            End If
        End If

        ' Comparison binds tighter than And, so this is Control held together with the C key.
        If e.Control And e.KeyCode = Keys.C Then
            If ColumnListBox.SelectedValue IsNot Nothing Then
                Clipboard.SetText(ColumnListBox.SelectedValue.ToString())
            End If
        End If
    End Sub

    Private Sub ListValues_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ColumnListBox.MouseDown
        If e.Button = MouseButtons.Left And ColumnListBox.SelectedValue IsNot Nothing Then
            canDrag = True
        End If
    End Sub

    Private Sub ListValues_MouseUp(sender As Object, e As MouseEventArgs) Handles ColumnListBox.MouseUp
        If e.Button = MouseButtons.Left Then
            canDrag = False
        End If
    End Sub

    Private Sub ListValues_MouseMove(sender As Object, e As MouseEventArgs) Handles ColumnListBox.MouseMove

        If canDrag Then

            ' The flag is cleared at the end whatever happens, so each press starts at most one
            ' drag.
            If ColumnListBox.Items.Count = 0 Then Return

            Dim i As Integer = ColumnListBox.SelectedIndex

            If i >= 0 Then
                Dim Data As String = ColumnListBox.Items.Item(i).ToString()
                ' The tag travels as a plain string, which TextBox_DragDrop reads back with
                ' StringFormat.
                DoDragDrop(Data, DragDropEffects.All)
            End If

        End If
        canDrag = False
    End Sub

    Private Sub TextBox_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles NameTextBox.DragOver
        e.Effect = DragDropEffects.All
    End Sub

    Private Sub TextBox_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles NameTextBox.DragDrop
        If e.Data.GetDataPresent(DataFormats.StringFormat) Then
            Dim droppedText As String = e.Data.GetData(DataFormats.StringFormat).ToString()
            ' The text goes in at the box's current caret, not at the drop point.
            WriteTextInEditControl(NameTextBox, droppedText)
        End If
        canDrag = False
    End Sub

#End Region
#Region "Métodos"

    ''' <summary>
    ''' Walks the text with a small state machine: isLastCharValue marks an open tag and lastvalue
    ''' collects it, opening '#' included. Text that is Nothing or empty passes with no checks.
    ''' </summary>
    Private Function validateFileName(ByVal value As String) As Boolean
        Try

            If String.IsNullOrEmpty(value) = False Then

                Dim value_format = "#"
                Dim isLastCharValue As Boolean = False
                Dim lastvalue As String = String.Empty
                ' Index of the current character, so it starts one below zero.
                Dim allCharCount As Integer = -1

                For Each item As Char In value
                    allCharCount += 1
                    If item = "#" AndAlso Not isLastCharValue Then
                        isLastCharValue = True
                        lastvalue = item
                        Continue For
                    End If

                    If isLastCharValue Then

                        ' Two '#' in a row form an empty tag, so "A##B" fails.
                        If item = "#" And lastvalue = "#" Then Throw New Exception(value_format)

                        lastvalue += item
                        If item = "#" Then

                            If ColumnListBox.Items.Contains(lastvalue) = False Then
                                ' For "x#AB#" the closing '#' is at index 4 and lastvalue is
                                ' "#AB#", so the selection starts at 4 - 3 = 1 and spans 4
                                ' characters, highlighting the whole unknown tag.
                                NameTextBox.Select(allCharCount - (lastvalue.Length - 1), lastvalue.Length)
                                NameTextBox.Focus()
                                Throw New Exception(String.Format("The field-tag [{0}] not exist", lastvalue))
                            End If

                            isLastCharValue = False
                            lastvalue = String.Empty

                        End If

                    ElseIf item = "#" Then
                        Throw New Exception(value_format)
                    End If

                Next

                ' An unclosed tag such as "A#B" fails here.
                If isLastCharValue Then Throw New Exception(value_format)

                ' Runs only once every tag has matched, and scans the whole text, '#' characters
                ' included.
                Dim invalids As Char() = System.IO.Path.GetInvalidFileNameChars()
                Dim i As Integer = 0

                While i < invalids.Length
                    Dim c As Char = invalids(i)
                    If value.Contains(c) Then Throw New Exception("Invalid character for filename.")
                    i = i + 1
                End While

            End If

        Catch ex As Exception
            ' Every failure thrown above, including the bare "#" format message, is shown here and
            ' turns into False.
            MessageBox.Show(ex.Message, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End Try

        Return True

    End Function

    Private Sub WriteTextInEditControl(ByVal currentTextEdit As TextEdit, ByVal textToWrite As String)
        ' Inserts at SelectionStart, leaving any selected text in place, then moves the caret to
        ' the end.
        currentTextEdit.Text = currentTextEdit.Text.Insert(currentTextEdit.SelectionStart, textToWrite)
        currentTextEdit.SelectionStart = currentTextEdit.Text.Length
    End Sub

#End Region
End Class
