Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace DataLayer.Interfaces

    Partial Public Class CLS_GenericSQLInterfaseDAO

        ''' <summary>
        ''' Marks as an error (IsError, FacturakErrorMessage, which the interface's feedback writes
        ''' back) an operation that lacks its receiver's RFC or its lines.
        ''' </summary>
        Private Sub VerifyMissingFields(ByVal Operacion As CLS_InterfaseGenericOperationInfo)
            Dim Faltantes As New List(Of String)
            If Operacion.Receptor Is Nothing OrElse String.IsNullOrWhiteSpace(Operacion.Receptor.Rfc) Then Faltantes.Add("RFC del receptor")
            If Operacion.Detalle Is Nothing OrElse Operacion.Detalle.Count = 0 Then Faltantes.Add("partidas")
            If Faltantes.Count > 0 Then
                Operacion.IsError = True
                Operacion.FacturakErrorMessage = String.Format("Faltan datos de la operación: {0}", String.Join(", ", Faltantes))
            End If
        End Sub

        ''' <summary>
        ''' Completes an order read from the interface: a subtotal or IVA its header leaves at 0 is
        ''' the sum of its lines' amounts or IVA.
        ''' </summary>
        Private Sub CompleteInfoGeneric(ByVal Operacion As CLS_InterfaseGenericOperationInfo)
            If Operacion.Detalle Is Nothing OrElse Operacion.Detalle.Count = 0 Then Return
            If Operacion.Subtotal = 0 Then Operacion.Subtotal = Operacion.Detalle.Sum(Function(Linea) Linea.Importe)
            If Operacion.TotalIva = 0 Then Operacion.TotalIva = Operacion.Detalle.Sum(Function(Linea) Linea.IvaImporte)
        End Sub

    End Class
End Namespace
