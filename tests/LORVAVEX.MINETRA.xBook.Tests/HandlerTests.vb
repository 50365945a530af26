Imports LORVAVEX.MINETRA.xBook

''' <summary>
''' The book event handlers, run as the engine runs them: BookEventHandlers.ExecuteHandler with
''' the delegate name of the registration.
''' </summary>
Public Class HandlerTests

    ''' <summary>A missing or unknown delegate name runs nothing and lets the event go on.</summary>
    <Fact>
    Public Sub UnknownOrMissingHandlerLetsTheEventGoOn()
        Using Window As New BookForm()
            Assert.True(BookEventHandlers.ExecuteHandler(Window, Nothing, "", ""))
            Assert.True(BookEventHandlers.ExecuteHandler(Window, "sinmanejador", "", ""))
            Assert.False(Window.Sheet.IsLocked)
        End Using
    End Sub

    ''' <summary>The catalogue offers the handlers of a licence type only.</summary>
    <Fact>
    Public Sub CatalogueListsTheHandlersOfALicenceType()
        Dim Offered As DataTable = BookEventHandlers.GetAvailableHandlers(0)

        Assert.Equal(33, Offered.Rows.Count)
        Assert.Contains("disableeditcontrols", Offered.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("NAME"))))
        Assert.Equal(0, BookEventHandlers.GetAvailableHandlers(9).Rows.Count)
    End Sub

    ''' <summary>Transfer types 4, 5 and 11 lock the inventory sheet; the type is compared as trimmed text.</summary>
    <Fact>
    Public Sub TransferTypesLockTheInventorySheet()
        Using Transfer As New BookForm(), Other As New BookForm()
            Transfer.Sheet.SetValue("ID Tip.Tras", " 11 ")
            Other.Sheet.SetValue("ID Tip.Tras", "04")

            BookEventHandlers.ExecuteHandler(Transfer, "inventdisableditcontrols", "", "")
            BookEventHandlers.ExecuteHandler(Other, "inventdisableditcontrols", "", "")

            Assert.True(Transfer.Sheet.IsLocked)
            Assert.False(Transfer.Observaciones.MultiLineText)
            Assert.False(Other.Sheet.IsLocked)
        End Using
    End Sub

    ''' <summary>A normal invoice cannot be saved from the integrator; an unset type counts as the service total.</summary>
    <Fact>
    Public Sub NormalInvoiceDisablesTheIntegratorSave()
        Using Normal As New BookForm(), Unset As New BookForm()
            Normal.Batches.SetValue("Variables_TipoFactura", LORVAVEX.MINETRA.xBook.CommonConstantBooks.TsValueFacturaNormal)

            BookEventHandlers.ExecuteHandler(Normal, "deshabilitagrabarintegrador", "", "")
            BookEventHandlers.ExecuteHandler(Unset, "deshabilitagrabarintegrador", "", "")

            Assert.False(Normal.ItemsBook.Enabled)
            Assert.True(Unset.ItemsBook.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Lines without a card voucher lose their amount, and the invoice is refused unless it has an
    ''' invoice type.
    ''' </summary>
    <Fact>
    Public Sub CardVoucherIsRequiredUnlessTheInvoiceHasAType()
        Using Untyped As New BookForm(), Typed As New BookForm(), Closer As New DialogCloser()
            Untyped.DetailGrid.DataSource = VoucherLines()
            Typed.DetailGrid.DataSource = VoucherLines()
            Typed.Batches.SetValue("Variables_TipoFactura", "Normal")

            Assert.False(BookEventHandlers.ExecuteHandler(Untyped, "hiltonvalidafoliofactura", "", ""))
            Assert.True(BookEventHandlers.ExecuteHandler(Typed, "hiltonvalidafoliofactura", "", ""))

            Dim Lines As DataTable = CType(Untyped.DetailGrid.DataSource, DataTable)
            Assert.Equal(250, CInt(Lines.Rows(0)("cantidad")))
            Assert.Equal(0, CInt(Lines.Rows(1)("cantidad")))
            Assert.Single(Closer.Texts)
        End Using
    End Sub

    Private Shared Function VoucherLines() As DataTable
        Dim Lines As New DataTable()
        Lines.Columns.Add("WktNumeroVoucher", GetType(String))
        Lines.Columns.Add("cantidad", GetType(Integer))
        Lines.Columns.Add("PagoConTarjeta", GetType(String))
        Lines.Rows.Add("V-001", 250, "VISA")
        Lines.Rows.Add(DBNull.Value, 100, "VISA")
        Return Lines
    End Function

    ''' <summary>
    ''' Purchase lines take their control id as amount id while none has one; a system that depends
    ''' on AP control locks the series and the items instead.
    ''' </summary>
    <Fact>
    Public Sub PurchaseLinesTakeTheirControlIdWhileNoneHasAnAmountId()
        Using Purchase As New BookForm(), ApControl As New BookForm()
            Dim Lines As New DataTable()
            Lines.Columns.Add("TotalAmountId", GetType(Integer))
            Lines.Columns.Add("LocalControlID", GetType(Integer))
            Lines.Rows.Add(DBNull.Value, 3)
            Lines.Rows.Add(0, 4)
            Purchase.DetailGrid.DataSource = Lines
            ApControl.Batches.SetValue("Variables_TipoSistema", "DependeApControl")

            BookEventHandlers.ExecuteHandler(Purchase, "cdeshabilitacontroles", "", "")
            BookEventHandlers.ExecuteHandler(ApControl, "cdeshabilitacontroles", "", "")

            Assert.Equal({3, 4}, Lines.Rows.Cast(Of DataRow)().Select(Function(r) CInt(r("TotalAmountId"))).ToArray())
            Assert.True(Purchase.gbSerie.Enabled)
            Assert.False(ApControl.gbSerie.Enabled)
            Assert.False(ApControl.ItemsBook.Enabled)
        End Using
    End Sub

End Class
