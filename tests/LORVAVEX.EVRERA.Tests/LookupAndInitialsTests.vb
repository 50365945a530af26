Imports System.Threading.Tasks
Imports LORVAVEX.EVRERA

''' <summary>
''' The lookup window (AyudaF4) with a filter word, and the initials of a name with a word that
''' holds no letters.
''' </summary>
Public Class LookupAndInitialsTests

    <Fact>
    Public Sub InitialsOfANameWithAWordWithoutLettersAreFound()
        Dim Initials As Task(Of String) = Task.Run(Function() Funciones.GetNameInitials("J - P"))
        Assert.True(Initials.Wait(5000))
        Assert.Equal("JP", Initials.Result)
    End Sub

    <Fact>
    Public Sub LookupWindowFiltersByTheWordAndReturnsTheChosenRow()
        Dim Clients As New DataTable("Clientes")
        Clients.Columns.Add("NOMBRE", GetType(String))
        Clients.Rows.Add("Juana")
        Clients.Rows.Add("Pedro")
        Using Window As New Forms.AyudaF4(Clients, "an", "NOMBRE", "Nombre")
            Window.Show()
            Assert.False(Window.IsDisposed)
            CType(Window.Controls.Find("btnAceptar", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Equal("Juana", Window.RowSelected("NOMBRE"))
        End Using
    End Sub

End Class
