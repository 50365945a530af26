' Wraps a print-rule DAO to save, list and fetch print rules, and builds the generic book
' structure under which those rules are stored. One DAO instance is kept in a field and shared by
' the methods. Save and GetPrintRulesTable replace it with a new instance on each call, while
' GetPrintRuleList and GetPrintRule create one only when the field is Nothing. Save chooses
' between insert and update from the rule's Id alone, with no database lookup.
' GetPrintRulesBookStructure does not use the DAO and only assembles in-memory book, field and
' template objects.
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.EVRERA.GLOBAL

Public Class CLS_PrintRuleBAL
#Region "Propiedades"
    ''' <summary>
    ''' Created in the constructor, so the ConnectionString property works right after construction
    ''' and the Nothing checks in GetPrintRuleList and GetPrintRule do not fire after normal
    ''' construction.
    ''' </summary>
    Private m_PrintRuleDAO As CLS_PrintRuleDAO
    ''' <summary>
    ''' Used both as the book's Name and as its template's Description in
    ''' GetPrintRulesBookStructure.
    ''' </summary>
    Public Const BookName As String = "eFact_PrintRules"
    ''' <summary>
    ''' Passes straight through to the current DAO. A value set here lasts only as long as that DAO
    ''' instance does, and Save builds a fresh DAO without copying it.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_PrintRuleDAO.ConnectionString
        End Get
        Set(ByVal Value As String)
            m_PrintRuleDAO.ConnectionString = Value
        End Set
    End Property
#End Region

#Region "Metodos Publicos"
    Public Sub New()
        m_PrintRuleDAO = New CLS_PrintRuleDAO
    End Sub

    ''' <summary>
    ''' Returns whatever the DAO's Insert or Update returns. For example, a rule with Id 0 goes to
    ''' Insert, and a rule with Id 15 goes to Update.
    ''' </summary>
    Public Function Save(ByVal RuleInfo As CLS_RuleInfo) As Integer
        Try
            m_PrintRuleDAO = New CLS_PrintRuleDAO

            If Not Me.ExistsPrintRule(RuleInfo) Then
                Return m_PrintRuleDAO.Insert(RuleInfo)
            Else
                Return m_PrintRuleDAO.Update(RuleInfo)
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    Public Function GetPrintRulesTable() As DataTable
        Try
            ' The initializer reads ConnectionString from the previous DAO before the field is
            ' reassigned, so the old setting carries over to the new instance.
            m_PrintRuleDAO = New CLS_PrintRuleDAO With {.ConnectionString = m_PrintRuleDAO.ConnectionString}
            Return m_PrintRuleDAO.GetPrintRuleTable
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

