Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The subsets linked to an integrator (internal book iSubConjuntosIntegrador, beside its tabs
    ''' iIntegradorPestanas): which subset, by id and name, an integrator lists.
    ''' </summary>
    Public Class CLS_SubConjuntosIntegradorBAL
        Inherits Common.DataLayer.CLS_BookDAL(Of CLS_SubConjuntosIntegradorInfo)

        Public Const m_BookName As String = "iSubConjuntosIntegrador"

        Protected Overrides ReadOnly Property BookName As String
            Get
                Return m_BookName
            End Get
        End Property

        ''' <summary>The links whose set fields match the filter's.</summary>
        Public Function FindBy(ByVal Filter As CLS_SubConjuntosIntegradorInfo) As List(Of CLS_SubConjuntosIntegradorInfo)
            Return Search(Filter)
        End Function

        ''' <summary>Stores a new link (Id 0) or writes over the stored one; returns its id.</summary>
        Public Function Save(ByVal Link As CLS_SubConjuntosIntegradorInfo) As Integer
            If Link.Id > 0 Then
                UpdateRecord(Link)
                Return Link.Id
            End If
            Return InsertRecord(Link)
        End Function
    End Class
End Namespace
