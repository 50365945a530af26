Partial Public Class xBook

    ''' <summary>
    ''' Rule routines that the dispatchers and the event-price composites name, whose code is not
    ''' part of this build: each one says so.
    ''' </summary>
    Private Shared Function RoutineNotInBuild(ByVal Name As String) As Boolean
        Throw New NotSupportedException(String.Format("La rutina {0} no forma parte de esta compilación.", Name))
    End Function

    Public Shared Function RentaSalon(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("RentaSalon")
    End Function

    Public Shared Function Totales(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("Totales")
    End Function

    Public Shared Function TecmEventoDuracPrecio(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("TecmEventoDuracPrecio")
    End Function

    Public Shared Function CamBanqEventoDuracPrecio(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("CamBanqEventoDuracPrecio")
    End Function

    Public Shared Function VillBanqEventoDuracPrecio(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("VillBanqEventoDuracPrecio")
    End Function

    Public Shared Function BraneNiaDuracionEvento(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("BraneNiaDuracionEvento")
    End Function

    Public Shared Function BraneNiaRentaSalon(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("BraneNiaRentaSalon")
    End Function

    Public Shared Function BraneNiaTotales(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("BraneNiaTotales")
    End Function

    Public Shared Function PRUEBA_ObtenerFecha(ByVal Book As Object, ByVal sender As Object) As Boolean
        Return RoutineNotInBuild("PRUEBA_ObtenerFecha")
    End Function

End Class
