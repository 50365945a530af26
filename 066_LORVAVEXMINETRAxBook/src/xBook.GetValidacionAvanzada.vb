' Builds and returns a new four-column DataTable whose texts all come from StringLookup.dc, led by
' two extra rows only when the project argument matches one looked-up value. Each row is made with
' NewRow, filled column by column by name, and attached with Rows.Add, so table order is insertion
' order. The fourth column is built from chained fragments in the first rows, from a multi-line
' StringBuilder in one row, and is left empty in the rest. The method is Shared and uses only
' locals, so each call builds its own table. Any exception shows a modal error box and returns
' Nothing instead of a partial table.
Imports System.Text
Imports System.Data.SqlClient
Imports LORVAVEX.MINETRA.MinetraCore
Imports LORVAVEX.Contaware
Imports System.ServiceModel
Imports LORVAVEX.MINETRA.Minetra
Imports System.Windows.Forms

Partial Public Class xBook

    ''' <summary>
    ''' Proyecto is used only by the Select Case below. On success the result has 54 rows when it
    ''' matches and 52 otherwise: numbers 3 to 52 give 50 values, and 10 and 12 each appear twice.
    ''' </summary>
    Public Shared Function Get_Validacion_Avanzada_(Proyecto As String) As DataTable

        'crear tabla 4 colm 
        Dim TablaDinamica As DataTable = New DataTable
        ' One row variable is reused for every entry. Each NewRow replaces the reference, so a row
        ' must already be attached with Rows.Add before the next NewRow, or it is lost.
        Dim Fila As DataRow
        ' Used only to build the multi-line fourth-column text of the row numbered 7.
        Dim RESQLQ As System.Text.StringBuilder = Nothing
        ' Stays Nothing until every row has been added, so the Return gives either the full table
        ' or Nothing.
        Dim Tablet As DataTable = Nothing

        ' Every lookup and table call sits inside this Try, so a failure in any of them goes to
        ' the single Catch.
        Try
            ' The columns are added without a type, so each is a String column. The integers
            ' assigned later are stored as text, e.g. 1 becomes "1". Sorting on this column is
            ' therefore textual, and "10" sorts before "2".
            TablaDinamica.Columns.Add(StringLookup.dc(1078674642))
            TablaDinamica.Columns.Add(StringLookup.dc(1078674635))
            TablaDinamica.Columns.Add(StringLookup.dc(1078674684))
            ' Every cell below names its column through the same four lookup keys. If a key here
            ' changes, each Fila(...) access must change with it, because a DataRow indexer given
            ' an unknown column name throws, and the Catch then returns Nothing.
            TablaDinamica.Columns.Add(StringLookup.dc(1078674666))

            ' There is no Case Else, so any other Proyecto value skips straight to the
            ' unconditional rows, and the table then starts at number 3.
            Select Case Proyecto

                ' The two rows in this branch are the only ones that depend on the argument; the
                ' branch adds exactly two rows.
                Case StringLookup.dc(1078674591)
                    ' NewRow gives a detached row with the table's four columns, and its values
                    ' are DBNull until set.
                    Fila = TablaDinamica.NewRow()
                    ' The first column carries the running number, starting at 1 here.
                    Fila(StringLookup.dc(1078674642)) = 1
                    Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677481)
                    Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674576)
                    ' The first fragment is set with = and later ones are appended with &=.
                    ' Fragments are joined with no separator, so any spacing or punctuation must
                    ' be inside the looked-up texts.
                    Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078674540)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078674479)
                    ' Only Rows.Add attaches the row; until then it is not part of the table.
                    TablaDinamica.Rows.Add(Fila)
                    Fila = TablaDinamica.NewRow()
                    Fila(StringLookup.dc(1078674642)) = 2
                    Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677395)
                    Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078675416)
                    ' The fourth column of this row is six fragments joined in order. Changing
                    ' their order changes the text.
                    Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078675271)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078675230)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078675209)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078675258)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078675141)
                    Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078675181)
                    ' When the branch runs, the table holds the two rows numbered 1 and 2 at this
                    ' point.
                    TablaDinamica.Rows.Add(Fila)
            End Select

            ''otras validaciones---------------------------------------------------------------------------

            Fila = TablaDinamica.NewRow()
            ' From here on, every row is added whatever the project argument was.
            Fila(StringLookup.dc(1078674642)) = 3
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677437)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078675100)
            ' Nine fragments are joined here. The last four keys also close the rows numbered 4
            ' and 6, so editing one of those lookups changes all three texts.
            Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078674963)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679959)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679879)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679829)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679840)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679707)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679741)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679721)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679641)
            ' The row numbered 3 is attached; it is the first row of the table when Proyecto did
            ' not match.
            TablaDinamica.Rows.Add(Fila)
            'comprobante de CHEQUES---------------------------------------------------------------------------------------------------
            Fila = TablaDinamica.NewRow()
            ' The row numbered 4 uses the same nine-fragment frame as the rows numbered 3 and 6.
            Fila(StringLookup.dc(1078674642)) = 4
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677417)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078679621)
            ' The first and fifth fragments are this row's own. The second to fourth keys are
            ' shared with the row numbered 6, and the third key is also shared with the row
            ' numbered 3.
            Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078679586)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680478)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679879)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680409)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680431)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679707)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679741)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679721)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679641)
            ' The row numbered 4 is attached, before the long row numbered 5.
            TablaDinamica.Rows.Add(Fila)

            'comprobante de EGRESO---------------------------------------------------------------------------------------------------
            Fila = TablaDinamica.NewRow()
            ' The row numbered 5 has by far the longest fourth column: 78 fragment lookups
            ' appended in order.
            Fila(StringLookup.dc(1078674642)) = 5
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677344)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078680286)
            ' The fragment key first appended a few steps below recurs eight times in this chain,
            ' so the same text appears at each of those points in the joined result.
            Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078680210)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680167)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680127)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680987)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681022)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680847)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680801)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680700)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680627)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680615)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681534)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681314)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681193)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677911)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677864)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677734)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677583)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677529)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078677542)
            ' These six appends open a pattern that repeats: a key, then a varying key, then a
            ' shared key, a varying key and a closing shared key. The next three groups keep the
            ' shared keys and change only the varying pieces.
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678422)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678227)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678163)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678041)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678058)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678972)
            ' This group and the two after it each begin with the recurring key and the same
            ' second key. Only their third and fifth keys differ, so a shared key edited once
            ' shows up in all three groups.
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678911)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678796)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678041)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678672)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678972)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678911)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678600)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678041)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679500)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678972)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678911)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679406)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678041)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679284)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678972)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078678911)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679114)
            ' This key appears again further down the same chain, so its text is repeated in this
            ' row.
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679070)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679098)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684124)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684012)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078683718)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684608)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684485)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685020)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684878)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078684847)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685665)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685615)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679070)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685511)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685543)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685451)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685491)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685473)
            ' These two keys also appear in the shared tail of the rows numbered 3, 4 and 6, so
            ' editing them affects those rows as well.
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679741)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685331)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685317)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679721)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078664473)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078685227)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078682068)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078682103)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681871)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681908)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681893)
            ' The row numbered 5 is attached after all 78 pieces have been appended. An exception
            ' partway through goes to the Catch, and no row is kept.
            TablaDinamica.Rows.Add(Fila)

            'comprobante de LIQUIDACION MANUAL---------------------------------------------------------------------------------------
            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 6
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677335)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078681806)
            ' The fourth column of this row matches the row numbered 4 fragment for fragment
            ' except the first and fifth keys. Its third column uses the same key as the row
            ' numbered 7.
            Fila(StringLookup.dc(1078674666)) = StringLookup.dc(1078681693)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680478)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679879)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078680409)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078681622)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679707)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679741)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679721)
            Fila(StringLookup.dc(1078674666)) &= StringLookup.dc(1078679641)
            ' Six rows, numbered 1 to 6, are in the table at this point when Proyecto matched, and
            ' four when it did not.
            TablaDinamica.Rows.Add(Fila)

            ' Unlike the fragment chains above, this text is built line by line. The constructor
            ' seeds the builder with the first text.
            RESQLQ = New Text.StringBuilder(StringLookup.dc(1078682569))
            ' AppendLine with no argument only ends the seeded first text with a line break, so it
            ' stands on its own line.
            RESQLQ.AppendLine()
            RESQLQ.AppendLine(StringLookup.dc(1078682462))
            RESQLQ.AppendLine(StringLookup.dc(1078682451))
            RESQLQ.AppendLine(StringLookup.dc(1078682375))
            RESQLQ.AppendLine(StringLookup.dc(1078682352))
            RESQLQ.AppendLine(StringLookup.dc(1078682291))
            RESQLQ.AppendLine(StringLookup.dc(1078682181))
            RESQLQ.AppendLine(StringLookup.dc(1078682163))
            RESQLQ.AppendLine(StringLookup.dc(1078683089))
            RESQLQ.AppendLine(StringLookup.dc(1078683129))
            RESQLQ.AppendLine(StringLookup.dc(1078683109))
            RESQLQ.AppendLine(StringLookup.dc(1078683018))
            RESQLQ.AppendLine(StringLookup.dc(1078683053))
            RESQLQ.AppendLine(StringLookup.dc(1078682844))
            ' The seed plus fourteen AppendLine calls give fifteen lines. Each AppendLine adds
            ' Environment.NewLine, so the finished text ends with a line break.
            RESQLQ.AppendLine(StringLookup.dc(1078682829))

            Fila = TablaDinamica.NewRow()
            ' The row numbered 7 shares its third-column text with the row numbered 6.
            Fila(StringLookup.dc(1078674642)) = 7
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677375)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078681806)
            ' ToString copies the builder's current text into the cell. Later changes to RESQLQ
            ' would not reach the row.
            Fila(StringLookup.dc(1078674666)) = RESQLQ.ToString()
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            ' From this row on, the fourth column is set to String.Empty, so readers get an empty
            ' string for these rows rather than DBNull.
            Fila(StringLookup.dc(1078674642)) = 8
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677254)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078682872)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 9
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677293)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078682808)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 10
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677231)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078682724)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            ' The number 10 is used a second time, so a filter on the first column equal to "10"
            ' returns two rows. This also happens for 12.
            Fila(StringLookup.dc(1078674642)) = 10
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677130)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078682659)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 11
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677199)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683625)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 12
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677161)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683571)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            ' This second row numbered 12 keeps the insertion order; Rows.Add never reorders by
            ' this column.
            Fila(StringLookup.dc(1078674642)) = 12
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677060)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683418)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)


            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 13
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677022)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683330)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)


            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 14
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673800)
            ' The third column here uses the same key as the row numbered 9, so both rows show the
            ' same text there.
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078682808)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 15
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078677049)
            ' The rows numbered 15, 16 and 17 share this third-column key, so editing that lookup
            ' changes all three rows.
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683316)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)


            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 16
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673879)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683316)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 17
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673905)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683316)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 18
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673677)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078683162)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 19
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673709)
            ' The rows numbered 19 and 20 share this third-column key.
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688207)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 20
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673615)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688207)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 21
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673640)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688133)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 22
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673825)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688121)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 23
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673780)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688043)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 24
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673541)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078687902)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 25
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673573)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078687824)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 26
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673481)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078687855)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 27
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673505)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078687799)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 28
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673464)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688662)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 29
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674315)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688693)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 30
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674372)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688622)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 31
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674398)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688559)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 32
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674408)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688450)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 33
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674346)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688391)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 34
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674252)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688320)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 35
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674284)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688262)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 36
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674193)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078689240)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 37
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674231)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078689166)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 38
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674137)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078689145)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 39
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674169)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688982)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 40
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674079)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078689020)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 41
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674107)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688924)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 42
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674004)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688950)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 43
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674034)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688839)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 44
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673940)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078688792)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 45
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078673966)
            ' From the row numbered 45 to the last one, the second and third columns are filled
            ' from the same key, so both hold identical text.
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078673966)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 46
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674898)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674898)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 47
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674835)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674835)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 48
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674860)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674860)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 49
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674759)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674759)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 50
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674933)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674933)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 51
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674785)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674785)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            TablaDinamica.Rows.Add(Fila)

            Fila = TablaDinamica.NewRow()
            Fila(StringLookup.dc(1078674642)) = 52
            Fila(StringLookup.dc(1078674635)) = StringLookup.dc(1078674742)
            Fila(StringLookup.dc(1078674684)) = StringLookup.dc(1078674742)
            Fila(StringLookup.dc(1078674666)) = String.Empty
            ' This is the last row, numbered 52. It makes 52 rows in total, or 54 when the project
            ' branch ran.
            TablaDinamica.Rows.Add(Fila)

            ' The table is handed to the result only after every Rows.Add has succeeded. This is
            ' why a failure never returns a partly filled table.
            Tablet = TablaDinamica

        Catch ex As Exception
            ' The message joins a looked-up prefix, the name of the method where the exception
            ' arose, a looked-up separator and the exception text. It is shown with an OK button
            ' and an error icon, and the call blocks until the user closes it.
            MessageBox.Show(StringLookup.dc(1078688811) & ex.TargetSite.Name & StringLookup.dc(1078689782) & ex.Message, StringLookup.dc(1078675858), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Returns the filled table, or Nothing when the Catch ran, so callers must check for
        ' Nothing before reading rows.
        Return Tablet

    End Function


End Class
