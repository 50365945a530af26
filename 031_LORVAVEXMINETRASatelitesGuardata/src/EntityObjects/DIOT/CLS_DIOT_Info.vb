' Numbers the record types of a pedimento data set in one enum, in ranges: 501 to 520 for
' pedimento-level records, 551 to 558 for partida-level ones, 701 and 702 for rectifications, then
' 1000 to 1002.
Namespace EntityObjects.DIOT
Public Class CLS_DIOT_Info

    Public Enum Pedimentos
        DatosGenerales = 501
        ''' <summary>
        ''' Unnumbered members take the previous value plus one, so Transporte is 502 and Descargos
        ''' 512; inserting a member shifts every value after it up to the next explicit number.
        ''' </summary>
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
        ' The names CLS_DIOT_BAL reads the SAT data files by: each stands for the number of its record
        ' type above, the number the files are named with (e.g. ..._501.asc).
        DIOT_House = DatosGenerales
        DIOT_TM = Transporte
        DIOT_G = Guias
        DIOT_CR = Contenedores
        DIOT_F = Facturas
        DIOT_FP = Fechas
        DIOT_CP = CasosPedimento
        DIOT_CAGPB = CuentasAduanerasPedimento
        DIOT_TP = Tasas
        DIOT_CPE = Contribuciones
        DIOT_OP = Observaciones
        DIOT_DA = Descargos
        DIOT_DST = Destinatario
        DIOT_PAT = Partidas
        DIOT_MRCJ = Mercancias
        DIOT_PRMS = Permisos
        DIOT_IDLIPA = IdentificadoresNivelPartida
        DIOT_CAGPA = CuentasAduanerasGarantia
        DIOT_TPA = TasaNivelPartida
        DIOT_CPEA = ContribucionesNivelPartida
        DIOT_OPA = ObservacionesNivelPartida
        DIOT_RPED = Rectificaciones
        DIOT_DCDO = DiferenciasContribuciones
    End Enum

End Class
End Namespace
