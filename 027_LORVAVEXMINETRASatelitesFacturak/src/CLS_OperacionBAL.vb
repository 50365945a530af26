' Coordinates the saving, lookup and table upkeep of operation records, passing each request to a
' CLS_OperacionDAO. Save first runs a private GetOperacion lookup that copies the stored Id,
' BookId and status flags onto the caller's object, then inserts, updates or returns the existing
' Id. Most read methods swap m_OperacionDAO for a new DAO that carries over the current
' ConnectionString, so later calls such as Save or UpdateStatusGenerado go through that latest
' instance. The maintenance methods walk the comprobante series or types to check, create or alter
' their books.
Imports System.Windows.Forms
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataContracts
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Complementos
Imports LORVAVEX.MINETRA.Satelites.Facturak.DataAccess
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.CFDI3_3Lib.Cfd3_3Info

Partial Public Class CLS_OperacionBAL

#Region " Private Members "
    ''' <summary>
    ''' Shared DAO behind every data call here; several getters replace it, so it is mutable state
    ''' that later calls depend on.
    ''' </summary>
    Protected m_OperacionDAO As CLS_OperacionDAO
    ''' <summary>
    ''' Defaults to the application's startup folder until TempPath is set.
    ''' </summary>
    Private m_TempPath As String = Application.StartupPath
    Public m_ErrorLimites As Boolean = False ' * si es true NO generamos el CFDi, la idea es que se saque masiva y manualmente !!!
    Private m_OperacionDAOAux As New CLS_OperacionDAO
    Private m_SeriesIds As New List(Of Integer)
#End Region

#Region " Constructors "

    ''' <summary>
    ''' The DAO starts with its own default connection string until ConnectionString is assigned.
    ''' </summary>
    Public Sub New()
        Me.m_OperacionDAO = New CLS_OperacionDAO
    End Sub
#End Region

#Region " Properties "

	''' <summary>
	''' The connection string lives only in the current DAO, which is why every method that replaces
	''' m_OperacionDAO copies this value into the new instance first.
	''' </summary>
	Public Property ConnectionString() As String
        Get
            Return Me.m_OperacionDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
			Me.m_OperacionDAO.ConnectionString = Value
		End Set
	End Property

	Public Property TempPath() As String
		Get
			Return m_TempPath
		End Get
		Set(ByVal Value As String)
			m_TempPath = Value
		End Set
	End Property
#End Region

