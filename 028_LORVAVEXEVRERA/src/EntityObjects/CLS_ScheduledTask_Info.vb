' Describes one scheduled task definition: its keys, enabled flag, periodicity, start date and
' time, frequency, occurrences, retries, retry time, monitor time, and chosen weekdays or month
' days. Numeric settings are clamped to a minimum on every set and get, and the day lists never
' come back as Nothing. FieldName supplies a text key for each setting. The object can be
' shallow-copied through ICloneable.
Namespace EntityObjects
	Public Class CLS_ScheduledTask_Info
		Implements ICloneable

		''' <summary>
		''' Text keys for the settings. Id maps to "NUM_DOC", and m_Date maps to "Date"; the other
		''' keys match their property names.
		''' </summary>
		Public Class FieldName
			Public Const Id As String = "NUM_DOC"
			Public Const Key As String = "Key"
			Public Const TaskKey As String = "TaskKey"
			Public Const Periodicity As String = "Periodicity"
			Public Const Frequency As String = "Frequency"
			Public Const Ocurrences As String = "Ocurrences"
			Public Const m_Date As String = "Date"
			Public Const Time As String = "Time"
			Public Const Retries As String = "Retries"
			Public Const RetryTime As String = "RetryTime"
			Public Const MonitorTime As String = "MonitorTime"
			Public Const DaysOfWeek As String = "DaysOfWeek"
			Public Const DaysOfMonth As String = "DaysOfMonth"
			Public Const MonthRule As String = "MonthRule"
			Public Const Enabled As String = "Enabled"
		End Class

#Region "Propiedades"
		Public Property Id As Integer
		Public Property Key As String
		Public Property TaskKey As String

		''' <summary>
		''' These start as empty arrays, not Nothing, and the DaysOfWeek and DaysOfMonth setters
		''' keep it that way.
		''' </summary>
		Private m_DaysOfWeek() As DayOfWeek = {}
		Private m_DaysOfMonth() As Integer = {}

		Public Property Enabled As Boolean = True

		Public Property Periodicity As CLS_ENUMERATORS.ePeriodicidad = CLS_ENUMERATORS.ePeriodicidad.DIARIO

		''' <summary>
		''' Both defaults are evaluated when the instance is built. m_Date holds today's date with
		''' the time cleared, and Time holds the full current date and time.
		''' </summary>
		Public Property m_Date As DateTime = DateTime.Now.Date

		Public Property Time As DateTime = DateTime.Now
		''' <summary>
		''' Defaults are frequency 1, occurrences 0, retries 3, retry time 15 and monitor time 1.
		''' Each one is within the range its property enforces.
		''' </summary>
		Private m_Frequency As Integer = 1
		Private m_Ocurrences As Integer = 0
		Private m_Retries As Integer = 3
		Private m_RetryTime As Integer = 15
		Private m_MonitorTime As Integer = 1
#End Region

		''' <summary>
		''' This method is Private, so it can be reached only through ICloneable. MemberwiseClone
		''' shares the day arrays with the copy, so changing an element in one changes the other.
		''' </summary>
		Private Function Clone() As Object Implements ICloneable.Clone
			Dim Result As CLS_ScheduledTask_Info = TryCast(Me.MemberwiseClone(), CLS_ScheduledTask_Info)
			Return Result
		End Function

		Public Property DaysOfWeek() As DayOfWeek()
			Get
				' A Nothing value becomes a new empty array, so callers can loop without a null
				' check. The setter stores the caller's own array, not a copy.
				Return If(m_DaysOfWeek Is Nothing, New DayOfWeek() {}, m_DaysOfWeek)
			End Get
			Set(ByVal value As DayOfWeek())
				m_DaysOfWeek = If(value Is Nothing, New DayOfWeek() {}, value)
			End Set
		End Property

		Public Property DaysOfMonth() As Integer()
			Get
				Return If(m_DaysOfMonth Is Nothing, New Integer() {}, m_DaysOfMonth)
			End Get
			Set(ByVal value As Integer())
				m_DaysOfMonth = If(value Is Nothing, New Integer() {}, value)
			End Set
		End Property

		''' <summary>
		''' The value is floored at 1 on both set and get. For example, setting 0 or -5 stores 1.
		''' </summary>
		Public Property Frequency() As Integer
			Get
				Return If(m_Frequency < 1, 1, m_Frequency)
			End Get
			Set(ByVal value As Integer)
				m_Frequency = If(value < 1, 1, value)
			End Set
		End Property

		''' <summary>
		''' Ocurrences and Retries are floored at 0, so setting -2 stores 0.
		''' </summary>
		Public Property Ocurrences() As Integer
			Get
				Return If(m_Ocurrences < 0, 0, m_Ocurrences)
			End Get
			Set(ByVal value As Integer)
				m_Ocurrences = If(value < 0, 0, value)
			End Set
		End Property

		Public Property Retries() As Integer
			Get
				Return If(m_Retries < 0, 0, m_Retries)
			End Get
			Set(ByVal value As Integer)
				m_Retries = If(value < 0, 0, value)
			End Set
		End Property

		''' <summary>
		''' RetryTime and MonitorTime are floored at 1, the same way as Frequency.
		''' </summary>
		Public Property RetryTime() As Integer
			Get
				Return If(m_RetryTime < 1, 1, m_RetryTime)
			End Get
			Set(ByVal value As Integer)
				m_RetryTime = If(value < 1, 1, value)
			End Set
		End Property

		Public Property MonitorTime() As Integer
			Get
				Return If(m_MonitorTime < 1, 1, m_MonitorTime)
			End Get
			Set(ByVal value As Integer)
				m_MonitorTime = If(value < 1, 1, value)
			End Set
		End Property
	End Class
End Namespace
