' Business-layer access to project variables, which are identified by program name, section name
' and variable name. Reads and deletes go straight to one CLS_ProjectVariableDAL instance held for
' the object's lifetime, and its connection string is also read and written through here. Save
' first validates the record with ConfigurationIsValid, then inserts or updates by Id, wrapping
' any failure in a new exception. CreateNewAccountingProjectVariables builds on Save and on
' CLS_AlertasConfigBAL, and the IInternalBook members describe the book and lay out its edit form.
Imports MinetraData
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports MinetraCore

Namespace eBook.BusinessLayer.InternalBooks
Public Class CLS_ProjectVariableBAL
    Inherits CLS_InternalBook
    Implements IInternalBook


    ''' <summary>
    ''' Single data-layer instance used by every member here, ConnectionString included; a value set
    ''' through ConnectionString stays on it for all later calls on this object.
    ''' </summary>
    Private m_CLS_ProjectVariableDAL As New CLS_ProjectVariableDAL()
    Public Const m_FixedTableName As Boolean = True

    Public Property ConnectionString As String
        Get
            Return m_CLS_ProjectVariableDAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_CLS_ProjectVariableDAL.ConnectionString = value
        End Set
    End Property

    ' Obtener una variable del proyecto por Id como short
    Public Function GetProjectVariable(Id As Integer) As CLS_ProjectVariableInfo
        ' Lookup by numeric Id; the overload further down finds the same kind of record by its
        ' three names instead.
        Return m_CLS_ProjectVariableDAL.GetProjectVariable(Id)
    End Function

    'Funcion que obtiene una lista con todas las variables del proyecto

    Public Function GetAllProjectVariables() As List(Of CLS_ProjectVariableInfo)

        Return m_CLS_ProjectVariableDAL.GetAllProjectVariables()

    End Function

    ''' <summary>
    ''' Either returns True or throws; it never returns False. Only Nothing is rejected, so an empty
    ''' string passes. The checks run in the order shown, so a record lacking both ProgramName and
    ''' VariableName reports only the program-name message.
    ''' </summary>
    Function ConfigurationIsValid(ProjectVariableInfo As CLS_ProjectVariableInfo) As Boolean

        If ProjectVariableInfo Is Nothing Then
            Throw New Exception("El objeto proyecto no puede ser nulo")
        ElseIf ProjectVariableInfo.ProgramName Is Nothing Then
            Throw New Exception("El nombre del programa no puede ser vacío")
        ElseIf ProjectVariableInfo.SectionName Is Nothing Then
            Throw New Exception("El proyecto no puede ser vacío")
        ElseIf ProjectVariableInfo.VariableType Is Nothing Then
            Throw New Exception("El proyecto no puede ser vacío")
        ElseIf ProjectVariableInfo.VariableName Is Nothing Then
            Throw New Exception("El proyecto no puede ser vacío")

        Else
            Return True
        End If

    End Function

    'Funcion para Insertar o actualizar una VariableGral
    Public Function Save(ProjectVariableInfo As CLS_ProjectVariableInfo) As Short
        Try

            If (ConfigurationIsValid(ProjectVariableInfo)) Then


                ' Id 0 is a new record, and the Insert result is returned as the Short result.
                ' Otherwise Update must report a value above zero (for example 1) for the record's
                ' own Id to be returned; a result of 0 gives -1.
                If ProjectVariableInfo.Id = 0 Then

                    Return m_CLS_ProjectVariableDAL.Insert(ProjectVariableInfo)

                Else

                    If m_CLS_ProjectVariableDAL.Update(ProjectVariableInfo) > 0 Then
                        Return ProjectVariableInfo.Id
                    Else
                        Return -1
                    End If

                End If

            Else
                Return -1 'Proyecto inválido
            End If

        Catch ex As Exception
            ' Every failure inside, including the validation exceptions, is rethrown as a plain
            ' Exception whose message prefixes the original one; the original exception type and
            ' stack trace are not kept.
            Throw New Exception(String.Format("Error al actualizar estado de proyecto {0}", ex.Message))
        End Try
    End Function


    'funcion para eliminar una Variable General
    Public Function Delete(ByVal Id As Short) As Short

        ' Passes the Short Id to the data layer and returns its result unchanged; no existence
        ' check is made here.
        Return m_CLS_ProjectVariableDAL.DeleteProjectVariable(Id)

    End Function

    ''' <summary>
    ''' Finds one variable by its program, section and variable names instead of its Id; all three
    ''' are passed to the data layer exactly as given.
    ''' </summary>
    Public Function GetProjectVariable(ByVal ProgramName As String, ByVal SectionName As String, ByVal VariableName As String) As CLS_ProjectVariableInfo
        Return m_CLS_ProjectVariableDAL.GetProjectVariable(ProgramName, SectionName, VariableName)
    End Function

    ''' <summary>
    ''' Seeds a new company code with the current accounting period. Under program
    ''' MINETRA_CONTABLE, with the section equal to Code, it saves the month (1 to 12) and then the
    ''' four-digit year, both from the local date. It then updates the process month of the alert
    ''' configuration keyed "P_" + Code, so Code "001" uses "P_001". Both Save results are ignored.
    ''' </summary>
    Public Function CreateNewAccountingProjectVariables(ByVal Code As String) As Integer

        Try

            Dim newProjectVariable As New CLS_ProjectVariableInfo

            newProjectVariable.ProgramName = "MINETRA_CONTABLE"

            newProjectVariable.SectionName = Code
            newProjectVariable.VariableName = "GL_Current_Interface_Month"
            newProjectVariable.NumeroValue = Now.Date.Month

            Save(newProjectVariable)

            ' A new object for the year record, so no value set on the month record is reused for
            ' the second Save.
            newProjectVariable = New CLS_ProjectVariableInfo

            newProjectVariable.ProgramName = "MINETRA_CONTABLE"

            newProjectVariable.SectionName = Code
            newProjectVariable.VariableName = "GL_Current_Interface_Year"
            newProjectVariable.NumeroValue = Now.Date.Year

            Save(newProjectVariable)

            Dim clsAlertasConfigBAL As New CLS_AlertasConfigBAL

            ' Runs only after both Saves have returned without throwing; if either Save throws,
            ' control jumps to the Catch and the alert configuration is left unchanged.
            Call clsAlertasConfigBAL.UpdateProcessMonth(String.Format("P_{0}", Code), "MINETRA_CONTABLE", Code)

        Catch ex As Exception

            ' Rethrows with the message only, so callers get a plain Exception and lose the
            ' original type and stack trace.
            Throw New Exception(ex.Message)

        End Try

    End Function


#Region "IBook"

    ''' <summary>
    ''' Version, name and description are literals inside these getters rather than class constants,
    ''' so they can only be changed here.
    ''' </summary>
    Public ReadOnly Property Version As String Implements IInternalBook.Version
        Get
            Return "1.4.4.7"
        End Get
    End Property

    ''' <summary>
    ''' Returns the class constant m_FixedTableName, which is True for this book.
    ''' </summary>
    Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
        Get
            Return m_FixedTableName
        End Get
    End Property

    Public ReadOnly Property BookName As String Implements IInternalBook.BookName
        Get
            Return "ProjectVariable"
        End Get
    End Property

    Public ReadOnly Property BookDescription As String Implements IInternalBook.BookDescription
        Get
            Return "Variables del proyecto"
        End Get
    End Property

    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
        ' Declared before the Try so it is in scope for the Return after the block; if anything
        ' throws, the method rethrows instead of reaching that Return.
        Dim TemplateFields As CLS_Template_Field_Collection = Nothing
        Try
            TemplateFields = New CLS_Template_Field_Collection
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
                .Width = 100
                TemplateFields.Add(Template_Fields)
            End With

            ' Activo shares Id's row (Coord_Y 5) at Coord_X 150. Every other field sits at Coord_X
            ' 5, with Coord_Y rising by 20 per field from 25 to 165. Only Id sets BaseField, and
            ' this fresh instance leaves BaseField at its default.
            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 150
                .Coord_Y = 5
                .Description = "Activo"
                .FieldName = "isActive"
                .FieldType = "Boolean"
                .isMandatory = False
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 2
                .Width = 50
                TemplateFields.Add(Template_Fields)
            End With

            ' TabIndex rises by 4 per field, from 4 here to 32 for GenericVariableName, after 0
            ' for Id and 2 for Activo, so the tab order follows the vertical order.
            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 25
                .Description = "Nombre del programa"
                .FieldName = "ProgramName"
                .FieldType = "AlfaNumeric"
                .isMandatory = True
                .Length = 100
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 4
                .Width = 100
                TemplateFields.Add(Template_Fields)
            End With

            ' The project field (SectionName) is the only read-only one and sets no Width. It is
            ' one of three mandatory fields, with Id and ProgramName.
            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 45
                .Description = "Proyecto"
                .FieldName = "SectionName"
                .FieldType = "AlfaNumeric"
                .isMandatory = True
                .Length = 50
                .Letter = String.Empty
                .Read_Only = True
                .SectionType = "E"
                .TabIndex = 8
                TemplateFields.Add(Template_Fields)
            End With

            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 65
                .Description = "Nombre de la variable"
                .FieldName = "VariableName"
                .FieldType = "AlfaNumeric"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 12
                .Width = 112
                TemplateFields.Add(Template_Fields)
            End With

            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 85
                .Description = "Tipo de variable"
                .FieldName = "VariableType"
                .FieldType = "AlfaNumeric"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 16
                .Width = 112
                TemplateFields.Add(Template_Fields)
            End With

            ' The variable's value allows up to 1000 characters, the largest Length in this
            ' template.
            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 105
                .Description = "Valor de la variable"
                .FieldName = "GenericVariableValue"
                .FieldType = "String"
                .isMandatory = False
                .Length = 1000
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                TemplateFields.Add(Template_Fields)
            End With

            ' GenericVariableType is the only field here with a non-empty Letter, "S", matching
            ' the field of the same name in the program-parameter template.
            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 125
                .Description = "Tipo"
                .FieldName = "GenericVariableType"
                .FieldType = "Character"
                .isMandatory = False
                .Length = 50
                .Letter = "S"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
                TemplateFields.Add(Template_Fields)
            End With

            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 145
                .Description = "Procedimiento"
                .FieldName = "ProcedureId"
                .FieldType = "Integer"
                .isMandatory = False
                .Length = 50
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 200
                TemplateFields.Add(Template_Fields)
            End With

            Template_Fields = New CLS_Template_Fields
            With Template_Fields
                .Coord_X = 5
                .Coord_Y = 165
                .Description = "Variable generica Asociada"
                .FieldName = "GenericVariableName"
                .FieldType = "String"
                .isMandatory = False
                .Length = 255
                .Letter = String.Empty
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 32
                .Width = 112
                TemplateFields.Add(Template_Fields)
            End With

        Catch ex As Exception
            ' Writes the message to the console before rethrowing, so the failure is both logged
            ' and passed on to the caller.
            Console.WriteLine(String.Format("CLS_ProjectVariableBAL {0}", ex.Message))
            Throw ex
        End Try

        Return TemplateFields
    End Function

#End Region

End Class
End Namespace
