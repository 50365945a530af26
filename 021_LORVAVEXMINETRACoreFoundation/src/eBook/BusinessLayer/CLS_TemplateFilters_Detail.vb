Imports LORVAVEX.MINETRA.CoreFoundation.Common.EntityObjects

Namespace eBook.BusinessLayer
''' <summary>
''' This is the business-layer counterpart of the data-layer class of the same name, converted field
''' by field in CopyProperties and getArray. The ReadOnly(True) attributes only affect designers and
''' property grids; the setters still accept any value from code.
''' </summary>
Public Class CLS_TemplateFilters_Detail

    ''' <summary>
    ''' Obtiene o establece el valor que indica si el filtro es de solo lécutura o se puede modificar por el usuario final.
    ''' </summary>
    Public Property SoloLectura As Boolean
        Get
            Return m_SoloLectura
        End Get
        Set(value As Boolean)
            m_SoloLectura = value
        End Set
    End Property
    Dim m_SoloLectura As Boolean = False
    ''' <summary>
    ''' Obtiene o establece un valor que indica si el filtro es obligatorio o no.
    ''' </summary>
    Public Property Obligatorio As Boolean
        Get
            Return m_Obligatorio
        End Get
        Set(value As Boolean)
            m_Obligatorio = value
        End Set
    End Property
    Dim m_Obligatorio As Boolean = False
    ''' <summary>
    ''' Obtiene o establece el id del filtro
    ''' </summary>
    Public Property Id As Integer
        Get
            Return m_Id
        End Get
        Set(value As Integer)
            m_Id = value
        End Set
    End Property
    Dim m_Id As Integer

    ''' <summary>
    ''' Nombre de la variable que se utilizará para identificar este filtro.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Nombre de la variable que se utilizará para identificar este filtro.")>
    <System.ComponentModel.DisplayName("NombreVariable")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property VariableName As String
        Get
            Return m_Variable_Name
        End Get
        Set(value As String)
            m_Variable_Name = value
        End Set
    End Property
    ''' <summary>
    ''' The field starts as String.Empty rather than Nothing, but the setter stores whatever it
    ''' receives, so a Nothing copied from the data layer ends up here as Nothing.
    ''' </summary>
    Dim m_Variable_Name As String = String.Empty

    ''' <summary>
    ''' Operador booleano tipo and/or que se utilizará para concatenar este filtro con los demás.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Operador booleano tipo and/or que se utilizará para concatenar este filtro con los demás.")>
    <System.ComponentModel.DisplayName("Concatenador")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property Concatena As String
        Get
            Return m_Concatena
        End Get
        Set(value As String)
            m_Concatena = value
        End Set
    End Property
    Dim m_Concatena As String = String.Empty

    ''' <summary>
    ''' Nombre del campo de la base de datos que se utilizará para filtrar la información.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Nombre del campo de la base de datos que se utilizará para filtrar la información.")>
    <System.ComponentModel.DisplayName("NombreCampo")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property FieldName As String
        Get
            Return m_FieldName
        End Get
        Set(value As String)
            m_FieldName = value
        End Set
    End Property
    Dim m_FieldName As String = String.Empty

    ''' <summary>
    ''' Obtiene o establece la descripción del filtro
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Obtiene o establece la descripción del filtro")>
    <System.ComponentModel.DisplayName("Descripcion")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property FieldDescription As String
        Get
            Return m_FieldDescription
        End Get
        Set(value As String)
            m_FieldDescription = value
        End Set
    End Property
    Dim m_FieldDescription As String = String.Empty

    ''' <summary>
    ''' Tipo de campo de minetra que corresponde al campo con el cual se hace el filtrado de la información.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Tipo de campo de minetra que corresponde al campo con el cual se hace el filtrado de la información.")>
    <System.ComponentModel.DisplayName("Tipo")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property FieldBookType As String
        Get
            Return m_FieldBookType
        End Get
        Set(value As String)
            m_FieldBookType = value
        End Set
    End Property
    Dim m_FieldBookType As String = String.Empty
    ''' <summary>
    ''' Sección a la cual pertenece el campo con el cual se realiza el filtrado de la información.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Sección a la cual pertenece el campo con el cual se realiza el filtrado de la información.")>
    <System.ComponentModel.DisplayName("Seccion")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property SectionType As String
        Get
            Return m_SectionType
        End Get
        Set(value As String)
            m_SectionType = value
        End Set
    End Property
    Dim m_SectionType As String = String.Empty
    ''' <summary>
    ''' Operador que se utiliza para comparar el campo con su valor.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Operador que se utiliza para comparar el campo con su valor.")>
    <System.ComponentModel.DisplayName("Operador")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property [Operator] As String
        Get
            Return m_Operator
        End Get
        Set(value As String)
            m_Operator = value
        End Set
    End Property
    Dim m_Operator As String = String.Empty
    ''' <summary>
    ''' Valor default con el caul se comparará.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Valor default con el caul se comparará.")>
    <System.ComponentModel.DisplayName("ValorDefault")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property DefValue As String
        Get
            Return m_DefValue
        End Get
        Set(value As String)
            m_DefValue = value
        End Set
    End Property
    Dim m_DefValue As String = String.Empty
    ''' <summary>
    ''' Valor booleano que indica si el valor con el cual se comparará debe preguntarse al usuario.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Valor booleano que indica si el valor con el cual se comparará debe preguntarse al usuario.")>
    <System.ComponentModel.DisplayName("Preguntar")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property Ask As Boolean
        Get
            Return m_Ask
        End Get
        Set(value As Boolean)
            m_Ask = value
        End Set
    End Property
    Dim m_Ask As Boolean = False
    ''' <summary>
    ''' Obtiene o establece la variable de entorno que se utilizará como el valor para comparar el filtro.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Obtiene o establece la variable de entorno que se utilizará como el valor para comparar el filtro.")>
    <System.ComponentModel.DisplayName("VariableEntorno")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property EnvironmentVariable As CLS_EnvironmentVariables.eVariable
        Get
            Return m_EnvironmentVariable
        End Get
        Set(value As CLS_EnvironmentVariables.eVariable)
            m_EnvironmentVariable = value
        End Set
    End Property
    ''' <summary>
    ''' With no initializer this holds the eVariable member whose value is 0, or the bare value 0 if
    ''' the enum defines no such member.
    ''' </summary>
    Dim m_EnvironmentVariable As CLS_EnvironmentVariables.eVariable
    ''' <summary>
    ''' Obtiene o establece el id de la ayuda que se utilizará en este filtro.
    ''' </summary>
    <System.ComponentModel.Bindable(True)>
    <System.ComponentModel.DesignOnly(False)>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Description("Obtiene o establece el id de la ayuda que se utilizará en este filtro.")>
    <System.ComponentModel.DisplayName("Id Ayuda")>
    <System.ComponentModel.ReadOnly(True)>
    Public Property FieldHelpId As Integer
        Get
            Return m_FieldHelpId
        End Get
        Set(value As Integer)
            m_FieldHelpId = value
        End Set
    End Property
    Dim m_FieldHelpId As Integer

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Inicializa la clase a partir de una instancia de la clase de acceso a datos.
    ''' </summary>
    ''' <param name="Filter">Instancia del filtro generado por la capa de acceso a datos.</param>
    Public Sub New(Filter As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail)
        MyBase.New()
        ' Passing Nothing gives the same state as the parameterless constructor, because
        ' CopyProperties ignores a Nothing source.
        Me.CopyProperties(Filter)
    End Sub
    ''' <summary>
    ''' Copia las propiedades de la clase de acceso a datos a esta clase.
    ''' </summary>
    ''' <param name="oOrig">Filtro generado por la acapa de acceso a datos.</param>
    Private Sub CopyProperties(ByVal oOrig As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail)
        Try
            ' A Nothing source raises no error. Every property keeps its initial value: empty
            ' strings, False, 0 and the zero value of eVariable.
            If oOrig IsNot Nothing Then
                With oOrig
                    ' These 14 assignments must stay in step with the list in getArray. A property
                    ' added to only one of them is silently lost when converting in that
                    ' direction.
                    Me.Ask = .Ask
                    Me.Concatena = .Concatena
                    Me.DefValue = .DefValue
                    Me.FieldBookType = .FieldBookType
                    Me.FieldDescription = .FieldDescription
                    Me.FieldName = .FieldName
                    Me.Id = .Id
                    Me.Operator = .Operator
                    Me.SectionType = .SectionType
                    Me.VariableName = .VariableName
                    Me.EnvironmentVariable = .EnvironmentVariable
                    Me.Obligatorio = .Obligatorio
                    Me.SoloLectura = .SoloLectura
                    Me.FieldHelpId = .FieldHelpId
                End With
            End If

        Catch ex As Exception
            ' This is the same wrapping as in getArray: the original exception is reduced to its
            ' message inside a new plain Exception. The message is also written to the console
            ' before rethrowing.
            Dim sError As String = String.Format("Error intentando copiar las propiedades del filtro:{0}.", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try

    End Sub
    ''' <summary>
    ''' Crea un array de instancias de la clase business layer a partir de una instancia de arreglo de instancias de la clase de acceso a datos.
    ''' </summary>
    ''' <param name="inArray">Arreglo de instancias de la clase de acceso a datos.</param>
    Friend Shared Function getArray(inArray() As BusinessLayer.CLS_TemplateFilters_Detail) As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail()
        ' This stays Nothing when inArray is Nothing, so callers get Nothing for that case and an
        ' array for every other case.
        Dim oRet() As LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail = Nothing
        Dim oItem As BusinessLayer.CLS_TemplateFilters_Detail
        Try
            If inArray IsNot Nothing Then
                ' ReDim to -1 makes a zero-length array rather than Nothing. This lets oRet.Length
                ' be read on the first pass, and an input with no non-Nothing items returns an
                ' empty array.
                ReDim oRet(-1)
                For Each oItem In inArray
                    ' Nothing entries are skipped, so the result can be shorter than the input and
                    ' positions do not line up. For example, 5 inputs with 2 Nothing entries give
                    ' 3 outputs, at indices 0 to 2.
                    If oItem IsNot Nothing Then
                        ' ReDim Preserve to the current Length adds one slot per kept item. With
                        ' Length 2 the upper bound becomes 2, so Length is 3 and the new item goes
                        ' in index 2. Each growth copies the whole array, so the work grows with
                        ' the square of the item count.
                        ReDim Preserve oRet(oRet.Length)
                        oRet(oRet.Length - 1) = New LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.CLS_TemplateFilters_Detail()
                        With oRet(oRet.Length - 1)
                            .Ask = oItem.Ask
                            .Concatena = oItem.Concatena
                            .DefValue = oItem.DefValue
                            .FieldBookType = oItem.FieldBookType
                            .FieldDescription = oItem.FieldDescription
                            .FieldName = oItem.FieldName
                            .Id = oItem.Id
                            .Operator = oItem.Operator
                            .SectionType = oItem.SectionType
                            .VariableName = oItem.VariableName
                            .EnvironmentVariable = oItem.EnvironmentVariable
                            .Obligatorio = oItem.Obligatorio
                            .SoloLectura = oItem.SoloLectura
                            .FieldHelpId = oItem.FieldHelpId
                        End With
                    End If
                Next
            End If

        Catch ex As Exception
            ' The caller receives a plain Exception carrying only the message text. The original
            ' exception's type and stack trace are not attached as InnerException, and the text
            ' also goes to the console.
            Dim sError As String = String.Format("Error intentando convertir un arreglo de filtros:{0}.", ex.Message)
            Console.WriteLine(sError)
            Throw New Exception(sError)
        End Try
        Return oRet
    End Function
End Class
End Namespace
