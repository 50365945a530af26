Option Explicit On
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entities
Imports LORVAVEX.MINETRA.CoreFoundation.Common.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.DataAccess


Namespace DataLayer
    ''' <summary>
    ''' Data access for the payment-type catalog in the Retencion_TipoPago book. Unlike the
    ''' operation-type DAO, it keeps its own connection string.
    ''' </summary>
    Public Class CLS_TipoPago_DAL

        Public Const BookName As String = "Retencion_TipoPago"


#Region "Inicialización"
#End Region

#Region "Propiedades"

        Private _ConnectionString As String

        Public Property ConnectionString() As String
            Get
                Return Me._ConnectionString
            End Get
            Set(value As String)
                Me._ConnectionString = value
            End Set
        End Property

#End Region

#Region "Métodos"

        ''' <summary>
        ''' Constructor predeterminado de la clase, inicializa el valor del origen de datos
        ''' </summary>
        Public Sub New()
            ' Falls back to an empty string when the global configuration or its system connection
            ' string is missing, so construction never fails on configuration.
            ConnectionString = If([GLOBAL].CONFIG IsNot Nothing AndAlso Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString), [GLOBAL].CONFIG.SystemConnectionString, String.Empty)
        End Sub

#Region "Operaciones de base de datos"

        ''' <summary>
        ''' Realiza el registro de un objeto <see cref="CLS_TipoPago_Info"/>
        ''' </summary>
        ''' <param name="TipoInfo">Objeto <see cref="CLS_TipoPago_Info"/> a registrar</param>
        ''' <returns>Entero que representa el identificador del objeto que ha registrado</returns>
        Public Function Insert(TipoInfo As CLS_TipoPago_Info) As Integer

            Try
                Dim lstFieldValues As New List(Of CLS_FieldValues)

                lstFieldValues.Add(
                    New CLS_FieldValues("Tipo_De_Pago",
                                        TipoInfo.TipoDePago))

                ' Only Tipo_De_Pago is written.
                Return Functions.InsertinBook(BookName, lstFieldValues, Nothing, ConnectionString)

            Catch ex As Exception

                Throw ex
            End Try
        End Function

        ''' <summary>
        ''' Obtiene un listado de tipos de pago
        ''' </summary>
        ''' <returns>Objeto de tipo <see cref="DataTable"/> con los registros de tipo de pago.</returns>
        Public Function getTiposPAgoTable()
            Try

                Dim dao As New CoreFoundation.eBOOK.DataLayer.CLS_MAESTRA With {.ConnectionString = ConnectionString}
                ' BookName is used directly as the table name, with no lookup through
                ' GetHeaderTableName. The function is declared without As, so it returns Object,
                ' and getTiposPAgo converts that to DataTable implicitly.
                Dim TableName = BookName
                Dim dtTiposPAgo = SqlHelper.ExecuteDatatable(String.Format("SELECT * FROM {0}", TableName), ConnectionString)
                Return dtTiposPAgo

            Catch ex As Exception
                Throw ex
            End Try

        End Function

#End Region

#Region "Procedimientos auxiliare"

        ''' <summary>
        ''' Obtiene un objeto de tipo <see cref="CLS_TipoPago_Info"/> a partir del argumento Row
        ''' <paramref name="Row"/>
        ''' </summary>
        ''' <param name="Row">Objeto <see cref="DataRow"/> que contiene la información del objeto a obtener</param>
        ''' <returns>Objeto <see cref="CLS_TipoPago_Info"/> con la información obtenida.</returns>
        Public Function GetTipoPAgo(Row As DataRow) As CLS_TipoPago_Info

            Try
                Dim TipoPagoInfo As New CLS_TipoPago_Info

                With TipoPagoInfo

                    ' Only TipoDePago is mapped. A DBNull value leaves it at the default of a new
                    ' CLS_TipoPago_Info.
                    If Not IsDBNull(Row(G_Entidades.TIPO_DE_PAGO_SchemaFieldName.TipoDePago)) Then

                        .TipoDePago = CType(Row(G_Entidades.TIPO_DE_PAGO_SchemaFieldName.TipoDePago), String)


                    End If

                End With

                Return TipoPagoInfo

            Catch ex As Exception

                Throw ex
            End Try
        End Function

#End Region

#Region "Consultas"

        ''' <summary>
        ''' Obtiene un listado de tipos de pago
        ''' </summary>
        ''' <returns>Listado de objetos <see cref="CLS_TipoPago_Info"/> que representan los tipos de pago.</returns>
        Public Function getTiposPAgo() As List(Of CLS_TipoPago_Info)

            Try
                ' Always returns a list, which is empty when the table has no rows.
                Dim TiposPAgo As New List(Of CLS_TipoPago_Info)
                Dim dtTiposPAgo As DataTable = getTiposPAgoTable()

                If Not dtTiposPAgo Is Nothing Then

                    If dtTiposPAgo.Rows.Count > 0 Then

                        For Each Row As DataRow In dtTiposPAgo.Rows

                            Dim PBK_Tipo As CLS_TipoPago_Info = GetTipoPAgo(Row)

                            TiposPAgo.Add(PBK_Tipo)

                        Next
                    End If
                End If


                Return TiposPAgo

            Catch ex As Exception

                Throw ex
            End Try
        End Function

#End Region
        ''' <summary>
        ''' Seeds two payment types. Each is inserted only when Find, using that entry's FindBy,
        ''' returns Nothing against a list loaded once. The work goes through a new instance, so it
        ''' uses the connection string from the global configuration rather than
        ''' Me.ConnectionString.
        ''' </summary>
        Sub verifyDefaultRegisters()
            Try

                Dim _DAO As New CLS_TipoPago_DAL

                Dim tipos As List(Of CLS_TipoPago_Info) = _DAO.getTiposPAgo()
                Dim Tipo As CLS_TipoPago_Info

                Tipo = New CLS_TipoPago_Info

                With Tipo

                    .TipoDePago = "NO APLICABLE CORPORATIVO"

                    If tipos.Find(AddressOf Tipo.FindBy) Is Nothing Then

                        _DAO.Insert(Tipo)

                    End If

                End With

                Tipo = New CLS_TipoPago_Info

                With Tipo

                    .TipoDePago = "NO APLICABLE SERVICIOS PROFECIONALES"
                    If tipos.Find(AddressOf Tipo.FindBy) Is Nothing Then

                        _DAO.Insert(Tipo)

                    End If

                End With


            Catch ex As Exception
                Throw ex
            End Try


        End Sub

#End Region

    End Class
End Namespace
