''' <summary>
''' Columns of the table a CFD import fills; the first commit lacks their declarations, so each holds its own name.
''' </summary>
Public NotInheritable Class FieldNamesToImportCFD
    Public Const ANTICIPO As String = "ANTICIPO"
    Public Const CONCEPTOS As String = "CONCEPTOS"
    Public Const FECHA As String = "FECHA"
    Public Const FOLIO As String = "FOLIO"
    Public Const IMPORTE As String = "IMPORTE"
    Public Const MONEDA As String = "MONEDA"
    Public Const NOMBRE_EMISOR As String = "NOMBRE_EMISOR"
    Public Const NOMBRE_RECEPTOR As String = "NOMBRE_RECEPTOR"
    Public Const RFC_EMISOR As String = "RFC_EMISOR"
    Public Const RFC_RECEPTOR As String = "RFC_RECEPTOR"
    Public Const SERIE As String = "SERIE"
    Public Const SERIE_FOLIO As String = "SERIE_FOLIO"
    Public Const TIPO_COMPROBANTE As String = "TIPO_COMPROBANTE"
    Public Const TOTAL As String = "TOTAL"
    Public Const UUID_TIMBRE As String = "UUID_TIMBRE"
    Public Const XML As String = "XML"
End Class
