' Business-layer wrapper for program parameter records. Every query, save and delete is passed
' straight to one CLS_ProgramParametersDAL instance that this object creates and keeps for its
' lifetime. The connection string is read and written on that same instance rather than stored
' here. Save is the one method with its own logic: it chooses insert or update from the record's
' Id. Through IInternalBook the class also reports a fixed book name, description and version, and
' builds the field template that lays out a parameter record's editable fields.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports MinetraData

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ProgramParametersBAL
    Inherits CLS_InternalBook
    Implements IInternalBook
    ''' <summary>
    ''' These three constants back the IInternalBook name, description and version properties below,
    ''' so changing one here changes what those properties report.
    ''' </summary>
    Public Const m_BookName As String = "ProgramParameters"
    Public Const m_BookDescription As String = "Parametros de los programas"
    Public Const m_Version As String = "4.0.4.5"
    ''' <summary>
    ''' Created once per business object. Every method below, ConnectionString included, works
    ''' through this same instance, so what is set on it is shared by all calls made on this object.
    ''' </summary>
    Private m_CLS_ProgramParametersDAL As New CLS_ProgramParametersDAL()


    ''' <summary>
    ''' Holds no value of its own: get and set go straight to the data-layer instance, so the value
    ''' set here is what later reads return, and it lasts only as long as that instance.
    ''' </summary>
    Public Property ConnectionString As String
        Get
            Return m_CLS_ProgramParametersDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_CLS_ProgramParametersDAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Builds the entity from a row the caller already has; the conversion is done entirely by the
    ''' data layer.
    ''' </summary>
    Public Function GetEntityObjects(ByVal Row As DataRow) As EntityObjects.InternalBooks.CLS_ProgramParametersInfo
        Return m_CLS_ProgramParametersDAL.GetEntityObjects(Row)
    End Function

    ' Devuelve un Program Parameter informacion por su codigo
    Public Function GetEntityObjects(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_ProgramParametersInfo
        Return m_CLS_ProgramParametersDAL.GetEntityObjects(Id)
    End Function

    ' Devuelve un Program Parameter por su nombre y codigo de programa
    Public Function GetEntityObjects(ByVal Name As String, ByVal ProcedureId As Integer) As EntityObjects.InternalBooks.CLS_ProgramParametersInfo
        Return m_CLS_ProgramParametersDAL.GetEntityObjects(Name, ProcedureId)
    End Function

    ' Devuelve una lista con todos los Program Parameters
    Public Function GetEntityObjects() As List(Of EntityObjects.InternalBooks.CLS_ProgramParametersInfo)
        Return m_CLS_ProgramParametersDAL.GetEntityObjects()
    End Function

    ' Devuelve una lista con todos los Program Parameters por Codigo de procedimiento
    Public Function GetEntityObjectsList(ByVal Id As Integer) As List(Of EntityObjects.InternalBooks.CLS_ProgramParametersInfo)
        ' Named differently from GetEntityObjects because an overload taking one Integer already
        ' exists for the single-record lookup by Id, and the two cannot differ by return type
        ' alone.
        Return m_CLS_ProgramParametersDAL.GetEntityObjectsList(Id)
    End Function

    ' Actuaiza o inserta un Program Parameter a la base de datos
    Public Function Save(ProgramParameterInfo As EntityObjects.InternalBooks.CLS_ProgramParametersInfo) As Integer

        ' Id 0 marks a record not yet stored, so it is inserted and Insert's result is returned.
        ' Any other Id is updated in place and that same Id is returned, whatever Update reports.
        ' For example, Id 0 returns Insert's value, while Id 17 returns 17.
        If ProgramParameterInfo.Id = 0 Then

            Save = m_CLS_ProgramParametersDAL.Insert(ProgramParameterInfo)
        Else
            m_CLS_ProgramParametersDAL.Update(ProgramParameterInfo)
            Save = ProgramParameterInfo.Id

        End If

    End Function

    ' Borra un Program Parameter a la base de datos
    Public Function Delete(ByVal Id As Integer) As Integer
        ' Returns the data layer's Delete result unchanged; the Id is not checked here, so 0 or an
        ' unknown Id goes straight through.
        Return m_CLS_ProgramParametersDAL.Delete(Id)
    End Function

    ' Retorna los campos Id y Name
    Public Function GetSimpleTableHelp() As DataTable
        Return m_CLS_ProgramParametersDAL.GetSimpleTableHelp()
    End Function

#Region "IBook"

    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return m_BookName
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return m_BookDescription
        End Get
    End Property

    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return m_Version
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Backs FixedHeaderTable; because it is a constant, it cannot vary between instances.
    ''' </summary>
    Public Const m_FixedTableName As Boolean = True

    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    ''' <summary>
    ''' Builds eleven field descriptors in display order, one per editable column of a parameter
    ''' record. Every field sits at Coord_X 5, and Coord_Y grows by 20 per field, from 5 for Id to
    ''' 205 for CalculateFromRegistry, so inserting a field means shifting the Y of every field
    ''' after it. Only Id is mandatory.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        Dim Fields As New CLS_Template_Field_Collection
        Dim Template_Fields As New CLS_Template_Fields

        With Template_Fields
            .BaseField = 1
            .Coord_X = 5
            .Coord_Y = 5
            .Description = "Id"
            .FieldName = "Id"
            .FieldType = "Integer"
            .isMandatory = True
            .Letter = String.Empty
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 0
            Fields.Add(Template_Fields)
        End With

        ' Each field starts from a new, default-valued instance, so settings such as Length or
        ' Letter do not carry over from the previous field. The Id field never sets Length, and
        ' this reset keeps later fields from inheriting stale values.
        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 2
            .Coord_X = 5
            .Coord_Y = 25
            .Description = "Parameter Name"
            .FieldName = "Name"
            .FieldType = "Character"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 5
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            ' From here on, every field uses BaseField 3 and TabIndex 15, unlike Id (BaseField 1,
            ' TabIndex 0) and Name (BaseField 2, TabIndex 5).
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 45
            .Description = "Id Funcion"
            .FieldName = "FunctionId"
            .FieldType = "Integer"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 65
            .Description = "Id Procedimiento"
            .FieldName = "ProcedureId"
            .FieldType = "Integer"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 85
            .Description = "Variable Generica"
            .FieldName = "GenericVariableId"
            .FieldType = "Integer"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 105
            .Description = "Tipo Variable"
            .FieldName = "GenericVariableType"
            .FieldType = "Character"
            .isMandatory = False
            ' GenericVariableType is the one field given Letter "S"; the flag fields below are
            ' given "N", and all others leave Letter empty.
            .Letter = "S"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 125
            .Description = "Parametro"
            .FieldName = "ParameterId"
            .FieldType = "Integer"
            .isMandatory = False
            .Letter = String.Empty
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 145
            .Description = "Actualiza exltf00"
            .FieldName = "UpdateLTF"
            .FieldType = "Character"
            .isMandatory = False
            .Letter = "N"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 165
            .Description = "Repeticion de la cabcead"
            .FieldName = "SectionRepeat"
            .FieldType = "Character"
            .isMandatory = False
            .Letter = "N"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 185
            .Description = "FieldLockCellValue"
            .FieldName = "FieldLockCellValue"
            .FieldType = "Character"
            .isMandatory = False
            .Letter = "N"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Template_Fields = New CLS_Template_Fields
        With Template_Fields
            .BaseField = 3
            .Coord_X = 5
            .Coord_Y = 205
            .Description = "CalculateFromRegistry"
            .FieldName = "CalculateFromRegistry"
            .FieldType = "Character"
            .isMandatory = False
            .Letter = "N"
            .Length = 50
            .Read_Only = False
            .SectionType = "E"
            .TabIndex = 15
            Fields.Add(Template_Fields)
        End With

        Return Fields
    End Function


End Class
End Namespace
