' PARA \\
Public NotInheritable Class SatelliteDataHolder

#Region " PROPERTIES "
    Public Property Timestamp() As Date
    Public Property Label() As String
    ''' <summary>
    ''' Holds the service list records beside Label and Timestamp, and is Nothing until assigned.
    ''' </summary>
    Public Property Entries() As LORVAVEX.MINETRA.Satelites.Guardata.ServiceReference1_LANTERO.ZW08_ST_LIST_XML()
#End Region

End Class
