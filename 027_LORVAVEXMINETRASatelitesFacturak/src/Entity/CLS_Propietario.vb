' Holds two text values for an owner record, each starting as String.Empty and stored without
' checks. Two nested classes give names for them: FieldNames through p.a calls and Fields through
' constants.
Namespace Entity
Public Class CLS_Propietario

    Dim _numRegIdTrib As String = String.Empty
    Public Property NumRegIdTrib() As String
        Get
            Return _numRegIdTrib
        End Get
        Set(ByVal value As String)
            _numRegIdTrib = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is spelled _resifencFiscal while its property is ResidenciaFiscal, so code
    ''' inside the class must use the field's spelling.
    ''' </summary>
    Dim _resifencFiscal As String = String.Empty
    Public Property ResidenciaFiscal() As String
        Get
            Return _resifencFiscal
        End Get
        Set(ByVal value As String)
            _resifencFiscal = value
        End Set
    End Property

    Public Class FieldNames
        Public Overridable ReadOnly Property PropietarioNumRegIdTrib As String
            Get
                Return p.a(917183188)
            End Get
        End Property

        Public Overridable ReadOnly Property ResidenciaFiscal As String
            Get
                Return p.a(917295995)
            End Get
        End Property

    End Class

    Public Class Fields

        Public Const PropietarioNumRegIdTrib As String = "PropietarioNumRegIdTrib"
        ''' <summary>
        ''' The constant is named ResidenciaFiscal, but its value carries the Propietario prefix. In
        ''' FieldNames, by contrast, the first member carries that prefix in its own name.
        ''' </summary>
        Public Const ResidenciaFiscal As String = "PropietarioResidenciaFiscal"

    End Class

End Class
End Namespace
