''' <summary>
''' A series of receipts with its folio ranges (Folios); FirstFolio through LastFolio bound the
''' range in use and NextFolio is the next number to hand out. One row of the series book.
''' </summary>
Public Class CLS_SerieInfo
    ''' <summary>Name of the CFDI book, whose template the catalogue helps are linked to.</summary>
    Public Const CFDI As String = "CFDI"
    ''' <summary>Column of a series row that holds its receipt type.</summary>
    Public Const IDTIPOCOMPROBANTE As String = "IDTIPOCOMPROBANTE"

    Public IsRetencion As Boolean = False
    Public Property Id As Integer
    Public Property Rfc As String = String.Empty
    Public Property OperationType As TypeCFD
    Public Property Serie As String = String.Empty
    Public Property ApprovalNumber As Integer
    Public Property ApprovalYear As Integer
    Public Property FirstFolio As Long
    Public Property LastFolio As Long
    Public Property NextFolio As Long
    Public Property Active As Boolean
    Public Property SerialKey As String = String.Empty
    Public Property XmlFolios As String = String.Empty
    Public Property BookId As Integer
    Public Property TimbraFactura As String = String.Empty
    Public Property OmitirFactura As Boolean
    Public Property Folios As New List(Of CLS_FoliosInfo)
End Class
