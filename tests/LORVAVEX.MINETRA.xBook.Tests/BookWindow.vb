''' <summary>
''' The book engine's objects as the xBook handlers reach them (late bound: window, sheet, batch
''' and parameter panels, records, cells). The engine is not part of this build; these hold the
''' values a test gives and record what the handlers do to them.
''' </summary>
Public Class BookForm
    Inherits Form

    Public ReadOnly Sheet As New Record
    Public ReadOnly Batches As New Record
    Public ReadOnly Params As New Record
    Public ReadOnly Observaciones As New Record
    Public ReadOnly ItemsBook As New Control
    Public ReadOnly gbSerie As New GroupBox
    Public DetailGrid As New DataGridView
    Public ReadOnly TablaActiva As New Record
    Public ReadOnly Record As New Record
    Public ReadOnly Recibos As New Record
    Public ReadOnly BookTreeView As New Record
    Public ReadOnly gridRecibos As New DataGridView

    Public Function GetBookSheetControls() As Record
        Return Sheet
    End Function

    Public Function GetDocumentDetail() As DataGridView
        Return DetailGrid
    End Function

    Public ReadOnly Property CurrentBook As BookForm
        Get
            Return Me
        End Get
    End Property
End Class

''' <summary>A sheet, panel, record or row of the engine: named values and the state of its fields.</summary>
Public Class Record
    Public ReadOnly Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Disabled As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly Enabled As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Public ReadOnly ReadOnlyFields As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
    Public IsLocked As Boolean
    Public MultiLineText As Boolean = True
    Public Parent As Object
    Public Owner As Object
    Public Grid As DataGridView
    Public Column As String
    Public ActiveCell As New Cell
    Public ReadOnly txtIdRecibo As New TextBox
    Public ButtonsHandled As Boolean

    Public Function Item(ByVal Name As String) As Object
        Return If(Values.ContainsKey(Name), Values(Name), String.Empty)
    End Function

    Public Sub SetValue(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Function GetValue(ByVal Name As String) As Object
        Return Item(Name)
    End Function

    Public Function GetControlValue(ByVal Name As String) As Object
        Return Item(Name)
    End Function

    Public Function GetControlByCaption(ByVal Caption As String) As Object
        Return Item(Caption)
    End Function

    Public Function GetObject(ByVal Name As String) As Object
        Return Item(Name)
    End Function

    Public Sub PutObject(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Function GetFieldValue(ByVal Name As String) As Object
        Return Item(Name)
    End Function

    Public Sub SetFieldValue(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Sub SetFieldEnabled(ByVal Name As String, ByVal Value As Boolean)
        Enabled(Name) = Value
    End Sub

    Public Sub SetFieldReadOnly(ByVal Name As String, ByVal Value As Boolean)
        ReadOnlyFields(Name) = Value
    End Sub

    Public Sub Buscaregistro(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Sub disableControl(ByVal Name As String, ByVal Value As Object)
        Disabled(Name) = Value
    End Sub

    Public Sub AsignarLetra(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Sub AssignValue(ByVal Name As String, ByVal Value As Object)
        Values(Name) = Value
    End Sub

    Public Sub Locked()
        IsLocked = True
    End Sub

    Public Sub handle_buttons()
        ButtonsHandled = True
    End Sub

    Public Sub SuspendLayout()
    End Sub

    ''' <summary>The record itself as the current row of its binding source or view.</summary>
    Public ReadOnly Property Current As Record
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Columns As Record
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Properties As Record
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property BindingSource As Record
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property WorkingControl As Record
        Get
            Return Me
        End Get
    End Property
End Class

''' <summary>The active cell of a sheet: the field it names and its formula text.</summary>
Public Class Cell
    Public Value As Object
    Public Formula As String = String.Empty
End Class

''' <summary>A customer attribute of the engine: its columns (Properties.Column) and its value.</summary>
Public Class CustomerAttribute
    Inherits Record
    Public Value As Object
End Class
