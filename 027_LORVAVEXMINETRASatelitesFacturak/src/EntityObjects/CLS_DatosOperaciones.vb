' Holds one operation row, with DataBaseFieldName naming the columns: the key, the notarial
' instrument number and date, and three Decimal amounts. Each property is a plain pass-through
' with no checks. None of the amounts is computed from the others in this class.
Namespace EntityObjects


    Public Class CLS_DatosOperaciones

        Public Class DataBaseFieldName

            Public Const ID As String = "Num_Doc"
            Public Const NumInstrumentoNotarial As String = "NumInstrumentoNotarial"
            Public Const FechaInstNotarial As String = "FechaInstNotarial"
            Public Const MontoOperacion As String = "MontoOperacion"
            Public Const Subtotal As String = "Subtotal"
            Public Const IVA As String = "IVA"

        End Class

        Private m_ID As Integer

        Public Property ID As Integer
            Get
                Return m_ID
            End Get
            Set(value As Integer)
                m_ID = value
            End Set
        End Property

        ''' <summary>
        ''' An Integer, so an instrument number with letters or separators cannot be stored. An
        ''' unset number reads 0.
        ''' </summary>
        Private m_NumInstrumentoNotarial As Integer

        Public Property NumInstrumentoNotarial As Integer
            Get
                Return m_NumInstrumentoNotarial
            End Get
            Set(value As Integer)
                m_NumInstrumentoNotarial = value
            End Set
        End Property


        ''' <summary>
        ''' Date is a value type, so an unset date reads as Date.MinValue and never as Nothing.
        ''' Callers that need to detect a missing date must compare against that value.
        ''' </summary>
        Private m_FechaInstNotarial As Date

        Public Property FechaInstNotarial As Date
            Get
                Return m_FechaInstNotarial
            End Get
            Set(value As Date)
                m_FechaInstNotarial = value
            End Set
        End Property

        Private m_MontoOperacion As Decimal

        Public Property MontoOperacion As Decimal
            Get
                Return m_MontoOperacion
            End Get
            Set(value As Decimal)
                m_MontoOperacion = value
            End Set
        End Property

        ''' <summary>
        ''' MontoOperacion, Subtotal and IVA are stored independently. Setting one does not update
        ''' the others, and all three default to 0.
        ''' </summary>
        Private m_Subtotal As Decimal

        Public Property Subtotal As Decimal
            Get
                Return m_Subtotal
            End Get
            Set(value As Decimal)
                m_Subtotal = value
            End Set
        End Property

        Private m_IVA As Decimal

        Public Property IVA As Decimal
            Get
                Return m_IVA
            End Get
            Set(value As Decimal)
                m_IVA = value
            End Set
        End Property

    End Class ' End CLS_DatosOperaciones

End Namespace
