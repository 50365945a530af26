' Describes one control placed on a page of a template: its kind, position, size, tab order, the
' source it reads from, and the relations that link that source to prompts. TemplateId and
' PageIndex together locate the page the control sits on.
Namespace eBook.EntityObjects.InternalBooks
Public Class CLS_ComplementaryTemplateControlInfo

    Public Property Id As Integer
    Public Property ControlType As eTemplateComplementaryControlTypes
    Public Property Name As String
    Public Property Caption As String
    Public Property CoordX As Short
    Public Property CoordY As Short

    Public Property TemplateId As Integer
    Public Property PageIndex As Short

    ''' <summary>
    ''' New instances start 112 high and 100 wide unless these are set.
    ''' </summary>
    Public Property Height As Short = 112
    Public Property Width As Short = 100

    Public Property SourceType As eControlSourceTypes
    Public Property SourceId As Integer
    Public Property TabIndex As Integer

    ''' <summary>
    ''' No initializer, so this is Nothing on a new instance until a list is assigned.
    ''' </summary>
    Public Property Relations As List(Of CLS_ComplementaryTemplateControlRelationInfo)

    Public Enum eControlSourceTypes
        None = 0
        Report = 1
        Book = 2
        View = 3
        ''' <summary>
        ''' Reports and Views share the values of Report (1) and View (3), so either name compares
        ''' equal to its pair.
        ''' </summary>
        Reports = Report
        Views = View
    End Enum
    Public Enum eTemplateComplementaryControlTypes
        ''' <summary>
        ''' DataGrid has value 0, so ControlType is DataGrid on every new instance.
        ''' </summary>
        DataGrid
        Label
        eControl
    End Enum
End Class
End Namespace
