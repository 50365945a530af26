Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer

Namespace Common.DataLayer
    ''' <summary>
    ''' One column and the value to write into it when a document is stored in a book, with the
    ''' kind of value it is.
    ''' </summary>
    Public Class CLS_FieldValues
        Public Property FieldName As String
        Public Property Value As Object
        Public Property FieldType As ModEnums.FieldType

        Public Sub New(ByVal FieldName As String, ByVal Value As Object, Optional ByVal FieldType As ModEnums.FieldType = ModEnums.FieldType.Text)
            Me.FieldName = FieldName
            Me.Value = Value
            Me.FieldType = FieldType
        End Sub

        ''' <summary>
        ''' The value as the database takes it: numbers, dates and yes/no values given as text are
        ''' converted to their kind; an empty value is NULL.
        ''' </summary>
        Public Function DatabaseValue() As Object
            If Value Is Nothing OrElse IsDBNull(Value) Then Return DBNull.Value
            Dim Text As String = Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture)
            Select Case FieldType
                Case ModEnums.FieldType.Number
                    If TypeOf Value Is String Then
                        If Text.Trim().Length = 0 Then Return DBNull.Value
                        Dim Number As Decimal
                        If Decimal.TryParse(Text, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, Number) Then Return Number
                    End If
                Case ModEnums.FieldType.Date
                    If TypeOf Value Is String Then
                        If Text.Trim().Length = 0 Then Return DBNull.Value
                        Dim Moment As Date
                        If Date.TryParse(Text, Moment) Then Return Moment
                    End If
                Case ModEnums.FieldType.Boolean
                    If TypeOf Value Is String Then
                        Select Case Text.Trim().ToUpperInvariant()
                            Case "1", "TRUE", "SI", "SÍ", "S", "Y", "YES" : Return True
                            Case "0", "FALSE", "NO", "N", "" : Return False
                        End Select
                    End If
            End Select
            Return Value
        End Function
    End Class
End Namespace
