Imports LORVAVEX.MINETRA.xBook

''' <summary>
''' The field rule that checks a column's value against the pattern its properties give, run as
''' the engine runs it: xBook.Funcion_Avanzada_ with the rule's number.
''' </summary>
Public Class PatternRuleTests

    ''' <summary>A value that does not match the column's pattern is refused and reported; a matching one passes.</summary>
    <Fact>
    Public Sub ValueOutsideTheColumnPatternIsRefused()
        Using Closer As New DialogCloser()
            Dim Wrong As New PatternColumn() With {.Column = "^[0-9]{5}$", .Value = New With {.Data = New TextBox() With {.Text = "12AB"}}}
            Dim Right As New PatternColumn() With {.Column = "^[0-9]{5}$", .Value = New With {.Data = New TextBox() With {.Text = "06600"}}}

            Assert.False(xBook.Funcion_Avanzada_(Nothing, Wrong, "1078686535"))
            Assert.True(xBook.Funcion_Avanzada_(Nothing, Right, "1078686535"))

            Assert.True(Wrong.Focused)
            Assert.Single(Closer.Texts)
        End Using
    End Sub

End Class

''' <summary>A column of the engine with a pattern (Properties.Column), its value's text and its focus.</summary>
Public Class PatternColumn
    Inherits Record
    Public Value As Object
    Public Focused As Boolean

    Public Sub Focus()
        Focused = True
    End Sub
End Class
