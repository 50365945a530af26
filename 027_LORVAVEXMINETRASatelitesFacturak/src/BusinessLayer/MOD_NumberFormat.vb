Imports System.Runtime.CompilerServices

Namespace BusinessLayer
    ''' <summary>
    ''' The addendas' number formatting (the first commit lacks it; written from its caller): a whole
    ''' number gives that many decimals, any other expression goes to the VB Format function.
    ''' </summary>
    Public Module MOD_NumberFormat
        <Extension()>
        Public Function GetFormatString(ByVal Value As Double, ByVal FormatExpression As String) As String
            Dim Decimals As Integer
            If Integer.TryParse(FormatExpression, Decimals) Then Return Value.ToString("F" & Decimals, Globalization.CultureInfo.InvariantCulture)
            Return Format(Value, FormatExpression)
        End Function
    End Module
End Namespace
