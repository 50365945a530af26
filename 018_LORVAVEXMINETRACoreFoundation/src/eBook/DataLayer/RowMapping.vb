Imports System.Reflection

Namespace eBook.DataLayer
    ''' <summary>
    ''' Fills a settings object from a row, through the class of its column names (each constant
    ''' names a column and, by its own name, the property that column fills).
    ''' </summary>
    Friend Module RowMapping
        ''' <summary>A column the table lacks, or a null, leaves the property's default.</summary>
        Friend Sub FillSettings(ByVal Target As Object, ByVal FieldNames As Type, ByVal Row As DataRow)
            For Each Column As FieldInfo In FieldNames.GetFields(BindingFlags.Public Or BindingFlags.Static)
                Dim ColumnName As String = CStr(Column.GetValue(Nothing))
                Dim Member As PropertyInfo = Target.GetType.GetProperty(Column.Name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If Member Is Nothing OrElse Not Member.CanWrite OrElse Not Row.Table.Columns.Contains(ColumnName) OrElse IsDBNull(Row(ColumnName)) Then Continue For
                Member.SetValue(Target, ToPropertyValue(Row(ColumnName), Member.PropertyType))
            Next
        End Sub

        ''' <summary>A stored value as the property's type: flags are stored as 1/0, enumerations as their number (in a number column, a decimal such as 1.000000).</summary>
        Private Function ToPropertyValue(ByVal Value As Object, ByVal Type As Type) As Object
            Dim Text As String = Convert.ToString(Value, Globalization.CultureInfo.InvariantCulture).Trim
            Dim Number As Decimal
            Dim IsNumber As Boolean = Decimal.TryParse(Text, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Number)
            If Type Is GetType(Boolean) Then
                Return (IsNumber AndAlso Number = 1) OrElse String.Equals(Text, Boolean.TrueString, StringComparison.OrdinalIgnoreCase)
            ElseIf Type.IsEnum Then
                If IsNumber Then Return [Enum].ToObject(Type, CInt(Number))
                Return [Enum].Parse(Type, Text, True)
            ElseIf Type Is GetType(String) Then
                Return Text
            End If
            Return Convert.ChangeType(Value, Type)
        End Function
    End Module
End Namespace