#Region "Metodos Privados"
    ''' <summary>
    ''' Treats any non-zero Id as an existing rule without querying the store. Callers must
    ''' therefore leave Id at 0 for new rules and set it for stored ones.
    ''' </summary>
    Private Function ExistsPrintRule(ByVal RuleInfo As CLS_RuleInfo) As Boolean
        Try
            Return RuleInfo.Id <> 0
        Catch ex As Exception
            Throw ex
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Creates the DAO lazily. On failure the message is written to the console and rethrown as a
    ''' plain Exception prefixed with the class and method name.
    ''' </summary>
    Public Function GetPrintRuleList() As List(Of CLS_RuleInfo)
        Try
            If m_PrintRuleDAO Is Nothing Then
                m_PrintRuleDAO = New CLS_PrintRuleDAO
            End If
            Return m_PrintRuleDAO.GetPrintRuleList
        Catch ex As Exception
            Dim alertaMsg As String = String.Format("CLS_PrintRuleBAL.GetPrintRuleList: {0}", ex.Message)
            Console.WriteLine(alertaMsg)
            Throw New Exception(alertaMsg)
        End Try
    End Function

    ''' <summary>
    ''' Uses the same lazy DAO creation as GetPrintRuleList, but has no Try block, so DAO exceptions
    ''' reach the caller unchanged.
    ''' </summary>
    Public Function GetPrintRule(ByVal Id As Integer) As CLS_RuleInfo
        If m_PrintRuleDAO Is Nothing Then
            m_PrintRuleDAO = New CLS_PrintRuleDAO
        End If
        Return m_PrintRuleDAO.GetPrintRule(Id)
    End Function

    ''' <summary>
    ''' Crea la estructura de datos para el libro generico.
    ''' </summary>
    ''' <param name="_AssemblyName">Nombre del modulo al que pertenece la ventana</param>    
    ''' <returns>Estructura para el libro</returns>    
    Public Function GetPrintRulesBookStructure(ByVal _AssemblyName As String) As CLS_BookStructure
        Try
            Dim _DescripcionLibro As String = "Book para almacenar las reglas de impresion."

            ' Both folio counters start at 1 and the last user is the current global login.
            ' ModuleName is taken from the project resources rather than from _AssemblyName, which
            ' goes only to the CLS_BookStructure constructor.
            Dim _BookInfo As New CLS_BookInfo()

            With _BookInfo
                .ActualFolio = 1
                .InitialFolio = 1
                .LastUser = gUsuario.Login
                .Name = CLS_PrintRuleBAL.BookName
                .Description = "Reglas de Impresión"
                .Status = CLS_BookInfo.eStatus.ACTIVO
                .IsForModule = True
                .ModuleName = My.Resources.AssemblyName

            End With

            ' One CLS_Template_Fields object is built per column and added in order. The variable
            ' is reassigned to a new instance before each block, so each added entry stays
            ' distinct.
            Dim _TemplateFieldsCollection As New CLS_Template_Field_Collection
            Dim _Template_Fields As New CLS_Template_Fields

            ' The six section "E" fields sit in one column at X 0, with Y rising by 20 from 20 to
            ' 120 and TabIndex rising from 5 to 28.
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 20
                .Description = "Nombre [Regla]:"
                .Documentation = "Descripcion de la Regla"
                .FieldName = "RuleName"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 5
                .Width = 500
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 40
                .Description = "Plantilla [ID]"
                .Documentation = "ID de la plantilla de impresion"
                .FieldName = "TemplateId"
                .FieldType = "NUMERO"
                .isMandatory = True
                .Length = 30
                .Letter = "A"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 10
                .Width = 112
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 60
                .Description = "Impresora"
                .Documentation = "Nombre de la impresora"
                .FieldName = "PrinterName"
                .FieldType = "TEXTO"
                .isMandatory = True
                .Length = 500
                .Letter = ""
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 15
                .Width = 500
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 80
                .Description = "Copias [#]"
                .Documentation = "Numero de copias en la impresion"
                .FieldName = "Copies"
                .FieldType = "NUMERO"
                .isMandatory = False
                ' Copies, OrderRule and Prioridad are the only fields given a DefaultValue, each
                ' set to 1, and all three are optional.
                .DefaultValue = 1
                .Length = 30
                .Letter = "B"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 20
                .Width = 112
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 100
                .Description = "No. Orden"
                .Documentation = "Orden en que se aplica la regla de impresion"
                .FieldName = "OrderRule"
                .FieldType = "NUMERO"
                .isMandatory = False
                .DefaultValue = 1
                .Length = 30
                .Letter = "C"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 24
                .Width = 112
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 120
                .Description = "Prioridad"
                .Documentation = "Prioridad que se aplica la regla de impresion"
                .FieldName = "Prioridad"
                .FieldType = "NUMERO"
                .isMandatory = False
                .DefaultValue = 1
                .Length = 30
                .Letter = "E"
                .Read_Only = False
                .SectionType = "E"
                .TabIndex = 28
                .Width = 112
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Campo Filtro"
                .Documentation = "Nombre del campo que se utilizará en la condición para que la regla de impresión sea aplicada."
                .FieldName = "FieldName"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                ' FieldName and FieldValue go in section "D" at coordinates 0,0, and both share
                ' TabIndex 25.
                .SectionType = "D"
                .TabIndex = 25
                .Width = 300
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            _Template_Fields = New CLS_Template_Fields
            With _Template_Fields
                .Coord_X = 0
                .Coord_Y = 0
                .Description = "Campo Valor"
                .Documentation = "Valor del campo que debe tener para que la regla de impresión sea aplicada."
                .FieldName = "FieldValue"
                .FieldType = "TEXTO"
                .isMandatory = False
                .Length = 50
                .Letter = ""
                .Read_Only = False
                .SectionType = "D"
                .TabIndex = 25
                .Width = 300
            End With
            _TemplateFieldsCollection.Add(_Template_Fields)

            ' The template reuses the book name as its Description and takes the whole collection
            ' of eight field entries.
            Dim _Template As New CLS_Template
            With _Template
                .Description = _BookInfo.Name
                .Fields = _TemplateFieldsCollection
            End With

            Return New CLS_BookStructure(_AssemblyName, _BookInfo, _DescripcionLibro, _Template)
        Catch ex As Exception
            ' Errors are written to the console and rethrown as a new Exception whose message
            ' starts with "eFact.GetPrintRulesBookStructure(): ".
            Dim alertaMsg As String = String.Format("eFact.GetPrintRulesBookStructure(): {0}", ex.Message)
            Console.WriteLine(alertaMsg)
            Throw New Exception(alertaMsg)
        End Try
    End Function

End Class
