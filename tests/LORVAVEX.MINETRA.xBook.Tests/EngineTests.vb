Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.xBook

''' <summary>
''' The book engine runs the xBook delegates registered in the Special Event book for a book and
''' event (CLS_BookSpecialEvent.ExecuteEvents), against the SQL Server stand-in.
''' </summary>
Public Class EngineTests
    Implements IClassFixture(Of SqlServerStandIn)

    Public Sub New(ByVal Sql As SqlServerStandIn)
        [GLOBAL].CONFIG = Sql.Config()
        ' The rights database as the host leaves it after its sign-in and licence check.
        [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
        [GLOBAL].gUsuario = New Classes.CLS_USUARIO With {.ID = 1}
    End Sub

    ''' <summary>A delegate registered for a book's new documents runs on that event only.</summary>
    <Fact>
    Public Sub RegisteredHandlerRunsOnItsBookEvent()
        CLS_BookSpecialEvent.Save(New BookSpecialEventInfo With {.BookId = 7, .EventTypeId = BookSpecialEventInfo.eEventType.AlCrearDocumentoNuevo, .xBookDelegateName = "DisableEditControls"})

        Using NewDocument As New BookForm(), Saved As New BookForm()
            Assert.True(CLS_BookSpecialEvent.ExecuteEvents(NewDocument, 7, BookSpecialEventInfo.eEventType.AlCrearDocumentoNuevo))
            Assert.True(CLS_BookSpecialEvent.ExecuteEvents(Saved, 7, BookSpecialEventInfo.eEventType.DespuesDeGuardarDocumento))
            Assert.True(NewDocument.Sheet.IsLocked)
            Assert.False(Saved.Sheet.IsLocked)
        End Using
    End Sub

    ''' <summary>A delegate that refuses the document stops its save.</summary>
    <Fact>
    Public Sub RefusingHandlerStopsTheSave()
        CLS_BookSpecialEvent.Save(New BookSpecialEventInfo With {.BookId = 8, .EventTypeId = BookSpecialEventInfo.eEventType.AlIntentarGuardarDocumento, .xBookDelegateName = "inventvaliddocument"})

        Using Window As New BookForm(), Closer As New DialogCloser()
            Assert.False(CLS_BookSpecialEvent.ExecuteEvents(Window, 8, BookSpecialEventInfo.eEventType.AlIntentarGuardarDocumento))
            Assert.Contains("Debe registrar al menos un producto para generar la salida", Closer.Texts)
        End Using
    End Sub

    ''' <summary>An event is confirmed only by a user with the first right of the Agenda General system.</summary>
    <Fact>
    Public Sub ConfirmingAnEventNeedsTheAgendaRight()
        Dim Agenda As Integer = New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_System().Save(
            New LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects.CLS_SystemInfo With {.Code = "Agenda General", .Description = "Agenda"})

        Using Window As New BookForm(), Closer As New DialogCloser()
            Window.Params.SetValue("Estado_miEstatico", "Confirmado")
            Assert.False(BookEventHandlers.ExecuteHandler(Window, "puedeconfirmarocancelarevento", "", ""))
            Assert.Contains("Este usuario no tiene permiso", Closer.Texts)

            DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO tb_user_rights (id_user, SISTEMAID, id_right, VALOR) VALUES (1, {0}, 0, 1)", Agenda), [GLOBAL].CONFIG.PassConnectionString)
            Assert.True(BookEventHandlers.ExecuteHandler(Window, "puedeconfirmarocancelarevento", "", ""))
        End Using
    End Sub

    ''' <summary>The receipts grid stays open only to a user with the second right of the xBook system.</summary>
    <Fact>
    Public Sub ReceiptsNeedTheXBookRight()
        Dim XBook As Integer = New LORVAVEX.MINETRA.CoreFoundation.ABCP.BusinessLayer.CLS_System().Save(
            New LORVAVEX.MINETRA.CoreFoundation.ABCP.EntityObjects.CLS_SystemInfo With {.Code = LORVAVEX.MINETRA.CoreFoundation.ABCP.SystemInfo.se_xBook, .Description = "xBook"})

        Using Window As New BookForm()
            BookEventHandlers.ExecuteHandler(Window, "monyordisablecontrolsrecibos", "", "")
            Assert.False(Window.gridRecibos.Enabled)
            Assert.True(Window.BookTreeView.ButtonsHandled)

            DataAccess.SqlHelper.ExecuteNonQuery(String.Format("INSERT INTO tb_user_rights (id_user, SISTEMAID, id_right, VALOR) VALUES (1, {0}, 1, 1)", XBook), [GLOBAL].CONFIG.PassConnectionString)
            BookEventHandlers.ExecuteHandler(Window, "monyordisablecontrolsrecibos", "", "")
            Assert.True(Window.gridRecibos.Enabled)
        End Using
    End Sub

End Class
