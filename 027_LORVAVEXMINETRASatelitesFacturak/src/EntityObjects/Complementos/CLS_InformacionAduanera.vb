' Holds one record made of Aduana and Numero strings, a Fecha DateTime, and Id and IdParte
' integers. FieldNames gives the name string for each, with ID mapping to "NUM_DOC". The
' properties only store and return values, so no format or range is enforced on any of them.
Imports System.Data.SqlClient

Namespace EntityObjects.Complementos

    Public Class CLS_InformacionAduanera

        Public Class FieldNames
            Public Const ID As String = "NUM_DOC"
            Public Const Aduana As String = "Aduana"
            Public Const Fecha As String = "Fecha"
            Public Const Numero As String = "Numero"
            Public Const IdParte As String = "IdParte"

        End Class

        Private _id As Integer
        Public Property Id As Integer
            Get
                Return Me._id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        Private _aduana As String = String.Empty
        Public Property Aduana As String
            Get
                Return Me._aduana
            End Get
            Set(ByVal value As String)
                _aduana = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing to a DateTime yields DateTime.MinValue, so an unset Fecha reads as
        ''' that minimum value and never as Nothing. Compare against DateTime.MinValue to detect an
        ''' unset date.
        ''' </summary>
        Private _fecha As DateTime = Nothing
        Public Property Fecha As DateTime
            Get
                Return Me._fecha
            End Get
            Set(ByVal value As DateTime)
                _fecha = value
            End Set
        End Property

        Private _numero As String = String.Empty
        Public Property Numero As String
            Get
                Return Me._numero
            End Get
            Set(ByVal value As String)
                _numero = value
            End Set
        End Property

        ''' <summary>
        ''' IdParte has no initializer, so it starts at 0, the same as Id.
        ''' </summary>
        Private _idParte As Integer
        Public Property IdParte As Integer
            Get
                Return Me._idParte
            End Get
            Set(ByVal value As Integer)
                _idParte = value
            End Set
        End Property

    End Class

End Namespace
