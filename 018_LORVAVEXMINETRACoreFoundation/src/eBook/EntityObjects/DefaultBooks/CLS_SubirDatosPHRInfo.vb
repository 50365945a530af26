' Plain data record with no behaviour: integer properties plus two strings and a date, and a
' nested class of string constants holding field names. Nothing in the class links the constants
' to the properties, so any mapping between them is done by callers.
Namespace eBook.EntityObjects.DefaultBooks
Public Class CLS_SubirDatosPHRInfo

    Public Property anio As Integer
    Public Property tipoinf As Integer
    Public Property cuenta As Integer
    Public Property depto As Integer
    Public Property sucursal As Integer
    ''' <summary>
    ''' sal00 and the twelve properties after it, through dic, are all Integer, so each value must
    ''' be a whole number within Int32 range.
    ''' </summary>
    Public Property sal00 As Integer
    Public Property ene As Integer
    Public Property feb As Integer
    Public Property mar As Integer
    Public Property abr As Integer
    Public Property may As Integer

    Public Property jun As Integer
    Public Property jul As Integer
    Public Property ago As Integer
    Public Property sep As Integer
    Public Property oct As Integer
    Public Property nov As Integer
    Public Property dic As Integer
    Public Property ini As String
    ''' <summary>
    ''' ultfha has no initializer, so when unset it holds Date's default of midnight on 1 January of
    ''' year 1, and ini and tnombremes hold Nothing.
    ''' </summary>
    Public Property ultfha As Date
    Public Property cuentadepto As Integer
    Public Property t00 As Integer
    Public Property tmes As Integer
    Public Property tacu As Integer
    Public Property tmesant As Integer
    Public Property tnombremes As String

#Region "FieldNames"
    Public Class FieldNames
        Public Const Anio As String = "Anio"
        ''' <summary>
        ''' Constant text does not always match the property's casing, for example TipoInf against
        ''' tipoinf and TnombreMes against tnombremes, so a case-sensitive comparison treats them as
        ''' different names.
        ''' </summary>
        Public Const Tipoinf As String = "TipoInf"
        Public Const Cuenta As String = "Cuenta"
        Public Const Depto As String = "Depto"
        Public Const Sucursal As String = "Sucursal"
        Public Const Sal00 As String = "Sal00"
        Public Const Ene As String = "Ene"
        Public Const Feb As String = "Feb"
        Public Const Mar As String = "Mar"
        Public Const Abr As String = "Abr"
        Public Const May As String = "May"
        Public Const Jun As String = "Jun"
        Public Const Jul As String = "Jul"
        Public Const Ago As String = "Ago"
        Public Const Sep As String = "Sep"
        Public Const Oct As String = "Oct"
        Public Const Nov As String = "Nov"
        Public Const Dic As String = "Dic"
        Public Const Ini As String = "Ini"
        Public Const UltFha As String = "UltFha"
        Public Const CuentaDepto As String = "CuentaDepto"
        Public Const T00 As String = "T00"
        Public Const Tmes As String = "Tmes"
        Public Const Tacu As String = "Tacu"
        Public Const TMesAnt As String = "TMesAnt"
        Public Const TNombreMes As String = "TnombreMes"

        ''' <summary>
        ''' These nine constants have no matching property in this class.
        ''' </summary>
        Public Const TBalance1 As String = "TBalance1"
        Public Const TBalance2 As String = "TBalance2"
        Public Const TBalance3 As String = "TBalance3"
        Public Const TResultados1 As String = "TResultados1"
        Public Const TResultados2 As String = "TResultados2"
        Public Const TResultados3 As String = "TResultados3"
        Public Const SaldoOCTAnt As String = "SaldoOCTAnt"
        Public Const SaldoNOVAnt As String = "SaldoNOVAnt"
        Public Const SaldoDICAnt As String = "SaldoDICAnt"

    End Class
#End Region
End Class
End Namespace