#Region " Public Methods "
	''' <summary>
	''' Looks the operation up by serie and control number, then acts on what it finds. If there is
	''' no usable record it inserts. If the record exists but is not generated it updates. If it is
	''' already generated nothing is written: a match with Id 15 and IsGenerated True just returns
	''' 15.
	''' </summary>
	Public Overridable Function Save(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		Try

			' The lookup fills OperacionInfo's Id, BookId, IsGenerated and IsCancelled, and the
			' branches below read those values.
			If Not Me.GetOperacion(SerieInfo, OperacionInfo) Then
				Return Me.m_OperacionDAO.Insert(SerieInfo, OperacionInfo)
			Else
				If Not OperacionInfo.IsGenerated Then
					Return Me.m_OperacionDAO.Update(OperacionInfo)
				Else
					Return OperacionInfo.Id
				End If
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Takes the serie's BookId onto the operation before the UUID update so the DAO has the book
	''' to write to.
	''' </summary>
	Public Overridable Function ActualizarUUID(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		Try
			OperacionInfo.BookId = SerieInfo.BookId
			Return Me.m_OperacionDAO.UpdateUUID(OperacionInfo)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Keyed by TipoComprobante rather than by serie, and with no IsGenerated guard, so any record
	''' the lookup finds is updated.
	''' </summary>
	Public Overridable Function Save(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		Try
			If Not Me.GetOperacion(OperacionInfo) Then
				Return Me.m_OperacionDAO.Insert(OperacionInfo)
			Else
				Return Me.m_OperacionDAO.Update(OperacionInfo)
			End If
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Overridable Function UpdateOperacionComprobante(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		Try
			Return Me.m_OperacionDAO.UpdateOperacionComprobante(OperacionInfo)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Only the comercio exterior book name leads to an insert; for any other name it returns False
	''' and writes nothing.
	''' </summary>
	Public Overridable Function SaveTo(ByVal BookName As String, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
		Dim insertStatus As Boolean = False

		Try
			If BookName = CLS_ComercioExteriorBAL.BookName Then
				insertStatus = Me.m_OperacionDAO.InsertCCE2(OperacionInfo)
			End If

			Return insertStatus
		Catch ex As Exception
			Throw ex
		End Try
	End Function

    Public Function SavePDFFile(ByVal OperacionInfo As CLS_OperacionInfo) As Integer
		Try
			Return Me.m_OperacionDAO.UpdatePDFFile(OperacionInfo)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Builds a probe holding only the Id and returns whatever the DAO gives back for that serie.
	''' </summary>
	Public Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionId As Integer) As CLS_OperacionInfo
		Try
            Dim OperacionDAO As New CLS_OperacionDAO
            OperacionDAO.ConnectionString = ConnectionString
            Me.m_OperacionDAO = OperacionDAO
            Dim OperacionInfo As New CLS_OperacionInfo
            OperacionInfo.Id = OperacionId
            OperacionInfo = Me.m_OperacionDAO.GetOperacion(SerieInfo, OperacionInfo)
            Return OperacionInfo
        Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Function GetOperacionByComprobante(ByVal SerieInfo As CLS_SerieInfo, ByVal OperationBookId As Integer, ByVal OperationId As Integer) As CLS_OperacionInfo
		Try
			Dim OperacionDAO As New CLS_OperacionDAO
			OperacionDAO.ConnectionString = ConnectionString
			Me.m_OperacionDAO = OperacionDAO
			Dim OperacionInfo As New CLS_OperacionInfo
			OperacionInfo.Id = OperationId
			OperacionInfo = Me.m_OperacionDAO.GetOperacionByComprobante(SerieInfo, OperationBookId, OperacionInfo.Id)
			Return OperacionInfo
		Catch ex As Exception
			Throw ex
		End Try
	End Function

    ''' <summary>
    ''' The DAO receives Num_Doc and ConnString directly; the empty default for ConnString is passed
    ''' through as is.
    ''' </summary>
    Public Function GetOperacionByComprobantePago(ByVal Num_Doc As String, Optional ByVal ConnString As String = "") As CLS_OperacionInfo
        Try
            Dim OperacionDAO As New CLS_OperacionDAO
            OperacionDAO.ConnectionString = ConnectionString
            Me.m_OperacionDAO = OperacionDAO
            Dim OperacionInfo As New CLS_OperacionInfo
            ' A non-numeric Num_Doc leaves Id at 0 rather than raising an error.
            Integer.TryParse(Num_Doc, OperacionInfo.Id)
            OperacionInfo = Me.m_OperacionDAO.GetOperacionByComprobantePago(Num_Doc, ConnString)
            Return OperacionInfo
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Passes False as the DAO's first flag. CamposExtra and SkipSeriesId are forwarded unchanged.
    ''' </summary>
    Public Function GetOperacionesPendientesTable(Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Dim OperacionDAO As New CLS_OperacionDAO
            OperacionDAO.ConnectionString = ConnectionString

            Me.m_OperacionDAO = OperacionDAO
            Return Me.m_OperacionDAO.GetOperacionesTable(False, CamposExtra, SkipSeriesId)
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Unlike the method above, it calls GetOperacionesTableALDEVIA with True as the first flag.
    ''' </summary>
    Public Function GetOperacionesPendientesTableAll(Optional CamposExtra As String = "", Optional SkipSeriesId As List(Of Integer) = Nothing) As DataTable
        Try
            Dim OperacionDAO As New CLS_OperacionDAO
            OperacionDAO.ConnectionString = ConnectionString

            Me.m_OperacionDAO = OperacionDAO
            Return Me.m_OperacionDAO.GetOperacionesTableALDEVIA(True, CamposExtra, SkipSeriesId)
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Loads the same pending table as GetOperacionesPendientesTable with no extra fields or
    ''' skipped series, then keeps only the logged user's rows.
    ''' </summary>
    Public Function GetOperacionesPendientesTablePorUsuario() As DataTable
		Try
			Dim OperacionDAO As New CLS_OperacionDAO
			OperacionDAO.ConnectionString = ConnectionString
			Me.m_OperacionDAO = OperacionDAO
            Dim TblComp As DataTable = Me.m_OperacionDAO.GetOperacionesTable(False, String.Empty, Nothing)

			'Filtramos por el usuario logeado
            Dim resultados() As DataRow = TblComp.[Select]("userid = '" & LORVAVEX.EVRERA.[GLOBAL].gUsuario.Iniciales.Trim.Replace("'", "''") & "'")
			Dim nuevaTablaPorUsuario As DataTable = Nothing

			' Clone copies only the columns, so when no row matches the result is an empty table
			' with the same schema.
			nuevaTablaPorUsuario = TblComp.Clone

			For Each filaXUsuario As DataRow In resultados
				nuevaTablaPorUsuario.ImportRow(filaXUsuario)
			Next

			Return nuevaTablaPorUsuario
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Function GetLastOperacion(ByVal serie As String) As Integer
		Try
			Dim OperacionDAO As New CLS_OperacionDAO
			OperacionDAO.ConnectionString = ConnectionString
			Me.m_OperacionDAO = OperacionDAO
			Return Me.m_OperacionDAO.GetLastOperacion(serie)
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' A cancelled record counts as not found. Id is reset to 0 so Save inserts a fresh record, and
	''' IsCancelled is still copied from the stored one.
	''' </summary>
	Private Function GetOperacion(ByVal SerieInfo As CLS_SerieInfo, ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
		Try
			Dim stat As Boolean
			Dim OperationInfo As CLS_OperacionInfo = Me.m_OperacionDAO.GetOperacionByNumeroControl(SerieInfo, OperacionInfo)
			If OperationInfo IsNot Nothing AndAlso Not OperationInfo.IsCancelled Then ' no es un comprobante cancelado
				OperacionInfo.Id = OperationInfo.Id
				OperacionInfo.BookId = OperationInfo.BookId
				OperacionInfo.IsGenerated = OperationInfo.IsGenerated
				OperacionInfo.IsCancelled = OperationInfo.IsCancelled
				stat = True
			Else 'Es un comprobante que no se ha generado o esta cancelado
				OperacionInfo.Id = 0
				If OperationInfo IsNot Nothing Then OperacionInfo.IsCancelled = OperationInfo.IsCancelled
				stat = False
			End If
			Return stat
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Same copy-back contract as the overload above, but it searches by TipoComprobante and does
	''' not treat cancelled records specially.
	''' </summary>
	Private Function GetOperacion(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
		Try
			Dim stat As Boolean
			Dim OperationInfo As CLS_OperacionInfo = Me.m_OperacionDAO.GetOperacion(OperacionInfo.TipoComprobante, OperacionInfo)
			If OperationInfo IsNot Nothing Then
				OperacionInfo.Id = OperationInfo.Id
				OperacionInfo.BookId = OperationInfo.BookId
				OperacionInfo.IsGenerated = OperationInfo.IsGenerated
				OperacionInfo.IsCancelled = OperationInfo.IsCancelled
				stat = True
			Else 'Es un comprobante que no se ha generado
				OperacionInfo.Id = 0
				If OperationInfo IsNot Nothing Then OperacionInfo.IsCancelled = OperationInfo.IsCancelled
				stat = False
			End If
			Return stat
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Any non-zero value returned by the DAO is reported as True.
	''' </summary>
	Public Function UpdateStatusGenerado(ByVal OperacionInfo As CLS_OperacionInfo) As Boolean
		Return Me.m_OperacionDAO.UpdateStatusGenerado(OperacionInfo, String.Empty) <> 0
	End Function

	Public Function UpdateFolioPolizaCXC(ByVal OperacionInfo As CLS_OperacionInfo, ByVal EsCancelacion As Boolean) As Boolean
		Return Me.m_OperacionDAO.UpdateFolioPolizaCXC(OperacionInfo, EsCancelacion) <> 0
	End Function

	''' <summary>
	''' ANDs together the existence of each series' book. A single missing book gives False, and an
	''' empty series list gives True.
	''' </summary>
	Public Function CheckIfBookExists() As Boolean
		Dim valido As Boolean = True
		Dim noValido As Boolean = False
		Dim statusBookExists As Boolean = True
		Try
			Dim serieBAL As New BusinessLayer.CLS_SerieBAL
			Dim series As List(Of CLS_SerieInfo) = serieBAL.GetSeriesComprobantes

			Dim fecha As Date = Now
			Dim YY As String = Mid(Format(fecha.Year, "00"), 3, 2)

			For Each item As CLS_SerieInfo In series
				Dim bookBAL As New CLS_Book
				Dim bookName As String = bookBAL.GetBookName(item.BookId)
				If bookBAL.ChkifBookExists(bookName) Then
					statusBookExists = statusBookExists And valido
				Else
					statusBookExists = statusBookExists And noValido
				End If
			Next
			Return statusBookExists
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	Public Function CreateOperacionBook() As Integer

		Dim statusCreateBook As Integer

		Try
			Dim serieDAO As New CLS_OperacionDAO
			Dim tipoComprobanteBAL As New CLS_TipoComprobanteBAL
			Dim tiposComprobantes As List(Of CLS_TipoComprobanteInfo) = tipoComprobanteBAL.GetTiposComprobante

			Dim fecha As Date = Now
			Dim YY As String = Format(fecha.Year, "00")

			For Each item As CLS_TipoComprobanteInfo In tiposComprobantes
				Dim mm As String
				For i As Integer = 1 To 12
					mm = Format(i, "00")
					Dim params() As String = {CLS_OperacionDAO.BookName, item.TipoCfd, YY, mm}
					Dim bookName As String = String.Format("{0}_{1}{2}{3}", params)
					If Not New CLS_Book().ChkifBookExists(bookName) Then
						' The title combines the Spanish (Mexico) month name with the current
						' year.
						statusCreateBook = CreateBook(bookName, String.Format("Operaciones {0} {1}", CLS_DateTime.GetMonthName_ESMX(i), Now.Year), True, False, 370, ConnectionString)
					End If
					' Fields are checked only after a successful creation status.
					If statusCreateBook > 0 Then
						serieDAO.CheckFields(bookName)
					End If
				Next
			Next
			Return statusCreateBook
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Checks the fields of each non-retention series' book. It returns the result of the last
	''' check, or 0 when no series qualifies.
	''' </summary>
	Public Function CheckFields() As Integer
		Dim statusCheckFields As Integer
		Try
			Dim serieBAL As New BusinessLayer.CLS_SerieBAL
			Dim series As List(Of CLS_SerieInfo) = serieBAL.GetSeriesComprobantes
			Dim serieDAO As New CLS_OperacionDAO

			Dim fecha As Date = Now
			Dim YY As String = Mid(Format(fecha.Year, "00"), 3, 2)

			For Each item As CLS_SerieInfo In series
				Dim bookName As String = New CLS_Book().GetBookName(item.BookId)
				If item.IsRetencion = False Then
					statusCheckFields = serieDAO.CheckFields(bookName)
				End If
			Next
			Return statusCheckFields
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Applies both column alterations to each series' book and returns the result of the last
	''' call.
	''' </summary>
	Public Function AlterTableFieldsOperacion() As Integer
		Try
			Dim serieBAL As New BusinessLayer.CLS_SerieBAL
			Dim series As List(Of CLS_SerieInfo) = serieBAL.GetSeriesComprobantes
			Dim BookOperacionDAO As New CLS_OperacionDAO
			Dim modificarTabla As Integer
			Dim fecha As Date = Now
			Dim YY As String = Mid(Format(fecha.Year, "00"), 3, 2)
			For Each item As CLS_SerieInfo In series
				Dim bookName As String = New CLS_Book().GetBookName(item.BookId)
				modificarTabla = BookOperacionDAO.AlterTableFieldDescuentoPct(bookName)
				modificarTabla = BookOperacionDAO.AlterTableFieldIvaPct(bookName)
			Next
			Return modificarTabla
		Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Returns the operation table's schema from a DAO bound to the current connection string.
	''' </summary>
	Public Function GetOperacionTableSchema() As DataTable
		Try
			Dim OperacionDAO As New CLS_OperacionDAO
			OperacionDAO.ConnectionString = ConnectionString
			Me.m_OperacionDAO = OperacionDAO
            Return Me.m_OperacionDAO.GetOperacionTableSchema()
        Catch ex As Exception
			Throw ex
		End Try
	End Function

	''' <summary>
	''' Same as above, for the detail table.
	''' </summary>
	Public Function GetOperacionDetailTableSchema() As DataTable
		Try
			Dim OperacionDAO As New CLS_OperacionDAO
			OperacionDAO.ConnectionString = ConnectionString
			Me.m_OperacionDAO = OperacionDAO
			Return Me.m_OperacionDAO.GetOperacionDetailTableSchema()
		Catch ex As Exception
			Throw ex
		End Try
	End Function

#End Region

End Class
