' Builds a fixed list of numbered entries in memory and offers checks that read values from a form
' control through chains of late-bound property reads. Get_Funcion_Avanzada_ needs no database: it
' fills a four-column DataTable row by row with StringLookup.dc strings and returns it. Each check
' walks three property gets with CallByName, compares or matches the value, shows a message box on
' failure and returns a Boolean. Every fixed text these checks show, and every member name they
' read, comes from StringLookup.dc. ConfirmDuplicateRecord alone reaches the database, through
' SqlHelper and the configured system connection string, and may ask the user to confirm.
Imports System.Data
Imports System.Text
Imports System.Text.RegularExpressions
Partial Public Class xBook

#Region "Inicializacion de Objetos"



#End Region
    ''' <summary>
    ''' Builds and returns a new table on each call, so a caller can change the result without
    ''' affecting later calls. Each block below adds one row, and the integer in the first column
    ''' runs upward from 1 in the order the rows are written.
    ''' </summary>
    Public Shared Function Get_Funcion_Avanzada_(ByVal Proyecto As String) As DataTable
        Dim DT_FA As New DataTable
        ' Columns are added by name only, so each one is of type String. The integers assigned to
        ' the first column are stored as text (7 becomes "7"), and sorting on that column is
        ' textual: "10" sorts before "2".
        With DT_FA
            .Columns.Add(StringLookup.dc(1078674642))
            .Columns.Add(StringLookup.dc(1078674635))
            .Columns.Add(StringLookup.dc(1078674684))
            .Columns.Add(StringLookup.dc(1078674666))
        End With

        ' One row variable is reused by every block: NewRow, fill the fields, then Rows.Add. A row
        ' is not part of the table until Rows.Add runs, so the fields can be set in any order
        ' before that call.
        Dim drNew As DataRow

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 1
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689772)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686587)
        drNew(StringLookup.dc(1078674666)) = StringLookup.dc(1078686487)
        ' &= appends to the field's current value, so the fourth column holds the two pieces
        ' joined with no separator. The plain assignment just above must come first, or an empty
        ' start value would not be set.
        drNew(StringLookup.dc(1078674666)) &= StringLookup.dc(1078674479)
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 2
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689681)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686500)
        drNew(StringLookup.dc(1078674666)) = StringLookup.dc(1078686440)
        ' Five pieces are joined in order for this row. Nothing is inserted between them, so any
        ' line breaks must already be inside the pieces.
        drNew(StringLookup.dc(1078674666)) &= StringLookup.dc(1078686286)
        drNew(StringLookup.dc(1078674666)) &= StringLookup.dc(1078686236)
        drNew(StringLookup.dc(1078674666)) &= StringLookup.dc(1078686260)
        drNew(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681893)
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 3
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689612)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078687198)
        ' Rows whose fourth column is String.Empty carry no extra text; only the first three
        ' columns set them apart.
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 4
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689652)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078687110)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 5
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689560)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078687077)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 6
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689595)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686915)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 6
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689595)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686915)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        ' The builder starts with one piece, and AppendLine() with no argument ends that piece's
        ' line. Each later AppendLine adds its piece followed by Environment.NewLine. For a start
        ' piece a and a piece b, the text is a, newline, b, newline, so it always ends with a line
        ' break.
        Dim TextoFA As New StringBuilder(StringLookup.dc(1078686880))
        TextoFA.AppendLine()
        TextoFA.AppendLine(StringLookup.dc(1078682462))
        TextoFA.AppendLine(StringLookup.dc(1078686730))
        TextoFA.AppendLine(StringLookup.dc(1078686752))
        TextoFA.AppendLine(StringLookup.dc(1078687719))
        TextoFA.AppendLine(StringLookup.dc(1078683129))
        TextoFA.AppendLine(StringLookup.dc(1078683018))
        TextoFA.AppendLine(StringLookup.dc(1078687653))
        TextoFA.AppendLine(StringLookup.dc(1078682844))
        TextoFA.AppendLine(StringLookup.dc(1078682829))

        ' This row takes the builder text assembled just above, so that text must be complete
        ' before this block runs.
        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 7
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689499)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078687585)
        drNew(StringLookup.dc(1078674666)) = TextoFA
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 8
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689520)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078687453)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 9
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689430)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078692309)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        ' A new builder replaces the old one; appending to the earlier builder instead would carry
        ' row 7's text into row 10. Several keys here (1078682462, 1078683018, 1078682844,
        ' 1078682829) also appear in row 7's text, so those lines read the same in both.
        TextoFA = New StringBuilder(StringLookup.dc(1078692325))
        TextoFA.AppendLine()
        TextoFA.AppendLine(StringLookup.dc(1078692241))
        TextoFA.AppendLine(StringLookup.dc(1078692118))
        TextoFA.AppendLine(StringLookup.dc(1078692099))
        TextoFA.AppendLine(StringLookup.dc(1078692039))
        TextoFA.AppendLine(StringLookup.dc(1078692004))
        TextoFA.AppendLine(StringLookup.dc(1078691891))
        TextoFA.AppendLine(StringLookup.dc(1078692821))
        TextoFA.AppendLine(StringLookup.dc(1078682462))
        TextoFA.AppendLine(StringLookup.dc(1078692781))
        TextoFA.AppendLine(StringLookup.dc(1078692648))
        TextoFA.AppendLine(StringLookup.dc(1078692597))
        TextoFA.AppendLine(StringLookup.dc(1078692428))
        TextoFA.AppendLine(StringLookup.dc(1078693340))
        TextoFA.AppendLine(StringLookup.dc(1078693366))
        TextoFA.AppendLine(StringLookup.dc(1078693295))
        TextoFA.AppendLine(StringLookup.dc(1078693144))
        TextoFA.AppendLine(StringLookup.dc(1078693111))
        TextoFA.AppendLine(StringLookup.dc(1078693055))
        TextoFA.AppendLine(StringLookup.dc(1078693842))
        TextoFA.AppendLine(StringLookup.dc(1078693858))
        TextoFA.AppendLine(StringLookup.dc(1078693792))
        TextoFA.AppendLine(StringLookup.dc(1078693635))
        TextoFA.AppendLine(StringLookup.dc(1078693664))
        TextoFA.AppendLine(StringLookup.dc(1078693577))
        TextoFA.AppendLine(StringLookup.dc(1078693619))
        TextoFA.AppendLine(StringLookup.dc(1078683018))
        TextoFA.AppendLine(StringLookup.dc(1078693534))
        TextoFA.AppendLine(StringLookup.dc(1078682844))
        TextoFA.AppendLine(StringLookup.dc(1078682829))

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 10
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689414)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078693455)
        ' ToString copies the current text into the row, so later changes to the builder no longer
        ' reach this field.
        drNew(StringLookup.dc(1078674666)) = TextoFA.ToString
        DT_FA.Rows.Add(drNew)

        ' Third text block. Its second line reuses the start piece of row 10's text, and keys such
        ' as 1078692118, 1078691891 and the closing 1078693664 to 1078682829 run also repeat from
        ' that block.
        TextoFA = New StringBuilder(StringLookup.dc(1078690257))
        TextoFA.AppendLine()
        TextoFA.AppendLine(StringLookup.dc(1078692325))
        TextoFA.AppendLine(StringLookup.dc(1078690289))
        TextoFA.AppendLine(StringLookup.dc(1078692118))
        TextoFA.AppendLine(StringLookup.dc(1078690048))
        TextoFA.AppendLine(StringLookup.dc(1078690022))
        TextoFA.AppendLine(StringLookup.dc(1078689872))
        TextoFA.AppendLine(StringLookup.dc(1078691891))
        TextoFA.AppendLine(StringLookup.dc(1078689847))
        TextoFA.AppendLine(StringLookup.dc(1078682462))
        TextoFA.AppendLine(StringLookup.dc(1078690693))
        TextoFA.AppendLine(StringLookup.dc(1078690634))
        TextoFA.AppendLine(StringLookup.dc(1078690565))
        TextoFA.AppendLine(StringLookup.dc(1078690460))
        TextoFA.AppendLine(StringLookup.dc(1078690377))
        TextoFA.AppendLine(StringLookup.dc(1078691214))
        TextoFA.AppendLine(StringLookup.dc(1078691084))
        TextoFA.AppendLine(StringLookup.dc(1078691027))
        TextoFA.AppendLine(StringLookup.dc(1078690927))
        TextoFA.AppendLine(StringLookup.dc(1078691819))
        TextoFA.AppendLine(StringLookup.dc(1078691748))
        TextoFA.AppendLine(StringLookup.dc(1078691682))
        TextoFA.AppendLine(StringLookup.dc(1078691555))
        TextoFA.AppendLine(StringLookup.dc(1078693664))
        TextoFA.AppendLine(StringLookup.dc(1078693577))
        TextoFA.AppendLine(StringLookup.dc(1078693619))
        TextoFA.AppendLine(StringLookup.dc(1078683018))
        TextoFA.AppendLine(StringLookup.dc(1078691462))
        TextoFA.AppendLine(StringLookup.dc(1078682844))
        TextoFA.AppendLine(StringLookup.dc(1078682829))

        ' Row 11 receives the text assembled just above; it is taken before row 16 rebuilds the
        ' builder.
        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 11
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689373)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078691436)
        drNew(StringLookup.dc(1078674666)) = TextoFA.ToString
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 12
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689391)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696391)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 13
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689293)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696383)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 14
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689322)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696300)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 15
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686153)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696240)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        ' Here the row is created before its text is built. This is allowed because the row only
        ' joins the table at Rows.Add, after the fourth column is set.
        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 16
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078689454)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696090)
        ' The key 1078696569 is appended as both the fifth and the last line of this text, so that
        ' piece appears twice.
        TextoFA = New StringBuilder(StringLookup.dc(1078696884))
        TextoFA.AppendLine()
        TextoFA.AppendLine(StringLookup.dc(1078696772))
        TextoFA.AppendLine(StringLookup.dc(1078696710))
        TextoFA.AppendLine(StringLookup.dc(1078696641))
        TextoFA.AppendLine(StringLookup.dc(1078696522))
        TextoFA.AppendLine(StringLookup.dc(1078696569))
        TextoFA.AppendLine(StringLookup.dc(1078696554))
        TextoFA.AppendLine(StringLookup.dc(1078696504))
        TextoFA.AppendLine(StringLookup.dc(1078697464))
        TextoFA.AppendLine(StringLookup.dc(1078697341))
        TextoFA.AppendLine(StringLookup.dc(1078697228))
        TextoFA.AppendLine(StringLookup.dc(1078697208))
        TextoFA.AppendLine(StringLookup.dc(1078696569))
        drNew(StringLookup.dc(1078674666)) = TextoFA.ToString
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 17
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686192)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697190)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 18
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686088)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697052)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 19
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686127)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078696973)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 20
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686039)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697976)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 21
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686068)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697898)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 22
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686004)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697834)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 23
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685902)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697726)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 24
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685941)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697601)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 25
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685976)
        ' Row 25 uses the same third-column key as row 21, so the two rows share that value.
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697898)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 26
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685830)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078697590)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        ' From here through row 32, the second and third columns are set from the same key, so
        ' both columns hold identical text.
        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 27
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685771)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078685771)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 28
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685801)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078685801)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 29
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078685697)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078685697)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 30
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686718)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686718)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 31
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686686)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686686)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 32
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686615)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078686615)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 33
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686635)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078694337)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        drNew = DT_FA.NewRow
        drNew(StringLookup.dc(1078674642)) = 34
        drNew(StringLookup.dc(1078674635)) = StringLookup.dc(1078686535)
        drNew(StringLookup.dc(1078674684)) = StringLookup.dc(1078694117)
        drNew(StringLookup.dc(1078674666)) = String.Empty
        DT_FA.Rows.Add(drNew)

        ' AcceptChanges is never called, so every returned row still has RowState Added.
        Return DT_FA
    End Function

#Region "Exclusivos para la pantalla de Registro de Proveedores"

    ''' <summary>
    ''' Shows one fixed message and always returns True, so a caller that uses the result as pass or
    ''' fail is never blocked.
    ''' </summary>
    Private Shared Function ShowMessage() As Boolean
        MsgBox(StringLookup.dc(1078694887))
        Return True
    End Function

    ''' <summary>
    ''' Passes when the value reached by three property reads from Control is below 5: 4 returns
    ''' True, while 5 shows a message. The Else branch has no Return, so the function yields
    ''' Boolean's default, False.
    ''' </summary>
    Private Shared Function ValidateLimit(ByVal Control As Object) As Boolean
        Try

            ' The comparison is late-bound on the Object result. A value that cannot be compared
            ' numerically with 5 throws, and so does a missing member anywhere in the chain; both
            ' go to the Catch.
            If CallByName(CallByName(CallByName(Control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078694834), CallType.Get) < 5 Then
                Return True
            Else
                MsgBox(StringLookup.dc(1078694823))

            End If
        Catch ex As Exception
            ' After this error message the function ends without a Return, so its result is False.
            MessageBox.Show(StringLookup.dc(1078694783) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function

    Private Shared Function ValidateRegexField(ByVal Control As Object) As Boolean
        Try

            ' The pattern text comes from StringLookup.dc and is used as a .NET regular expression
            ' in Regex.Match.
            Dim PatternFEDATARIO As String = StringLookup.dc(1078694675)

            ' The match is computed before the emptiness check, and the same property chain is
            ' read again on the next line.
            Dim match As Match = Regex.Match(CallByName(CallByName(CallByName(Control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get), PatternFEDATARIO)

            ' An empty value passes without being matched, so the field may be left blank. Only
            ' text that is not empty and fails the pattern is rejected: for example, "" returns
            ' True, while non-empty text with no match returns False.
            If CallByName(CallByName(CallByName(Control, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty AndAlso Not match.Success Then
                MsgBox(StringLookup.dc(1078694643))
                ' Invokes a parameterless method, named by this key, on the control itself before
                ' returning False.
                CallByName(Control, StringLookup.dc(1078694529), CallType.Method)
                Return False
            End If
            Return True
        Catch ex As Exception
            ' Shows the exception text formatted into a message, then ends without a Return, so
            ' the result is False.
            MessageBox.Show(String.Format(StringLookup.dc(1078694581), ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Accepts only when the value at one property path has a length of 12 or 13. It also requires
    ''' that, when a second property path holds text that is not empty, that text passes
    ''' CLS_RegEx.IsRFCValidPersonaFisica. Unlike the other checks here, it is Public.
    ''' </summary>
    Public Shared Function PersonaFisica_RFC(ByVal ClientForm As Object, ByVal sender As Object) As Boolean
        Try
            ' A length of 12 or 13 passes this gate; 11 or 14 shows the message and returns False.
            ' Len of Nothing is 0, so a missing value also fails here. The chain is read twice,
            ' once for each comparison.
            If (Len(CallByName(CallByName(CallByName(sender, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get)) <> 13 AndAlso Len(CallByName(CallByName(CallByName(sender, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078660789), CallType.Get), StringLookup.dc(1078660776), CallType.Get)) <> 12) Then
                MsgBox(StringLookup.dc(1078694484))
                Return False
            Else
                ' Reads a different property path from the length check, so the two checks can
                ' look at different values. An empty value skips the pattern check.
                If CallByName(CallByName(CallByName(sender, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty AndAlso Not LORVAVEX.EVRERA.BusinessLayer.CLS_RegEx.IsRFCValidPersonaFisica(CallByName(CallByName(CallByName(sender, StringLookup.dc(1078664996), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get)) Then
                    ' Shows the same message key as the length failure above.
                    MsgBox(StringLookup.dc(1078694484))
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            ' Any exception ends here without a Return, which gives False.
            MessageBox.Show(StringLookup.dc(1078694426) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function



    ''' <summary>
    ''' Decides whether saving may go ahead for records stored under Nombre_Tabla. It returns True
    ''' when a first scalar query gives 0, or when a second query's value equals the number in the
    ''' control. Otherwise it asks a Yes/No question and returns True only on Yes.
    ''' </summary>
    Private Shared Function ConfirmDuplicateRecord(ByVal Control As Object, ByVal Nombre_Tabla As String) As Boolean
        Try

            Dim _TablaInfo As System.Data.DataTable = Nothing
            Dim _tablaBD_nombre As String = String.Empty
            Dim _Resultado As Boolean = True
            Dim _consulta As Integer = 0
            ' The DataTable created here is replaced by the query result on the next step.
            _TablaInfo = New System.Data.DataTable

            ' Runs a fixed query, with no arguments, on the system connection string; only row 0
            ' of the result is used.
            _TablaInfo = LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteDatatable(StringLookup.dc(1078694444), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString)

            ' If the query returns no rows, or the value is blank after Trim, _tablaBD_nombre
            ' stays String.Empty and is still passed into both later queries.
            If Not (_TablaInfo Is Nothing) AndAlso _TablaInfo.Rows.Count > 0 Then
                If _TablaInfo.Rows(0)(StringLookup.dc(1078657652)).ToString().Trim() <> String.Empty Then
                    _tablaBD_nombre = _TablaInfo.Rows(0)(StringLookup.dc(1078657652)).ToString().Trim()
                End If
            End If

            'Formando el SQL de busqueda que se va a ejecutar para dar los datos
            MsgBox(StringLookup.dc(1078695290))
            ' String.Format places the table name as {0} and Nombre_Tabla as {1} straight into the
            ' SQL text. CInt converts the scalar result, and a result it cannot convert raises an
            ' exception that the Catch handles.
            _consulta = CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078695281), _tablaBD_nombre, Nombre_Tabla), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))

            ' A result of zero leaves nothing to compare, so the check passes.
            If _consulta = 0 Then
                _Resultado = True
            Else

                ' Second query, formatted with the same two arguments; its integer result is
                ' compared with the control's value.
                _consulta = CInt(LORVAVEX.EVRERA.DataAccess.SqlHelper.ExecuteScalar(String.Format(StringLookup.dc(1078695204), _tablaBD_nombre, Nombre_Tabla), LORVAVEX.EVRERA.GLOBAL.CONFIG.SystemConnectionString))
                Dim v As Integer = 0
                ' Reads through a different first property than the checks above. Blank text
                ' leaves v at 0, and non-numeric text makes Convert.ToInt32 throw into the Catch.
                ' For example, if the query gives 3, a field holding "3" passes, while an empty
                ' field gives 0, which differs and leads to the prompt.
                If CallByName(CallByName(CallByName(Control, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get) <> String.Empty Then
                    v = System.Convert.ToInt32(CallByName(CallByName(CallByName(Control, StringLookup.dc(1078658059), CallType.Get), StringLookup.dc(1078658107), CallType.Get), StringLookup.dc(1078657253), CallType.Get))
                End If

                If v = _consulta Then
                    _Resultado = True
                Else
                    _Resultado = False
                End If
            End If


            ' The prompt text from this key is a format string with Nombre_Tabla as {0}, so the
            ' table name appears in the question.
            If Not _Resultado Then
                Dim txt As String = StringLookup.dc(1078695069)
                Dim Existe As MsgBoxResult = MsgBox(String.Format(txt, Nombre_Tabla), MsgBoxStyle.YesNo)
                If Existe = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If


        Catch ex As Exception
            ' Errors show a message, then the function ends without a Return, so it yields False
            ' and the caller treats the save as refused.
            MsgBox(String.Format(StringLookup.dc(1078694995), ex.Message))
        End Try
    End Function

#End Region

End Class
