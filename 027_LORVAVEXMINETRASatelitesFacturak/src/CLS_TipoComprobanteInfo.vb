''' <summary>
''' A receipt type (row of eFact_OperType): the CFD type it issues, the operation, the direction
''' (issued or received) and the print layout (report) that goes with it.
''' </summary>
Public Class CLS_TipoComprobanteInfo
    Public Property Id As Integer
    Public Property Descripcion As String = String.Empty
    Public Property TipoCfd As TypeCFD
    Public Property TipoOperacion As TipoOperacion
    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection
    Public Property IsRetencion As Boolean
    Public Property ReportName As String = String.Empty
    Public Property Report As String = String.Empty
    Public Property ReportType As String = String.Empty

    ''' <summary>
    ''' Fits Predicate(Of CLS_TipoComprobanteInfo), so List.Find(AddressOf key.FindBy) finds the
    ''' stored type with this one's description.
    ''' </summary>
    Public Function FindBy(ByVal TipoInfo As CLS_TipoComprobanteInfo) As Boolean
        Return TipoInfo.Descripcion = Descripcion
    End Function
End Class
