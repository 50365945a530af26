' Computes totals for the passed header object through late binding and writes them back onto it.
' Every read and write goes through CallByName on one property of that object, with member names
' and keys fetched from StringLookup, so nothing is type-checked until run time.
' CalculateAndWriteTotals reads value, discount, tax and SH fields and derives TotalDiscount,
' SalesTaxComputed and result. It stores these rounded, then reads one key back and subtracts five
' more fields from it to store Others. CanExecute ignores both arguments and returns True.
Imports MinetraCore.BusinessEntities

Imports System.Data.SqlClient

Imports LORVAVEX.MINETRA.Common
Imports MinetraData.Entities
Imports MinetraLogic.BusinessLogic

Partial Public Class xBook


#Region " DEFAULTS "

#End Region

#Region " PRIVATE METHODS "
    ''' <summary>
    ''' Returns True after all writes succeed. Any exception not caught by the inner Try blocks is
    ''' shown in a message box, and the function then falls through to the Boolean default, False.
    ''' The sender parameter is not read.
    ''' </summary>
    Private Shared Function CalculateAndWriteTotals(ByVal QuoteHeader As Object, ByVal sender As Object) As Boolean
        Try

            ' Each accumulator starts at 0, so a failed guarded read, or a discount type that
            ' matches no case, leaves that term at 0 in the total.
            Dim value As Double = 0 : Dim SalesTaxComputed As Double = 0 : Dim result As Double = 0
            Dim TotalDiscount As Double = 0
            Dim SalesTaxRate As Double = 0
            Dim SH As Double = 0

            Dim DiscType As String = CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699876)).ToString().Trim()
            Dim DiscRate As Double = 0
            ' Unlike the guarded reads below, this converts the trimmed text to Double implicitly,
            ' so non-numeric text throws to the outer Catch and aborts the whole calculation.
            DiscRate = CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699792)).ToString().Trim()
            Dim QuoteTaxType As String = CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699739)).ToString().Trim()

            ' Each of these four reads has its own Try, so a missing or non-numeric field falls
            ' back to 0 instead of aborting.
            Try
                value = CDbl(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699753)).ToString().Trim())
            Catch
                value = 0
            End Try
            Try
                SH = CDbl(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078658510)).ToString().Trim)
            Catch
                SH = 0
            End Try
            Try
                SalesTaxRate = CDbl(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699723)).ToString().Trim())
            Catch
                SalesTaxRate = 0
            End Try
            Try
                SalesTaxComputed = CDbl(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699766)).ToString().Trim())
            Catch
                SalesTaxComputed = 0
            End Try

            ' With the rate branch, value 200 and DiscRate 10 give TotalDiscount 20. With the
            ' other non-zero branch, DiscRate itself is the amount. An unmatched type keeps 0.
            Select Case DiscType
                Case StringLookup.GetString(1078657395)
                    TotalDiscount = 0
                Case StringLookup.GetString(1078701477)
                    TotalDiscount = value * (DiscRate / 100)
                Case StringLookup.GetString(1078701405)
                    TotalDiscount = DiscRate
            End Select

            ' Same lookup key as the rate-based discount case. Only this branch recalculates tax,
            ' on the discounted amount: (200 - 20) * (5 / 100) = 9. Other branches keep the
            ' SalesTaxComputed value read earlier.
            If QuoteTaxType = StringLookup.GetString(1078701477) Then
                SalesTaxComputed = (value - TotalDiscount) * (SalesTaxRate / 100)
                ' This call and the two below pass the tax key with a Boolean flag: True here and
                ' in the Else branch, False in the middle branch.
                CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), True)
            ElseIf QuoteTaxType = StringLookup.GetString(1078701397) Then
                CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), False)
            Else
                CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657877), CallType.Method, StringLookup.GetString(1078699766), True)
            End If

            ' Continuing the example with SH 15: 200 + 9 - 20 + 15 = 204.
            result = value + SalesTaxComputed - TotalDiscount + SH
            ' Each figure is rounded to 5 decimals and passed as text to the write method. The
            ' unrounded result stays in the local variable.
            CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699753), Math.Round(value, 5).ToString)
            CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699669), Math.Round(TotalDiscount, 5).ToString)
            CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699766), Math.Round(SalesTaxComputed, 5).ToString)
            CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699711), Math.Round(result, 5).ToString)

            ' This reads the same key that the rounded result was just written under, so the read
            ' must stay after that write. The Double conversion is implicit and unguarded.
            Dim FandB As Double = CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699711))
            ' IIf evaluates both branches, so the field is read twice. Null or empty becomes 0;
            ' any other text is converted to Double, and non-numeric text throws to the outer
            ' Catch.
            Dim Subsistence As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699690))) = True, 0, CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699690)))
            Dim ICT As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699615))) = True, 0, CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699615)))
            Dim Supplies As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699600))) = True, 0, CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699600)))
            Dim EquipmentRent As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699587))) = True, 0, CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699587)))
            Dim Trainings As Double = IIf(String.IsNullOrEmpty(CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699630))) = True, 0, CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078657502), CallType.Get, StringLookup.GetString(1078699630)))
            ' Whatever the five subtracted fields don't account for. It goes negative when they
            ' exceed FandB. Unlike the totals above, it is written without rounding.
            Dim Others As Double = FandB - Subsistence - ICT - Supplies - EquipmentRent - Trainings
            CallByName(CallByName(QuoteHeader, StringLookup.GetString(1078660334), CallType.Get), StringLookup.GetString(1078665682), CallType.Method, StringLookup.GetString(1078699549), Others.ToString())

            Return True
        Catch ex As Exception
            MsgBox(String.Format(StringLookup.GetString(1078705419), ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' Ignores both arguments and always returns True.
    ''' </summary>
    Private Shared Function CanExecute(ByVal Invoice As Object, ByVal sender As Object) As Boolean
        Return True
    End Function

#End Region

#Region " CONSTRUCTORS "
#End Region

#Region "PROPERTIES"

#End Region

#Region "Common FUNCTIONS"

#End Region

#Region " PUBLIC METHODS "
#End Region

#Region "Quote"

#End Region

#Region "Contract"

#End Region

#Region "Service"

#End Region

#Region "Invoice"

#End Region

#Region "Supp Invoices"

#End Region

#Region "Payment"

#End Region

#Region "xStorageDoc"


#End Region

#Region "xExport"
#End Region

#Region "Common"

#End Region

#Region "USERS"

#End Region
End Class
