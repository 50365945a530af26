''' <summary>
''' Event data holding a row index, a column index and a Boolean enable value, with the constructor
''' filling all three properties' backing fields.
''' </summary>
Public Class DataGridEnableEventArgs
    Inherits EventArgs

    Public Sub New(row As Integer, col As Integer, val As Boolean)
        _Row = row
        _Column = col
        _EnableValue = val
    End Sub
    Public Property Column As Integer
    Public Property Row As Integer
    Public Property EnableValue As Boolean
End Class
