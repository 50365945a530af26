Namespace EntityObjects.DIOT
Public Class CLS_DIOT_Info

    ''' <summary>
    ''' A member without a value takes the previous one plus one. Transporte is 502, Descargos 512,
    ''' ObservacionesNivelPartida 558 and DiferenciasContribuciones 702. Inserting a member shifts
    ''' every later implicit code.
    ''' </summary>
    Public Enum Pedimentos
        DatosGenerales = 501
        Transporte
        Guias
        Contenedores
        Facturas
        Fechas
        CasosPedimento
        CuentasAduanerasPedimento
        Tasas
        Contribuciones
        Observaciones
        Descargos
        Destinatario = 520
        Partidas = 551
        Mercancias
        Permisos
        IdentificadoresNivelPartida
        CuentasAduanerasGarantia
        TasaNivelPartida
        ContribucionesNivelPartida
        ObservacionesNivelPartida
        Rectificaciones = 701
        DiferenciasContribuciones
        Inci = 1000
        Resumen = 1001
        Sel = 1002
    End Enum

End Class
End Namespace
