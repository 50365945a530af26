' Declares plain data holders for risk categories, risk notification settings and the outcome of a
' process run. Each has a nested FieldName class of string constants naming its columns. Most
' constants come from NameOf, so they follow a property rename automatically. Each Id constant is
' instead a fixed literal, "NUM_DOC" for header records and "idDet" for detail rows, so a
' property's name and its column name differ there. A process result owns a list of detail rows
' that both constructors create empty.
Namespace eBOOK.EntityObjects.InternalBooks
#Region " CATEGORIAS"


''' <summary>
''' Holds one risk category as three settable properties, with no validation or defaults, so Name
''' and Description start as Nothing and Id as 0.
''' </summary>
Public Class CLS_RisksCategory_Info

    Public Property Id As Integer
    Public Property Name As String
    Public Property Description As String


    ''' <summary>
    ''' Column names for this class; code that maps columns by these constants must use
    ''' FieldName.Id, because NameOf(Id) would give "Id" rather than the literal below.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const Name As String = NameOf(CLS_RisksCategory_Info.Name)
        Public Const Description As String = NameOf(CLS_RisksCategory_Info.Description)
    End Class

End Class
#End Region


#Region "RIESGOS CONFIGURACION"
''' <summary>
''' Holds notification settings as plain properties; nothing here checks RememberEvery, so zero or
''' negative values pass through unchanged.
''' </summary>
Public Class CLS_RisksConfig_Info
    Public Property Id As Integer
    Public Property SendByEmail As Boolean
    Public Property RememberEvery As Integer
    Public Property NotificationKey As String

    ''' <summary>
    ''' Follows the same pattern as the category's FieldName class, including the shared literal
    ''' used for Id.
    ''' </summary>
    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const SendByEmail As String = NameOf(CLS_RisksConfig_Info.SendByEmail)
        Public Const RememberEvery As String = NameOf(CLS_RisksConfig_Info.RememberEvery)
        Public Const NotificationKey As String = NameOf(CLS_RisksConfig_Info.NotificationKey)
    End Class
End Class
#End Region

''' <summary>
''' Records one run of a process, with header fields, ten generic text slots and a list of detail
''' rows.
''' </summary>
Public Class CLS_ResultadoProceso_Info
    Public Property Id As Integer
    Public Property ExecutionKey As String
    Public Property ProcessCode As String
    Public Property StartDate As Date
    Public Property EndDate As Date
    Public Property Caption As String
    Public Property Description As String
    Public Property SuccessExecution As Boolean
    Public Property AttachedFiles As String
    ''' <summary>
    ''' Data0 to Data9 are untyped string slots whose meaning is not fixed by this class; their
    ''' column names come from the matching FieldName constants.
    ''' </summary>
    Public Property Data0 As String
    Public Property Data1 As String
    Public Property Data2 As String
    Public Property Data3 As String
    Public Property Data4 As String
    Public Property Data5 As String
    Public Property Data6 As String
    Public Property Data7 As String
    Public Property Data8 As String
    Public Property Data9 As String
    Public Property ProjectId As Integer
    ''' <summary>
    ''' Both constructors assign this list, so a new instance never holds Nothing here and detail
    ''' rows can be added at once; a caller may still replace or clear it through the setter.
    ''' </summary>
    Public Property FieldsRelations As List(Of CLS_FieldRelation_Info)


    ''' <summary>
    ''' Stamps StartDate with the local time at construction, not when the process actually starts.
    ''' EndDate starts at Date.MinValue and stays there until a caller assigns it, so it can be told
    ''' apart from a real end time.
    ''' </summary>
    Public Sub New(ProcessCode As String)
        Me.ProcessCode = ProcessCode
        Me.StartDate = Date.Now
        Me.EndDate = Date.MinValue
        Me.FieldsRelations = New List(Of CLS_FieldRelation_Info)
    End Sub

    ''' <summary>
    ''' Sets the same defaults as the other constructor but leaves ProcessCode as Nothing; a change
    ''' to the defaults has to be made in both constructors.
    ''' </summary>
    Public Sub New()
        StartDate = Date.Now
        EndDate = Date.MinValue
        FieldsRelations = New List(Of CLS_FieldRelation_Info)
    End Sub

    Public Class FieldName
        Public Const Id As String = "NUM_DOC"
        Public Const ExecutionKey As String = NameOf(CLS_ResultadoProceso_Info.ExecutionKey)
        Public Const ProcessCode As String = NameOf(CLS_ResultadoProceso_Info.ProcessCode)
        Public Const StartDate As String = NameOf(CLS_ResultadoProceso_Info.StartDate)
        Public Const EndDate As String = NameOf(CLS_ResultadoProceso_Info.EndDate)
        Public Const Caption As String = NameOf(CLS_ResultadoProceso_Info.Caption)
        Public Const Description As String = NameOf(CLS_ResultadoProceso_Info.Description)
        Public Const SuccessExecution As String = NameOf(CLS_ResultadoProceso_Info.SuccessExecution)
        Public Const AttachedFiles As String = NameOf(CLS_ResultadoProceso_Info.AttachedFiles)
        Public Const Data0 As String = NameOf(CLS_ResultadoProceso_Info.Data0)
        Public Const Data1 As String = NameOf(CLS_ResultadoProceso_Info.Data1)
        Public Const Data2 As String = NameOf(CLS_ResultadoProceso_Info.Data2)
        Public Const Data3 As String = NameOf(CLS_ResultadoProceso_Info.Data3)
        Public Const Data4 As String = NameOf(CLS_ResultadoProceso_Info.Data4)
        Public Const Data5 As String = NameOf(CLS_ResultadoProceso_Info.Data5)
        Public Const Data6 As String = NameOf(CLS_ResultadoProceso_Info.Data6)
        Public Const Data7 As String = NameOf(CLS_ResultadoProceso_Info.Data7)
        Public Const Data8 As String = NameOf(CLS_ResultadoProceso_Info.Data8)
        Public Const Data9 As String = NameOf(CLS_ResultadoProceso_Info.Data9)
        Public Const ProjectId As String = NameOf(CLS_ResultadoProceso_Info.ProjectId)



        ''' <summary>
        ''' Column names for detail rows. Id maps to the literal "idDet", and the other constants
        ''' are taken by NameOf from CLS_FieldRelation_Info. Detail rows have twenty data slots,
        ''' against ten on the header.
        ''' </summary>
        Public Class Details
            Public Const Id As String = "idDet"
            Public Const DetExecutionKey As String = NameOf(CLS_FieldRelation_Info.DetExecutionKey)
            Public Const DetData0 As String = NameOf(CLS_FieldRelation_Info.DetData0)
            Public Const DetData1 As String = NameOf(CLS_FieldRelation_Info.DetData1)
            Public Const DetData2 As String = NameOf(CLS_FieldRelation_Info.DetData2)
            Public Const DetData3 As String = NameOf(CLS_FieldRelation_Info.DetData3)
            Public Const DetData4 As String = NameOf(CLS_FieldRelation_Info.DetData4)
            Public Const DetData5 As String = NameOf(CLS_FieldRelation_Info.DetData5)
            Public Const DetData6 As String = NameOf(CLS_FieldRelation_Info.DetData6)
            Public Const DetData7 As String = NameOf(CLS_FieldRelation_Info.DetData7)
            Public Const DetData8 As String = NameOf(CLS_FieldRelation_Info.DetData8)
            Public Const DetData9 As String = NameOf(CLS_FieldRelation_Info.DetData9)
            Public Const DetData10 As String = NameOf(CLS_FieldRelation_Info.DetData10)
            Public Const DetData11 As String = NameOf(CLS_FieldRelation_Info.DetData11)
            Public Const DetData12 As String = NameOf(CLS_FieldRelation_Info.DetData12)
            Public Const DetData13 As String = NameOf(CLS_FieldRelation_Info.DetData13)
            Public Const DetData14 As String = NameOf(CLS_FieldRelation_Info.DetData14)
            Public Const DetData15 As String = NameOf(CLS_FieldRelation_Info.DetData15)
            Public Const DetData16 As String = NameOf(CLS_FieldRelation_Info.DetData16)
            Public Const DetData17 As String = NameOf(CLS_FieldRelation_Info.DetData17)
            Public Const DetData18 As String = NameOf(CLS_FieldRelation_Info.DetData18)
            Public Const DetData19 As String = NameOf(CLS_FieldRelation_Info.DetData19)


        End Class

    End Class
    ''' <summary>
    ''' Nested inside the result class, so code outside it refers to this type as
    ''' CLS_ResultadoProceso_Info.CLS_FieldRelation_Info. Like the other classes, it holds only
    ''' settable properties with no defaults.
    ''' </summary>
    Public Class CLS_FieldRelation_Info

        Public Property Id As Integer
        Public Property DetExecutionKey As String
        Public Property DetData0 As String
        Public Property DetData1 As String
        Public Property DetData2 As String
        Public Property DetData3 As String
        Public Property DetData4 As String
        Public Property DetData5 As String
        Public Property DetData6 As String
        Public Property DetData7 As String
        Public Property DetData8 As String
        Public Property DetData9 As String
        Public Property DetData10 As String
        Public Property DetData11 As String
        Public Property DetData12 As String
        Public Property DetData13 As String
        Public Property DetData14 As String
        Public Property DetData15 As String
        Public Property DetData16 As String
        Public Property DetData17 As String
        Public Property DetData18 As String
        Public Property DetData19 As String


    End Class
End Class
End Namespace
