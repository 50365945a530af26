Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports LORVAVEX.MINETRA.Satelites.Facturak.Data
Imports LORVAVEX.EVRERA

Namespace Business

    Partial Public Class CLS_BitacoraBAL

        ''' <summary>
        ''' Writes one event of the Guardata program (grouping, download, cancellation...) to the import log,
        ''' under the signed-in user and the current time; returns the new record's Id.
        ''' </summary>
        Public Shared Function PushBitacora(ByVal Evento As String, ByVal FileName As String, ByVal FullFileName As String,
                                            ByVal IdgMaestra As Integer, ByVal Message As String, ByVal Origen As String,
                                            Optional ByVal XML As String = "") As Integer
            Dim BitacoraInfo As New CLS_BitacoraInfo With {
                .Evento = Evento, .FileName = FileName, .FullFileName = FullFileName, .IdgMaestra = IdgMaestra,
                .Message = Message, .Origen = Origen, .XML = XML, .FechaDeEvento = Now, .FechaImportacion = Now,
                .Usuario = If([GLOBAL].gUsuario Is Nothing, String.Empty, [GLOBAL].gUsuario.Login)}
            Return New CLS_BitacoraDAL().Insert(BitacoraInfo)
        End Function

    End Class

End Namespace
