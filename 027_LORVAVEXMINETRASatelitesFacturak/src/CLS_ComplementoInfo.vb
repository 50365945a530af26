' Groups two optional complement objects, a used-vehicle block and a foreign-trade block, in one
' container; both fields start as Nothing, so callers must check each one before reading it.
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects.Complementos

Public Class CLS_ComplementoInfo

    Private m_VehiculoUsado As CLS_VehiculoUsadoInfo
    Private m_CCE As CLS_ComercioExteriorInfo

    Public Property VehiculoUsado As CLS_VehiculoUsadoInfo
        Get
            Return m_VehiculoUsado
        End Get
        Set(value As CLS_VehiculoUsadoInfo)
            m_VehiculoUsado = value
        End Set
    End Property

    Public Property CCE As CLS_ComercioExteriorInfo
        Get
            Return m_CCE
        End Get
        Set(value As CLS_ComercioExteriorInfo)
            m_CCE = value
        End Set
    End Property
End Class
