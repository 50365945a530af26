' Business layer for the SAT viewer records. Every data call goes straight through to one
' CLS_VisoresSATDAL object created in the constructor, and the connection string is read from and
' written to that same object. Most methods wrap their call in a Try block that turns any failure
' into a new System.Exception whose message begins with the class and method name. Save adds the
' only branching logic, choosing insert or update from the entity's Id. The five CreateVarEnv
' setting methods skip that wrapping. GetBookStructure with GetTemplateFieldCollection describes
' the eBook header and detail tables and a 30-field page template for storing the viewers.
Imports System.Data.OleDb
Imports System.Reflection
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Guardata.Core.DataLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Namespace BusinessLayer

''' <summary>
''' Holds no state of its own besides the data layer object. The constants below are Public Const,
''' so other code can read the book and table names without creating an instance.
''' </summary>
Public Class CLS_VisoresSATBAL

#Region "BOOK STRUCTURE"

    ''' <summary>
    ''' GetBookStructure uses this as the book's Name, its header table name and the template
    ''' Description, so renaming it changes all three at once.
    ''' </summary>
    Public Const BookName As String = "VisoresSAT_ENC"
    ''' <summary>
    ''' Detail table name for the book. Within this class it is only read by GetBookStructure, which
    ''' assigns it to DetailTableName.
    ''' </summary>
    Public Const BookNameDet As String = "VisoresSAT_DET"
    ''' <summary>
    ''' GetBookStructure uses this twice: as the book info Description and as the description
    ''' argument passed to the CLS_BookStructure constructor.
    ''' </summary>
    Public Const BookDescription As String = "Book para almacenar los visores del regimen simplificado de confianza del SAT"
    ''' <summary>
    ''' Copied into Template.Version by GetBookStructure and not read anywhere else in this class.
    ''' </summary>
    Public Const TemplateVersion As String = "1.0.0.0"

#End Region

    ''' <summary>
    ''' Protected, so a derived class can replace it. Every public method and the ConnectionString
    ''' property go through this one instance, so it must not be Nothing when they run; the
    ''' constructor makes sure it is set.
    ''' </summary>
    Protected VisoresSATDAL As CLS_VisoresSATDAL

    ''' <summary>
    ''' Pass-through property with no backing field here. A set stores the value on the data layer
    ''' object, and a get returns whatever that object currently holds, so the value the data
    ''' methods see is the one last set here or directly on the data layer.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return VisoresSATDAL.ConnectionString
        End Get
        Set(value As String)
            VisoresSATDAL.ConnectionString = value
        End Set
    End Property

    ''' <summary>
    ''' Creating the data layer object up front lets the property and every method be used right
    ''' after construction. Each instance of this class gets its own data layer object.
    ''' </summary>
    Public Sub New()
        VisoresSATDAL = New CLS_VisoresSATDAL()
    End Sub

    ''' <summary>
    ''' Returns the table exactly as the data layer builds it, with no filtering or reshaping at
    ''' this level.
    ''' </summary>
    Public Function GetSimpleDatatable() As DataTable
        Try
            Return VisoresSATDAL.GetSimpleDatatable
        Catch ex As Exception
            ' Rewraps any failure as a plain System.Exception with the message "Type.Method:
            ' message" plus a newline. For example, a data layer error "x" here reaches the caller
            ' as "CLS_VisoresSATBAL.GetSimpleDatatable: x" followed by Environment.NewLine. Only
            ' the text of the caught exception is carried over, not its type, stack trace or the
            ' exception object, and GetType() reports a derived class's name when called through
            ' one. The same pattern repeats in the methods below.
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Returns the typed list the data layer produces. A failure is wrapped as above, so the
    ''' message names GetEntityObjects.
    ''' </summary>
    Public Function GetEntityObjects() As List(Of CLS_VisoresSATInfo)
        Try
            Return VisoresSATDAL.GetEntityObjects()
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Hands the filter entity over unchanged; how its fields select records is decided in the data
    ''' layer. Unlike Save, no Nothing check is made here.
    ''' </summary>
    Public Function FindBy(ObjInfo As CLS_VisoresSATInfo) As List(Of CLS_VisoresSATInfo)
        Try
            Return VisoresSATDAL.FindBy(ObjInfo)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Insert-or-update keyed on Id. An Id of 0 means a new record: it goes to Insert, and Insert's
    ''' integer result is returned as is. Any other value, negative ones included, goes to Update,
    ''' and the method returns the entity's own Id without using anything Update reports. Example:
    ''' an entity with Id 0 returns whatever Insert returns, while one with Id 57 is updated and 57
    ''' is returned.
    ''' </summary>
    Public Function Save(ObjInfo As CLS_VisoresSATInfo) As Integer
        Try
            ' This check throws inside the Try, so the method's own Catch rewraps it and the
            ' caller sees "CLS_VisoresSATBAL.Save: Sin datos en la entidad" plus a newline, not
            ' the bare text.
            If ObjInfo Is Nothing Then
                Throw New System.Exception("Sin datos en la entidad")
            End If

            If ObjInfo.Id = 0 Then
                Return VisoresSATDAL.Insert(ObjInfo)
            Else
                VisoresSATDAL.Update(ObjInfo)
                ' Returning the existing Id gives both branches the same kind of result, so
                ' callers can read the record key after either an insert or an update.
                Return ObjInfo.Id
            End If
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Passes the key unchanged and returns the data layer's integer. Nothing here checks that the
    ''' Id exists or is positive.
    ''' </summary>
    Public Function Delete(Id As Integer) As Integer
        Try
            Return VisoresSATDAL.Delete(Id)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Year is passed as given, with no range check, to the data layer's year-wide delete, and its
    ''' integer result is returned.
    ''' </summary>
    Public Function DeleteByYear(Year As Integer) As Integer
        Try
            Return VisoresSATDAL.DeleteByYear(Year)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' No argument and no confirmation step at this level; the call goes straight to the data
    ''' layer's DeleteAll.
    ''' </summary>
    Public Function DeleteAll() As Integer
        Try
            Return VisoresSATDAL.DeleteAll
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Same shape as Delete. This layer treats Delete and Destroy identically, so any difference in
    ''' their effect comes from the data layer methods of the same names.
    ''' </summary>
    Public Function Destroy(Id As Integer) As Integer
        Try
            Return VisoresSATDAL.Destroy(Id)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Year-wide counterpart of Destroy, passed through unchanged in the same way DeleteByYear
    ''' passes through to its data layer method.
    ''' </summary>
    Public Function DestroyByYear(Year As Integer) As Integer
        Try
            Return VisoresSATDAL.DestroyByYear(Year)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Like DeleteAll, it takes no argument and forwards straight to the data layer's DestroyAll.
    ''' </summary>
    Public Function DestroyAll() As Integer
        Try
            Return VisoresSATDAL.DestroyAll
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' The year range and the two enum filters go through untouched. No check that ejercicioInicial
    ''' is not greater than ejercicioFinal is made here.
    ''' </summary>
    Public Function GetSimpleDatatableVersusVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer, origenSAT As CLS_VisoresSATInfo.OrigenSATEnum, tipoCFDISAT As CLS_VisoresSATInfo.CFDITipoEnum) As DataTable
        Try
            Return VisoresSATDAL.GetSimpleDatatableVersusVisoresSAT(ejercicioInicial, ejercicioFinal, origenSAT, tipoCFDISAT)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Takes the same four filters as the DataTable variant above, but asks the data layer for a
    ''' list of entities instead of rows.
    ''' </summary>
    Public Function GetEntityObjectsVersusVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer, origenSAT As CLS_VisoresSATInfo.OrigenSATEnum, tipoCFDISAT As CLS_VisoresSATInfo.CFDITipoEnum) As List(Of CLS_VisoresSATInfo)
        Try
            Return VisoresSATDAL.GetEntityObjectsVersusVisoresSAT(ejercicioInicial, ejercicioFinal, origenSAT, tipoCFDISAT)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Takes only the year range, without the origin and CFDI type filters that the Versus queries
    ''' use.
    ''' </summary>
    Public Function GetSimpleDatatableMonitorOfVisoresSAT(ejercicioInicial As Integer, ejercicioFinal As Integer) As DataTable
        Try
            Return VisoresSATDAL.GetSimpleDatatableMonitorOfVisoresSAT(ejercicioInicial, ejercicioFinal)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Both bounds go to the data layer as given. This method only returns the table it gets back.
    ''' </summary>
    Public Function GetEjercicios(MinEjercicio As Integer, MaxEjercicio As Integer) As DataTable
        Try
            Return VisoresSATDAL.GetEjercicios(MinEjercicio, MaxEjercicio)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Works with GetVarEnvLastUpdate and SetVarEnvLastUpdate below. Unlike the other CreateVarEnv
    ''' methods, it calls a dedicated data layer method and is wrapped in the error handler.
    ''' </summary>
    Public Function CreateVarEnvLastUpdate() As Integer
        Try
            Return VisoresSATDAL.CreateVarEnvLastUpdate
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' The viewers' settings as project variables, with the defaults their procedures take when the variable is
    ''' missing: decimals kept (2), rounding style (DOWN), how the RFC regimes are generated (AUTOGENERATE), the first
    ''' year generated (2022) and the module generated (AUDITANET). Each is created only when it does not exist.
    ''' </summary>
    Public Function CreateVarEnvLimitDecimals() As Integer
        ' The NUMERO settings pass String.Empty as the text and carry their default in the last
        ' argument. The TEXTO settings below do the opposite, carrying their default as text with
        ' 0 as the number. None of these five methods has a Try block, so data layer exceptions
        ' reach the caller unwrapped.
        Return VisoresSATDAL.CreateVarEnv("LIMIT_DECIMALS_VISORES", "NUMERO", String.Empty, 2)
    End Function

    Public Function CreateVarEnvStyleOfRound() As Integer
        Return VisoresSATDAL.CreateVarEnv("STYLE_ROUND_VISORES", "TEXTO", "DOWN", 0)
    End Function

    Public Function CreateVarEnvTyperRFCRegimenesGeneration() As Integer
        Return VisoresSATDAL.CreateVarEnv("TYPE_RFC_REGIMEN_GENERATION", "TEXTO", "AUTOGENERATE", 0)
    End Function

    ''' <summary>
    ''' As with the decimals setting, the year default travels in the numeric argument because the
    ''' variable type is NUMERO.
    ''' </summary>
    Public Function CreateVarEnvYearInitGeneration() As Integer
        Return VisoresSATDAL.CreateVarEnv("YEAR_INIT_GENERATION", "NUMERO", String.Empty, 2022)
    End Function

    ''' <summary>
    ''' The module default goes in the text argument because this variable is TEXTO, so its numeric
    ''' argument is 0.
    ''' </summary>
    Public Function CreateVarEnvModuleGeneration() As Integer
        Return VisoresSATDAL.CreateVarEnv("MODULE_GENERATION", "TEXTO", "AUDITANET", 0)
    End Function

    ''' <summary>
    ''' Returns the Date produced by the data layer. Failures are wrapped with the method name like
    ''' the other data calls.
    ''' </summary>
    Public Function GetVarEnvLastUpdate() As Date
        Try
            Return VisoresSATDAL.GetVarEnvLastUpdate
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Passes the given date through and returns the data layer's integer result. Together with the
    ''' getter above, this reads and writes the variable that CreateVarEnvLastUpdate registers.
    ''' </summary>
    Public Function SetVarEnvLastUpdate(LastUpdate As Date) As Integer
        Try
            Return VisoresSATDAL.SetVarEnvLastUpdate(LastUpdate)
        Catch ex As Exception
            Throw New System.Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, MethodBase.GetCurrentMethod().Name, ex.Message, Environment.NewLine))
        End Try
    End Function

    ''' <summary>
    ''' Assembles the book description from this class's constants and the field template. Every
    ''' call builds new CLS_BookInfo, CLS_Template and field objects, so callers never share
    ''' instances. AssemblyName is only passed on to the CLS_BookStructure constructor.
    ''' </summary>
    Public Function GetBookStructure(AssemblyName As String) As CLS_BookStructure
        Dim BookInfo As New CLS_BookInfo
        ' The folio counter for the described book starts at 1.
        BookInfo.ActualFolio = 1
        BookInfo.Description = CLS_VisoresSATBAL.BookDescription
        BookInfo.HeaderTableName = CLS_VisoresSATBAL.BookName
        BookInfo.DetailTableName = CLS_VisoresSATBAL.BookNameDet
        ' The book is flagged as belonging to a module and is described in the Inactivo status.
        BookInfo.IsForModule = True
        BookInfo.Name = CLS_VisoresSATBAL.BookName
        BookInfo.Status = CLS_BookInfo.eStatus.Inactivo

        Dim Template As New CLS_Template
        ' The template is described by the book name, not by BookDescription.
        Template.Description = CLS_VisoresSATBAL.BookName
        ' GetTemplateFieldCollection creates a new collection on each call, so this template gets
        ' its own field objects.
        Template.Fields = GetTemplateFieldCollection()
        ' The template is declared as the Page type.
        Template.TemplateType = CLS_TemplateInfo.eType.Page
        Template.Version = CLS_VisoresSATBAL.TemplateVersion

        ' BookDescription appears both inside BookInfo and as a separate constructor argument
        ' here.
        Return New CLS_BookStructure(AssemblyName, BookInfo, CLS_VisoresSATBAL.BookDescription, Template)
    End Function

    ''' <summary>
    ''' Builds 30 field definitions whose BaseField and TabIndex both run 1 to 30 in the order they
    ''' are added. They are placed in three columns at X 5, 350 and 695, with Y starting at 5 and
    ''' stepping by 25 in each column. Column one holds fields 1 to 15 (Y 5 to 355), column two
    ''' fields 16 to 19, and column three fields 20 to 30 (Y 5 to 255). Every field is in section
    ''' "E", is not unique and is 150 wide. Only fields 1 to 8 are mandatory.
    ''' </summary>
    Public Function GetTemplateFieldCollection() As CLS_Template_Field_Collection
        Dim ObjColFields As New CLS_Template_Field_Collection


        ' The year field is numeric, shown with format "n0": a whole number with group separators
        ' and no decimals.
        Dim ObjFieldTemplate1 As New CLS_Template_Fields
        ObjFieldTemplate1.BaseField = 1
        ObjFieldTemplate1.TabIndex = 1
        ObjFieldTemplate1.Coord_X = 5
        ObjFieldTemplate1.Coord_Y = 5
        ObjFieldTemplate1.Description = "Ejercicio Fiscal"
        ObjFieldTemplate1.FieldName = "EJERCICIO"
        ObjFieldTemplate1.FieldType = "NUMERO"
        ObjFieldTemplate1.isMandatory = True
        ObjFieldTemplate1.SectionType = "E"
        ObjFieldTemplate1.Unique = False
        ObjFieldTemplate1.Width = 150
        ObjFieldTemplate1.DisplayFormat = "n0"
        ObjFieldTemplate1.Documentation = "Año (Ejercicio Fiscal)"
        ObjColFields.Add(ObjFieldTemplate1)

        ' TEXTO fields set a Length. This one and CFDI_TIPO allow 30 characters, while the
        ' documentation lists the expected values.
        Dim ObjFieldTemplate2 As New CLS_Template_Fields
        ObjFieldTemplate2.BaseField = 2
        ObjFieldTemplate2.TabIndex = 2
        ObjFieldTemplate2.Coord_X = 5
        ObjFieldTemplate2.Coord_Y = 30
        ObjFieldTemplate2.Description = "Consulta de Factura"
        ObjFieldTemplate2.FieldName = "FACTURA_DIRECCION"
        ObjFieldTemplate2.FieldType = "TEXTO"
        ObjFieldTemplate2.isMandatory = True
        ObjFieldTemplate2.Length = 30
        ObjFieldTemplate2.SectionType = "E"
        ObjFieldTemplate2.Unique = False
        ObjFieldTemplate2.Width = 150
        ObjFieldTemplate2.Documentation = "Direccion: Emitidas | Recibidas"
        ObjColFields.Add(ObjFieldTemplate2)

        Dim ObjFieldTemplate3 As New CLS_Template_Fields
        ObjFieldTemplate3.BaseField = 3
        ObjFieldTemplate3.TabIndex = 3
        ObjFieldTemplate3.Coord_X = 5
        ObjFieldTemplate3.Coord_Y = 55
        ObjFieldTemplate3.Description = "Tipo de Comprobante"
        ObjFieldTemplate3.FieldName = "CFDI_TIPO"
        ObjFieldTemplate3.FieldType = "TEXTO"
        ObjFieldTemplate3.isMandatory = True
        ObjFieldTemplate3.Length = 30
        ObjFieldTemplate3.SectionType = "E"
        ObjFieldTemplate3.Unique = False
        ObjFieldTemplate3.Width = 150
        ObjFieldTemplate3.Documentation = "Tipo de CFDI: Ingreso | Egreso | Pago"
        ObjColFields.Add(ObjFieldTemplate3)

        ' The regime field has the largest text Length here, 100, enough for long regime names
        ' such as the one in its documentation.
        Dim ObjFieldTemplate4 As New CLS_Template_Fields
        ObjFieldTemplate4.BaseField = 4
        ObjFieldTemplate4.TabIndex = 4
        ObjFieldTemplate4.Coord_X = 5
        ObjFieldTemplate4.Coord_Y = 80
        ObjFieldTemplate4.Description = "Regimen"
        ObjFieldTemplate4.FieldName = "REGIMEN"
        ObjFieldTemplate4.FieldType = "TEXTO"
        ObjFieldTemplate4.isMandatory = True
        ObjFieldTemplate4.Length = 100
        ObjFieldTemplate4.SectionType = "E"
        ObjFieldTemplate4.Unique = False
        ObjFieldTemplate4.Width = 150
        ObjFieldTemplate4.Documentation = "Regimen Fiscal: Todos | Sin regimen CFDI v 3.3 | General de Ley Personas Morales"
        ObjColFields.Add(ObjFieldTemplate4)

        ' The month is stored as text up to 50 characters, not as a number.
        Dim ObjFieldTemplate5 As New CLS_Template_Fields
        ObjFieldTemplate5.BaseField = 5
        ObjFieldTemplate5.TabIndex = 5
        ObjFieldTemplate5.Coord_X = 5
        ObjFieldTemplate5.Coord_Y = 105
        ObjFieldTemplate5.Description = "Periodo"
        ObjFieldTemplate5.FieldName = "PERIODO"
        ObjFieldTemplate5.FieldType = "TEXTO"
        ObjFieldTemplate5.isMandatory = True
        ObjFieldTemplate5.Length = 50
        ObjFieldTemplate5.SectionType = "E"
        ObjFieldTemplate5.Unique = False
        ObjFieldTemplate5.Width = 150
        ObjFieldTemplate5.Documentation = "Mes Textual: Enero | Febrero | ..."
        ObjColFields.Add(ObjFieldTemplate5)

        ' Letter "A" names this count so that a Formula can refer to it. It and fields 7 and 8
        ' default to 0.
        Dim ObjFieldTemplate6 As New CLS_Template_Fields
        ObjFieldTemplate6.BaseField = 6
        ObjFieldTemplate6.TabIndex = 6
        ObjFieldTemplate6.Coord_X = 5
        ObjFieldTemplate6.Coord_Y = 130
        ObjFieldTemplate6.Description = "Canceladas"
        ObjFieldTemplate6.FieldName = "CANCELADAS"
        ObjFieldTemplate6.FieldType = "NUMERO"
        ObjFieldTemplate6.isMandatory = True
        ObjFieldTemplate6.DefaultValue = 0
        ObjFieldTemplate6.SectionType = "E"
        ObjFieldTemplate6.Unique = False
        ObjFieldTemplate6.Width = 150
        ObjFieldTemplate6.Letter = "A"
        ObjFieldTemplate6.DisplayFormat = "n0"
        ObjFieldTemplate6.Documentation = "Cantidad CFDI's de canceladas del mes"
        ObjColFields.Add(ObjFieldTemplate6)

        ' Letter "B" is the second operand referenced by CFDI_TOTAL's formula. Changing either
        ' letter means editing that formula too.
        Dim ObjFieldTemplate7 As New CLS_Template_Fields
        ObjFieldTemplate7.BaseField = 7
        ObjFieldTemplate7.TabIndex = 7
        ObjFieldTemplate7.Coord_X = 5
        ObjFieldTemplate7.Coord_Y = 155
        ObjFieldTemplate7.Description = "Vigentes"
        ObjFieldTemplate7.FieldName = "VIGENTES"
        ObjFieldTemplate7.FieldType = "NUMERO"
        ObjFieldTemplate7.isMandatory = True
        ObjFieldTemplate7.DefaultValue = 0
        ObjFieldTemplate7.SectionType = "E"
        ObjFieldTemplate7.Unique = False
        ObjFieldTemplate7.Width = 150
        ObjFieldTemplate7.Letter = "B"
        ObjFieldTemplate7.DisplayFormat = "n0"
        ObjFieldTemplate7.Documentation = "Cantidad CFDI's de vigentes del mes"
        ObjColFields.Add(ObjFieldTemplate7)

        ' This is the only field here with a Formula. It adds the fields lettered A and B, so 3
        ' canceled plus 12 current gives 15. It is mandatory and defaults to 0 like its operands.
        Dim ObjFieldTemplate8 As New CLS_Template_Fields
        ObjFieldTemplate8.BaseField = 8
        ObjFieldTemplate8.TabIndex = 8
        ObjFieldTemplate8.Coord_X = 5
        ObjFieldTemplate8.Coord_Y = 180
        ObjFieldTemplate8.Description = "Total de CFDI's"
        ObjFieldTemplate8.FieldName = "CFDI_TOTAL"
        ObjFieldTemplate8.FieldType = "NUMERO"
        ObjFieldTemplate8.isMandatory = True
        ObjFieldTemplate8.DefaultValue = 0
        ObjFieldTemplate8.SectionType = "E"
        ObjFieldTemplate8.Unique = False
        ObjFieldTemplate8.Width = 150
        ObjFieldTemplate8.Formula = "A + B"
        ObjFieldTemplate8.DisplayFormat = "n0"
        ObjFieldTemplate8.Documentation = "Cantidad total de CFDI's del mes"
        ObjColFields.Add(ObjFieldTemplate8)

        ' First optional field and the first shown with "c2", which is currency with two decimals
        ' in the current culture; for example, 1234.5 is displayed as 1,234.50 with the currency
        ' symbol. Fields 9 to 30 all share this format and have no DefaultValue.
        Dim ObjFieldTemplate9 As New CLS_Template_Fields
        ObjFieldTemplate9.BaseField = 9
        ObjFieldTemplate9.TabIndex = 9
        ObjFieldTemplate9.Coord_X = 5
        ObjFieldTemplate9.Coord_Y = 205
        ObjFieldTemplate9.Description = "Subtotal"
        ObjFieldTemplate9.FieldName = "SUBTOTAL"
        ObjFieldTemplate9.FieldType = "NUMERO"
        ObjFieldTemplate9.isMandatory = False
        ObjFieldTemplate9.SectionType = "E"
        ObjFieldTemplate9.Unique = False
        ObjFieldTemplate9.Width = 150
        ObjFieldTemplate9.DisplayFormat = "c2"
        ObjFieldTemplate9.Documentation = "Solo aplica cuando es Tipo de Comprobante Ingreso o Egreso y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate9)

        Dim ObjFieldTemplate10 As New CLS_Template_Fields
        ObjFieldTemplate10.BaseField = 10
        ObjFieldTemplate10.TabIndex = 10
        ObjFieldTemplate10.Coord_X = 5
        ObjFieldTemplate10.Coord_Y = 230
        ObjFieldTemplate10.Description = "Descuento"
        ObjFieldTemplate10.FieldName = "DESCUENTO"
        ObjFieldTemplate10.FieldType = "NUMERO"
        ObjFieldTemplate10.isMandatory = False
        ObjFieldTemplate10.SectionType = "E"
        ObjFieldTemplate10.Unique = False
        ObjFieldTemplate10.Width = 150
        ObjFieldTemplate10.DisplayFormat = "c2"
        ObjFieldTemplate10.Documentation = "Solo aplica cuando es Tipo de Comprobante Ingreso o Egreso y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate10)

        ' No Formula is set on this field, so the template does not derive it from SUBTOTAL and
        ' DESCUENTO; its value is whatever is stored.
        Dim ObjFieldTemplate11 As New CLS_Template_Fields
        ObjFieldTemplate11.BaseField = 11
        ObjFieldTemplate11.TabIndex = 11
        ObjFieldTemplate11.Coord_X = 5
        ObjFieldTemplate11.Coord_Y = 255
        ObjFieldTemplate11.Description = "Subtotal - Descuento"
        ObjFieldTemplate11.FieldName = "SUBTOTAL_NETO"
        ObjFieldTemplate11.FieldType = "NUMERO"
        ObjFieldTemplate11.isMandatory = False
        ObjFieldTemplate11.SectionType = "E"
        ObjFieldTemplate11.Unique = False
        ObjFieldTemplate11.Width = 150
        ObjFieldTemplate11.DisplayFormat = "c2"
        ObjFieldTemplate11.Documentation = "Solo aplica cuando es Tipo de Comprobante Ingreso o Egreso y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate11)

        Dim ObjFieldTemplate12 As New CLS_Template_Fields
        ObjFieldTemplate12.BaseField = 12
        ObjFieldTemplate12.TabIndex = 12
        ObjFieldTemplate12.Coord_X = 5
        ObjFieldTemplate12.Coord_Y = 280
        ObjFieldTemplate12.Description = "Total"
        ObjFieldTemplate12.FieldName = "TOTAL"
        ObjFieldTemplate12.FieldType = "NUMERO"
        ObjFieldTemplate12.isMandatory = False
        ObjFieldTemplate12.SectionType = "E"
        ObjFieldTemplate12.Unique = False
        ObjFieldTemplate12.Width = 150
        ObjFieldTemplate12.DisplayFormat = "c2"
        ObjFieldTemplate12.Documentation = "Solo aplica cuando es Tipo de Comprobante Ingreso o Egreso y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate12)

        ' Fields 13 to 15 are documented for Pago receipts, while fields 9 to 12 are documented
        ' for Ingreso and Egreso.
        Dim ObjFieldTemplate13 As New CLS_Template_Fields
        ObjFieldTemplate13.BaseField = 13
        ObjFieldTemplate13.TabIndex = 13
        ObjFieldTemplate13.Coord_X = 5
        ObjFieldTemplate13.Coord_Y = 305
        ObjFieldTemplate13.Description = "Ingresos cobrados sin impuestos"
        ObjFieldTemplate13.FieldName = "INGRESOS_COBRADOS_SIN_IMPUESTOS"
        ObjFieldTemplate13.FieldType = "NUMERO"
        ObjFieldTemplate13.isMandatory = False
        ObjFieldTemplate13.SectionType = "E"
        ObjFieldTemplate13.Unique = False
        ObjFieldTemplate13.Width = 150
        ObjFieldTemplate13.DisplayFormat = "c2"
        ObjFieldTemplate13.Documentation = "Solo aplica cuando es Tipo de Comprobante Pago y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate13)

        Dim ObjFieldTemplate14 As New CLS_Template_Fields
        ObjFieldTemplate14.BaseField = 14
        ObjFieldTemplate14.TabIndex = 14
        ObjFieldTemplate14.Coord_X = 5
        ObjFieldTemplate14.Coord_Y = 330
        ObjFieldTemplate14.Description = "Importe pagado sin impuestos"
        ObjFieldTemplate14.FieldName = "IMPORTE_PAGADO_SIN_IMPUESTOS"
        ObjFieldTemplate14.FieldType = "NUMERO"
        ObjFieldTemplate14.isMandatory = False
        ObjFieldTemplate14.SectionType = "E"
        ObjFieldTemplate14.Unique = False
        ObjFieldTemplate14.Width = 150
        ObjFieldTemplate14.DisplayFormat = "c2"
        ObjFieldTemplate14.Documentation = "Solo aplica cuando es Tipo de Comprobante Pago y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate14)

        Dim ObjFieldTemplate15 As New CLS_Template_Fields
        ObjFieldTemplate15.BaseField = 15
        ObjFieldTemplate15.TabIndex = 15
        ObjFieldTemplate15.Coord_X = 5
        ObjFieldTemplate15.Coord_Y = 355
        ObjFieldTemplate15.Description = "Importe Pagado"
        ObjFieldTemplate15.FieldName = "IMPORTE_PAGADO"
        ObjFieldTemplate15.FieldType = "NUMERO"
        ObjFieldTemplate15.isMandatory = False
        ObjFieldTemplate15.SectionType = "E"
        ObjFieldTemplate15.Unique = False
        ObjFieldTemplate15.Width = 150
        ObjFieldTemplate15.DisplayFormat = "c2"
        ObjFieldTemplate15.Documentation = "Solo aplica cuando es Tipo de Comprobante Pago y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate15)

        ' Starts the second column at X 350, restarting Y at 5, for the withheld taxes.
        Dim ObjFieldTemplate16 As New CLS_Template_Fields
        ObjFieldTemplate16.BaseField = 16
        ObjFieldTemplate16.TabIndex = 16
        ObjFieldTemplate16.Coord_X = 350
        ObjFieldTemplate16.Coord_Y = 5
        ObjFieldTemplate16.Description = "Impuestos retenidos ISR"
        ObjFieldTemplate16.FieldName = "RET_ISR"
        ObjFieldTemplate16.FieldType = "NUMERO"
        ObjFieldTemplate16.isMandatory = False
        ObjFieldTemplate16.SectionType = "E"
        ObjFieldTemplate16.Unique = False
        ObjFieldTemplate16.Width = 150
        ObjFieldTemplate16.DisplayFormat = "c2"
        ObjFieldTemplate16.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate16)

        Dim ObjFieldTemplate17 As New CLS_Template_Fields
        ObjFieldTemplate17.BaseField = 17
        ObjFieldTemplate17.TabIndex = 17
        ObjFieldTemplate17.Coord_X = 350
        ObjFieldTemplate17.Coord_Y = 30
        ObjFieldTemplate17.Description = "Impuestos retenidos IVA"
        ObjFieldTemplate17.FieldName = "RET_IVA"
        ObjFieldTemplate17.FieldType = "NUMERO"
        ObjFieldTemplate17.isMandatory = False
        ObjFieldTemplate17.SectionType = "E"
        ObjFieldTemplate17.Unique = False
        ObjFieldTemplate17.Width = 150
        ObjFieldTemplate17.DisplayFormat = "c2"
        ObjFieldTemplate17.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate17)

        Dim ObjFieldTemplate18 As New CLS_Template_Fields
        ObjFieldTemplate18.BaseField = 18
        ObjFieldTemplate18.TabIndex = 18
        ObjFieldTemplate18.Coord_X = 350
        ObjFieldTemplate18.Coord_Y = 55
        ObjFieldTemplate18.Description = "Impuestos retenidos IEPS"
        ObjFieldTemplate18.FieldName = "RET_IEPS"
        ObjFieldTemplate18.FieldType = "NUMERO"
        ObjFieldTemplate18.isMandatory = False
        ObjFieldTemplate18.SectionType = "E"
        ObjFieldTemplate18.Unique = False
        ObjFieldTemplate18.Width = 150
        ObjFieldTemplate18.DisplayFormat = "c2"
        ObjFieldTemplate18.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate18)

        ' The last field of the second column, at Y 80. Like the other totals apart from
        ' CFDI_TOTAL, it has no Formula.
        Dim ObjFieldTemplate19 As New CLS_Template_Fields
        ObjFieldTemplate19.BaseField = 19
        ObjFieldTemplate19.TabIndex = 19
        ObjFieldTemplate19.Coord_X = 350
        ObjFieldTemplate19.Coord_Y = 80
        ObjFieldTemplate19.Description = "Total impuestos retenidos"
        ObjFieldTemplate19.FieldName = "RET_TOTAL"
        ObjFieldTemplate19.FieldType = "NUMERO"
        ObjFieldTemplate19.isMandatory = False
        ObjFieldTemplate19.SectionType = "E"
        ObjFieldTemplate19.Unique = False
        ObjFieldTemplate19.Width = 150
        ObjFieldTemplate19.DisplayFormat = "c2"
        ObjFieldTemplate19.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate19)

        ' Starts the third column at X 695, restarting Y at 5, for the transferred taxes.
        Dim ObjFieldTemplate20 As New CLS_Template_Fields
        ObjFieldTemplate20.BaseField = 20
        ObjFieldTemplate20.TabIndex = 20
        ObjFieldTemplate20.Coord_X = 695
        ObjFieldTemplate20.Coord_Y = 5
        ObjFieldTemplate20.Description = "Impuestos trasladados IVA base no objeto"
        ObjFieldTemplate20.FieldName = "TRAS_IVA_BASE_NO_OBJETO"
        ObjFieldTemplate20.FieldType = "NUMERO"
        ObjFieldTemplate20.isMandatory = False
        ObjFieldTemplate20.SectionType = "E"
        ObjFieldTemplate20.Unique = False
        ObjFieldTemplate20.Width = 150
        ObjFieldTemplate20.DisplayFormat = "c2"
        ObjFieldTemplate20.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate20)

        Dim ObjFieldTemplate21 As New CLS_Template_Fields
        ObjFieldTemplate21.BaseField = 21
        ObjFieldTemplate21.TabIndex = 21
        ObjFieldTemplate21.Coord_X = 695
        ObjFieldTemplate21.Coord_Y = 30
        ObjFieldTemplate21.Description = "Impuestos trasladados IVA base exento"
        ObjFieldTemplate21.FieldName = "TRAS_IVA_BASE_EXENTO"
        ObjFieldTemplate21.FieldType = "NUMERO"
        ObjFieldTemplate21.isMandatory = False
        ObjFieldTemplate21.SectionType = "E"
        ObjFieldTemplate21.Unique = False
        ObjFieldTemplate21.Width = 150
        ObjFieldTemplate21.DisplayFormat = "c2"
        ObjFieldTemplate21.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate21)

        Dim ObjFieldTemplate22 As New CLS_Template_Fields
        ObjFieldTemplate22.BaseField = 22
        ObjFieldTemplate22.TabIndex = 22
        ObjFieldTemplate22.Coord_X = 695
        ObjFieldTemplate22.Coord_Y = 55
        ObjFieldTemplate22.Description = "Impuestos trasladados IVA base 0%"
        ObjFieldTemplate22.FieldName = "TRAS_IVA_BASE_0"
        ObjFieldTemplate22.FieldType = "NUMERO"
        ObjFieldTemplate22.isMandatory = False
        ObjFieldTemplate22.SectionType = "E"
        ObjFieldTemplate22.Unique = False
        ObjFieldTemplate22.Width = 150
        ObjFieldTemplate22.DisplayFormat = "c2"
        ObjFieldTemplate22.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate22)

        Dim ObjFieldTemplate23 As New CLS_Template_Fields
        ObjFieldTemplate23.BaseField = 23
        ObjFieldTemplate23.TabIndex = 23
        ObjFieldTemplate23.Coord_X = 695
        ObjFieldTemplate23.Coord_Y = 80
        ObjFieldTemplate23.Description = "Impuestos trasladados IVA base 8%"
        ObjFieldTemplate23.FieldName = "TRAS_IVA_BASE_8"
        ObjFieldTemplate23.FieldType = "NUMERO"
        ObjFieldTemplate23.isMandatory = False
        ObjFieldTemplate23.SectionType = "E"
        ObjFieldTemplate23.Unique = False
        ObjFieldTemplate23.Width = 150
        ObjFieldTemplate23.DisplayFormat = "c2"
        ObjFieldTemplate23.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate23)

        Dim ObjFieldTemplate24 As New CLS_Template_Fields
        ObjFieldTemplate24.BaseField = 24
        ObjFieldTemplate24.TabIndex = 24
        ObjFieldTemplate24.Coord_X = 695
        ObjFieldTemplate24.Coord_Y = 105
        ObjFieldTemplate24.Description = "Impuestos trasladados IVA base 16%"
        ObjFieldTemplate24.FieldName = "TRAS_IVA_BASE_16"
        ObjFieldTemplate24.FieldType = "NUMERO"
        ObjFieldTemplate24.isMandatory = False
        ObjFieldTemplate24.SectionType = "E"
        ObjFieldTemplate24.Unique = False
        ObjFieldTemplate24.Width = 150
        ObjFieldTemplate24.DisplayFormat = "c2"
        ObjFieldTemplate24.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate24)

        Dim ObjFieldTemplate25 As New CLS_Template_Fields
        ObjFieldTemplate25.BaseField = 25
        ObjFieldTemplate25.TabIndex = 25
        ObjFieldTemplate25.Coord_X = 695
        ObjFieldTemplate25.Coord_Y = 130
        ObjFieldTemplate25.Description = "Impuestos trasladados IVA impuesto 8%"
        ObjFieldTemplate25.FieldName = "TRAS_IVA_IMPUESTO_8"
        ObjFieldTemplate25.FieldType = "NUMERO"
        ObjFieldTemplate25.isMandatory = False
        ObjFieldTemplate25.SectionType = "E"
        ObjFieldTemplate25.Unique = False
        ObjFieldTemplate25.Width = 150
        ObjFieldTemplate25.DisplayFormat = "c2"
        ObjFieldTemplate25.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate25)

        Dim ObjFieldTemplate26 As New CLS_Template_Fields
        ObjFieldTemplate26.BaseField = 26
        ObjFieldTemplate26.TabIndex = 26
        ObjFieldTemplate26.Coord_X = 695
        ObjFieldTemplate26.Coord_Y = 155
        ObjFieldTemplate26.Description = "Impuestos trasladados IVA impuesto 16%"
        ObjFieldTemplate26.FieldName = "TRAS_IVA_IMPUESTO_16"
        ObjFieldTemplate26.FieldType = "NUMERO"
        ObjFieldTemplate26.isMandatory = False
        ObjFieldTemplate26.SectionType = "E"
        ObjFieldTemplate26.Unique = False
        ObjFieldTemplate26.Width = 150
        ObjFieldTemplate26.DisplayFormat = "c2"
        ObjFieldTemplate26.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate26)

        ' The documentation describes this field as the 8% and 16% tax amounts combined, but it
        ' carries no Formula over fields 25 and 26.
        Dim ObjFieldTemplate27 As New CLS_Template_Fields
        ObjFieldTemplate27.BaseField = 27
        ObjFieldTemplate27.TabIndex = 27
        ObjFieldTemplate27.Coord_X = 695
        ObjFieldTemplate27.Coord_Y = 180
        ObjFieldTemplate27.Description = "Impuestos trasladados IVA"
        ObjFieldTemplate27.FieldName = "TRAS_IVA"
        ObjFieldTemplate27.FieldType = "NUMERO"
        ObjFieldTemplate27.isMandatory = False
        ObjFieldTemplate27.SectionType = "E"
        ObjFieldTemplate27.Unique = False
        ObjFieldTemplate27.Width = 150
        ObjFieldTemplate27.DisplayFormat = "c2"
        ObjFieldTemplate27.Documentation = "Impuesto (imp iva 8% + imp iva 16%) y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate27)

        Dim ObjFieldTemplate28 As New CLS_Template_Fields
        ObjFieldTemplate28.BaseField = 28
        ObjFieldTemplate28.TabIndex = 28
        ObjFieldTemplate28.Coord_X = 695
        ObjFieldTemplate28.Coord_Y = 205
        ObjFieldTemplate28.Description = "Impuestos trasladados IEPS base"
        ObjFieldTemplate28.FieldName = "TRAS_IEPS_BASE"
        ObjFieldTemplate28.FieldType = "NUMERO"
        ObjFieldTemplate28.isMandatory = False
        ObjFieldTemplate28.SectionType = "E"
        ObjFieldTemplate28.Unique = False
        ObjFieldTemplate28.Width = 150
        ObjFieldTemplate28.DisplayFormat = "c2"
        ObjFieldTemplate28.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate28)

        Dim ObjFieldTemplate29 As New CLS_Template_Fields
        ObjFieldTemplate29.BaseField = 29
        ObjFieldTemplate29.TabIndex = 29
        ObjFieldTemplate29.Coord_X = 695
        ObjFieldTemplate29.Coord_Y = 230
        ObjFieldTemplate29.Description = "Impuestos trasladados IEPS impuesto"
        ObjFieldTemplate29.FieldName = "TRAS_IEPS_IMPUESTO"
        ObjFieldTemplate29.FieldType = "NUMERO"
        ObjFieldTemplate29.isMandatory = False
        ObjFieldTemplate29.SectionType = "E"
        ObjFieldTemplate29.Unique = False
        ObjFieldTemplate29.Width = 150
        ObjFieldTemplate29.DisplayFormat = "c2"
        ObjFieldTemplate29.Documentation = "Impuesto y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate29)

        ' The final definition, with BaseField and TabIndex 30, at Y 255 in the third column.
        ' Anything added after it would continue that column at Y 280.
        Dim ObjFieldTemplate30 As New CLS_Template_Fields
        ObjFieldTemplate30.BaseField = 30
        ObjFieldTemplate30.TabIndex = 30
        ObjFieldTemplate30.Coord_X = 695
        ObjFieldTemplate30.Coord_Y = 255
        ObjFieldTemplate30.Description = "Total impuestos trasladados"
        ObjFieldTemplate30.FieldName = "TRAS_TOTAL"
        ObjFieldTemplate30.FieldType = "NUMERO"
        ObjFieldTemplate30.isMandatory = False
        ObjFieldTemplate30.SectionType = "E"
        ObjFieldTemplate30.Unique = False
        ObjFieldTemplate30.Width = 150
        ObjFieldTemplate30.DisplayFormat = "c2"
        ObjFieldTemplate30.Documentation = "Impuesto total trasladado (Impuesto IEPS + Impuesto IVA) y de solo vigentes"
        ObjColFields.Add(ObjFieldTemplate30)

        ' The collection is returned in insertion order, which matches the BaseField and TabIndex
        ' numbering.
        Return ObjColFields
    End Function

End Class
End Namespace
