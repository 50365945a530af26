Imports LORVAVEX.MINETRA.xBook

''' <summary>
''' The field rules and functions, run as the engine runs them: xBook.Validacion_Avanzada_ and
''' xBook.Funcion_Avanzada_ with the rule's name. The names are hidden strings, so a rule is named
''' here by the number its StringLookup call carries.
''' </summary>
Public Class RuleTests

    ''' <summary>A rule name the dispatcher does not know lets the value pass.</summary>
    <Fact>
    Public Sub UnknownRulePasses()
        Assert.True(xBook.Validacion_Avanzada_(Nothing, Nothing, "sinregla"))
        Assert.True(xBook.Funcion_Avanzada_(Nothing, Nothing, "sinfuncion"))
    End Sub

    ''' <summary>The total to pay is written in words, pesos and cents, into the active cell's field; a zero total writes nothing.</summary>
    <Fact>
    Public Sub TotalToPayIsWrittenInWords()
        Using Book As New BookForm(), Zero As New BookForm()
            Dim Sender As New Record()
            Sender.ActiveCell.Value = "IMPORTELETRA"
            Book.TablaActiva.SetValue("TOTAL", 1234.5)
            Zero.TablaActiva.SetValue("TOTAL", 0)

            Assert.True(xBook.Funcion_Avanzada_(Book, Sender, "1078689414"))
            Assert.False(xBook.Funcion_Avanzada_(Zero, Sender, "1078689414"))

            Assert.Equal(LORVAVEX.EVRERA.BusinessLayer.CLS_Numeric.Num2Text(1234) & " PESOS CON 50/100 M.N.", Book.TablaActiva.Disabled("IMPORTELETRA"))
            Assert.Empty(Zero.TablaActiva.Disabled)
        End Using
    End Sub

    ''' <summary>The amount of the selected cell goes, without "$" and dots, to the field to write in words.</summary>
    <Fact>
    Public Sub SelectedAmountIsHandedToTheWordsField()
        Using Book As New BookForm(), Closer As New DialogCloser()
            Dim Sender As New Record()
            Sender.ActiveCell.Value = "IMPORTELETRA"
            Sender.ActiveCell.Formula = "$1.234,C4"
            Assert.True(xBook.Funcion_Avanzada_(Book, Sender, "1078689454"))
            Assert.Equal("1234", Book.TablaActiva.Values("IMPORTELETRA"))

            Sender.ActiveCell.Formula = String.Empty
            Assert.False(xBook.Funcion_Avanzada_(Book, Sender, "1078689454"))
            Assert.Single(Closer.Texts)
        End Using
    End Sub

    ''' <summary>An identifier "0" clears "no facturar"; any other sets it and locks it.</summary>
    <Fact>
    Public Sub NoFacturarFollowsTheIdentifier()
        Using Zero As New BookForm(), Other As New BookForm()
            Zero.TablaActiva.SetValue("IDENTIFICADOR", "0")
            Other.TablaActiva.SetValue("IDENTIFICADOR", "A-17")

            xBook.Funcion_Avanzada_(Zero, Nothing, "1078689520")
            xBook.Funcion_Avanzada_(Other, Nothing, "1078689520")

            Assert.False(CBool(Zero.TablaActiva.Values("NOFACTURAR")))
            Assert.True(CBool(Other.TablaActiva.Values("NOFACTURAR")))
            Assert.True(Other.TablaActiva.Disabled.ContainsKey("NOFACTURAR"))
        End Using
    End Sub

    ''' <summary>The record's codes are copied to the destinations only when its copy flag says "sim".</summary>
    <Fact>
    Public Sub RecordCodesAreCopiedWhenTheCopyFlagIsSim()
        Dim Copy As New Record(), Keep As New Record()
        For Each Row As Record In {Copy, Keep}
            Row.SetValue(Mod_Info.CN_CODIGO1, "A1")
            Row.SetValue(Mod_Info.CN_CODIGO2, "B2")
        Next
        Copy.SetValue(Mod_Info.CN_INDCOPIA, "sim")
        Keep.SetValue(Mod_Info.CN_INDCOPIA, "N")

        xBook.Funcion_Avanzada_(Copy, Nothing, "1078686004")
        xBook.Funcion_Avanzada_(Keep, Nothing, "1078686004")

        Assert.Equal("A1", Copy.Values(Mod_Info.CN_DESTINO1))
        Assert.Equal("B2", Copy.Values(Mod_Info.CN_DESTINO2))
        Assert.False(Keep.Values.ContainsKey(Mod_Info.CN_DESTINO1))
    End Sub

    ''' <summary>The age is the whole years of the months elapsed since the birth date.</summary>
    <Fact>
    Public Sub AgeIsTheWholeYearsSinceBirth()
        Dim Older As New Record(), Younger As New Record()
        Older.SetValue(Mod_Info.CN_DTNASC, Today.AddYears(-30).AddMonths(-1))
        Younger.SetValue(Mod_Info.CN_DTNASC, Today.AddYears(-30).AddMonths(1))

        xBook.Funcion_Avanzada_(Older, Nothing, "1078685902")
        xBook.Funcion_Avanzada_(Younger, Nothing, "1078685902")

        Assert.Equal(30, Older.Values(Mod_Info.CN_IDADE))
        Assert.Equal(29, Younger.Values(Mod_Info.CN_IDADE))
    End Sub

    ''' <summary>The CPF/CGC number is read from the registration XML the record names; a missing file is reported.</summary>
    <Fact>
    Public Sub RegistrationNumberIsReadFromTheXmlFile()
        Dim File As String = Path.Combine(Path.GetTempPath(), "cadastro-" & Guid.NewGuid().ToString("N") & ".xml")
        IO.File.WriteAllText(File, "<Cadastro><Nome>Loja</Nome><" & Mod_Info.crCPFCGC & ">12345678000190</" & Mod_Info.crCPFCGC & "></Cadastro>")
        Try
            Dim Found As New Record(), Missing As New Record()
            Found.SetValue(Mod_Info.XFILNAM, File)
            Missing.SetValue(Mod_Info.XFILNAM, File & ".nada")

            Using Closer As New DialogCloser()
                xBook.Funcion_Avanzada_(Found, Nothing, "1078685941")
                xBook.Funcion_Avanzada_(Missing, Nothing, "1078685941")
                Assert.Equal("12345678000190", Found.Values(Mod_Info.XCPFCGC))
                Assert.False(Missing.Values.ContainsKey(Mod_Info.XCPFCGC))
                Assert.Equal({Mod_Info.RS08287 & File & ".nada"}, Closer.Texts.ToArray())
            End Using
        Finally
            IO.File.Delete(File)
        End Try
    End Sub

    ''' <summary>Selecting everything locks and clears the range; deselecting opens it again and keeps its values.</summary>
    <Fact>
    Public Sub SelectionLocksAndClearsTheRange()
        Dim Form As New Record()
        Dim Owner As New Record() With {.Owner = Form}
        Form.SetValue(Mod_Almac.FIELD_RANGO_DESDE, "A")
        Form.SetValue(Mod_Almac.FIELD_SELECCION, Mod_Almac.TYPE_TRUE)
        xBook.Funcion_Avanzada_(Owner, Nothing, "1078686686")
        Assert.False(Form.Enabled(Mod_Almac.FIELD_RANGO_DESDE))
        Assert.True(Form.ReadOnlyFields(Mod_Almac.FIELD_RANGO_HASTA))
        Assert.Equal(String.Empty, Form.Values(Mod_Almac.FIELD_RANGO_DESDE))

        Form.SetValue(Mod_Almac.FIELD_RANGO_DESDE, "B")
        Form.SetValue(Mod_Almac.FIELD_SELECCION, "FALSE")
        xBook.Funcion_Avanzada_(Owner, Nothing, "1078686686")
        Assert.True(Form.Enabled(Mod_Almac.FIELD_RANGO_DESDE))
        Assert.False(Form.ReadOnlyFields(Mod_Almac.FIELD_RANGO_HASTA))
        Assert.Equal("B", Form.Values(Mod_Almac.FIELD_RANGO_DESDE))
    End Sub

    ''' <summary>
    ''' The net of a reception line: by percentage, the pending kilograms times the capacity row's
    ''' net over 100; otherwise the pending quantity times the factor entered.
    ''' </summary>
    <Fact>
    Public Sub NetOfAReceptionLine()
        Dim Capacity As New DataTable()
        Capacity.Columns.Add("Item", GetType(String))
        Capacity.Columns.Add(Mod_Almac.FIELD_RECEPTION_NOTES_NETO, GetType(Double))
        Capacity.Rows.Add("CAPACIDAD", 40.0)
        Using Grid As New DataGridView() With {.DataSource = Capacity}
            Dim ByPercentage As Record = ReceptionLine(Grid, Mod_Almac.TIPO_CALCULO_PORCENTAJE, 250, 0)
            Dim ByFactor As Record = ReceptionLine(Grid, "FACTOR", 12, 3.5)

            xBook.Funcion_Avanzada_(Nothing, New Record() With {.Parent = New Record() With {.Parent = ByPercentage}}, "1078686718")
            xBook.Funcion_Avanzada_(Nothing, New Record() With {.Parent = New Record() With {.Parent = ByFactor}}, "1078686718")

            Assert.Equal(100.0, ByPercentage.Values(Mod_Almac.FIELD_RECEPTION_NOTES_NETO))
            Assert.Equal(40.0, ByPercentage.Values(Mod_Almac.FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID))
            Assert.Equal(42.0, ByFactor.Values(Mod_Almac.FIELD_RECEPTION_NOTES_NETO))
            Assert.True(ByFactor.ReadOnlyFields(Mod_Almac.FIELD_RECEPTION_NOTES_NETO))
        End Using
    End Sub

    Private Shared Function ReceptionLine(ByVal Grid As DataGridView, ByVal Calculation As String, ByVal Pending As Double, ByVal Factor As Double) As Record
        Dim Line As New Record() With {.Grid = Grid}
        Line.SetValue(Mod_Almac.FIELD_RECEPTION_NOTES_TIPO_CALCULO, Calculation)
        Line.SetValue(Mod_Almac.FIELD_ITEM_CANTIDAD_PENDIENTE, Pending)
        Line.SetValue(Mod_Almac.FIELD_RECEPTION_NOTES_PORCIENTO_APLICADO_PREPAID, Factor)
        Line.SetValue(Mod_Almac.FIELD_ITEM_CONVERSION_TYPE, Mod_Almac.CONVERSION_TYPE_DIVIDE)
        Line.SetValue(Mod_Almac.FIELD_ITEM_UNIDAD_MEDIDA_PENDIENTE, Mod_Almac.MEDIDA_KILOGRAMO)
        Return Line
    End Function

    ''' <summary>The field name and value of a column go to the record two levels above the edited value.</summary>
    <Fact>
    Public Sub ColumnFieldGoesToTheGrandparentRecord()
        Using Column As New BookForm()
            Column.Record.SetValue("FieldName", " RFC ")
            Column.Record.SetValue("FieldValue", "XAXX010101000")
            Dim Target As New Record()

            xBook.Funcion_Avanzada_(Column, New Record() With {.Parent = New Record() With {.Parent = Target}}, "1078686615")

            Assert.Equal("RFC", Target.Values("Column"))
            Assert.Equal("XAXX010101000", Target.Values("Value"))
        End Using
    End Sub

    ''' <summary>A customer attribute with a value sets its required columns as listed ("NOT:" unsets); an empty value inverts them.</summary>
    <Fact>
    Public Sub RequiredColumnsFollowTheAttributeValue()
        Dim Filled As New Record(), Empty As New Record()

        xBook.Funcion_Avanzada_(Filled, New CustomerAttribute() With {.Column = "Rfc|not:Curp", .Value = "Moral"}, "1078686635")
        xBook.Funcion_Avanzada_(Empty, New CustomerAttribute() With {.Column = "Rfc|not:Curp", .Value = ""}, "1078686635")

        Assert.Equal({True, False}, {CBool(Filled.Values("RFC")), CBool(Filled.Values("CURP"))})
        Assert.Equal({False, True}, {CBool(Empty.Values("RFC")), CBool(Empty.Values("CURP"))})
    End Sub

End Class
