Imports LORVAVEX.MINETRA.xBook

''' <summary>The enrolment folio handler, run as the engine runs it: BookEventHandlers.ExecuteHandler.</summary>
Public Class EnrolmentFolioTests

    ''' <summary>A record that already has its document id leaves the folio alone and lets the event go on.</summary>
    <Fact>
    Public Sub SavedRecordLetsTheEventGoOn()
        Using Window As New EnrolmentForm()
            Window.Header.txtIdDoc.Text = "12"

            Assert.True(BookEventHandlers.ExecuteHandler(Window, "updatematriculafol", "", ""))
        End Using
    End Sub

    ''' <summary>The engine's capture window as the folio handler reaches it: its header's document id.</summary>
    Public Class EnrolmentForm
        Inherits Form
        Public ReadOnly Header As New EnrolmentHeader
    End Class

    Public Class EnrolmentHeader
        Public ReadOnly txtIdDoc As New TextBox
    End Class

End Class
