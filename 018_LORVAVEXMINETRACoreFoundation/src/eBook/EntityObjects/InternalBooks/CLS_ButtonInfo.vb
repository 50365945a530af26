' Describes one configurable button: which program and section show it, what it runs (a program
' with parameters, a stored procedure or a Minetra element), its order, label, icon and whether it
' is enabled. The enumerations give the program, section and process kinds fixed integer values.
' FieldName holds the stored column names that correspond to the properties. The designer
' attributes on each property decide whether a property grid shows it and under what label.
Imports LORVAVEX.MINETRA.CoreFoundation.Object.Entities
Imports System.ComponentModel
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects


Namespace eBook.EntityObjects.InternalBooks
    ''' <summary>
    ''' Nombre del Objeto: CLS_ButtonInfo
    ''' </summary>
    Public Class CLS_ButtonInfo

        ''' <summary>
        ''' Implicit values run 0 to 6 (CicloDeFirmas = 6). Minetra is fixed at 13, so 7 to 12 are
        ''' unused, and adding members before Minetra does not move it.
        ''' </summary>
        Public Enum eProgramName As Integer
            Facturak
            CRM
            Publecom
            Integrador
            Semaforo
            Guardata
            CicloDeFirmas
            Minetra = 13
            ''' <summary>
            ''' Members after Minetra count on from it: CLS_iBookManager is 14, frmDashboard 15,
            ''' RelacionB 16, and so on to DASH_NUEVO at 22, so inserting a member among them shifts
            ''' every one below it.
            ''' </summary>
            CLS_iBookManager
            frmDashboard
            RelacionB
            ' Members the callers name that this enumeration lacked.
            CONSPAGOS
            CONSTANCIAS
            DocumentBooks
            Polizas
            SubSet
            DASH_NUEVO
        End Enum

        ''' <summary>
        ''' No member has an explicit value, so ClientManagement is 0 and each member is one more
        ''' than the one above, ending with BUTTON at 18; reordering or inserting changes the number
        ''' of every later member.
        ''' </summary>
        Public Enum eSectionProgramName As Integer
            ClientManagement
            ClientEdit
            IntegradorPrincipal
            IntegradorDetalle
            ConfiguracionArbolJerarquico
            AgendaCalendario
            SemaforoPrincipal
            Subconjunto
            Reportes
            SubconjuntoGridDetalle
            CmdProcedimientos
            btnDashBoardsSAT
            Pagos
            ' Members the callers name that this enumeration lacked.
            Documentos
            Screen
            SubLibro
            Subsets
            BOTON
            BUTTON
        End Enum

        ''' <summary>
        ''' Several members are aliases sharing another member's value: ExternalProgramExe, Program
        ''' and MinetraExe equal Exe; ReportGenerator equals Reporte; MinetraOption and NH equal
        ''' ElementoDeMinetra; PROCEDIMIENTO equals StoredProcedure. A comparison or Select Case on
        ''' the base member therefore also matches its aliases, and ToString on such a value may
        ''' return either name.
        ''' </summary>
        Public Enum eType As Integer
            None
            Exe
            StoredProcedure
            ElementoDeMinetra
            ''' <summary>A message to another program.</summary>
            Messaging
            ''' <summary>An outside program, as the satellites name it.</summary>
            ExternalProgramExe = Exe
            Program = Exe
            ' Members the callers name that this enumeration lacked.
            Executable
            Execute_Package
            Generic
            Interno
            Minetra
            [Option]
            Reporte
            ''' <summary>A report of the books, as Guardata names it.</summary>
            ReportGenerator = Reporte
            Action
            DLLExecute
            Form
            Invoke
            Parameter
            Process
            SATELITE
            SQLStatement
            ''' <summary>AuditaNET's names of the program, element and procedure kinds.</summary>
            MinetraExe = Exe
            MinetraOption = ElementoDeMinetra
            PROCEDIMIENTO = StoredProcedure
            ''' <summary>AuditaNET's report buttons of a classification (xANC320010): a Minetra element, the kind CLS_Process runs them as.</summary>
            NH = ElementoDeMinetra
        End Enum


        ''' <summary>The option types of the menu (rows of EXEC02: 1 is EXE, a program).</summary>
        Public Enum eOptionType
            Executable = 1
        End Enum
#Region "Campos - Constantes"

        ''' <summary>
        ''' Several columns differ from the property names. Order uses eOrder and Prompt uses
        ''' ePrompt. OptionType feeds MinetraOptionType, and IdOptionType feeds OptionTypeId.
        ''' </summary>
        Public Class FieldName
            ''' <summary>
            ''' Code and GroupKey have no column name here; every other stored property has one.
            ''' </summary>
            Public Const Id = "num_doc"
            Public Const ProgramName = "eProgramName"
            Public Const ProgramSectionName = "eProgramSectionName"
            Public Const ProcessType = "eProcessType"
            Public Const Order = "eOrder"
            Public Const ExeFullPath = "ExeFullPath"
            Public Const StoredProcedure = "StoredProcedure"
            Public Const Prompt = "ePrompt"
            Public Const Description = "eDescription"
            Public Const IconPath = "eIconPath"
            Public Const ExeParameters = "ExeParameters"
            Public Const OptionType = "OptionType"
            Public Const IdOptionType = "IdOptionType"
            Public Const IdConfiguracion = "IdConfiguracion"
            Public Const MinetraParameters = "MinetraParameters"
            Public Const UpdateAfterExecution = "UpdateAfterExecution"
            Public Const Enabled = "Enabled"

        End Class

#End Region

#Region "Propiedades"

        ''' <summary>
        ''' ReadOnly(True) only makes a property grid show the value as not editable; the setter
        ''' stays public, so code can still assign it.
        ''' </summary>
        <Description("Indica el...")>
        <Category("Datos")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        Public Property Id As Integer

        ''' <summary>
        ''' Starts as String.Empty rather than Nothing, so string calls on a new instance do not
        ''' fail for lack of a value.
        ''' </summary>
        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Nombre Programa")>
        Public Property ProgramName As String = String.Empty

        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        Public Property IdConfiguracion As Integer

        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Seccion Programa")>
        Public Property ProgramSectionName As String = String.Empty

        ''' <summary>
        ''' Browsable(False) keeps this property out of a property grid. As a Short, Order holds
        ''' -32768 to 32767.
        ''' </summary>
        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property Order As Short

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property ExeFullPath As String = String.Empty

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property StoredProcedure As String = String.Empty

        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Nombre del Botón")>
        Public Property Prompt As String = String.Empty

        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Uso del Botón")>
        Public Property Description As String = String.Empty

        ''' <summary>The key by which the satellites find their own button again (SYNCSATDASH...).</summary>
        <Category("Datos")>
        <DisplayName("Código del Botón")>
        Public Property Code As String = String.Empty

        ''' <summary>
        ''' Code and GroupKey carry no Browsable or ReadOnly attribute, so a property grid shows
        ''' them and lets the user edit them.
        ''' </summary>
        <Category("Datos")>
        <DisplayName("Grupo del Botón")>
        Public Property GroupKey As String = String.Empty

        ''' <summary>
        ''' A new instance holds the member whose value is 0, None, until a process type is
        ''' assigned.
        ''' </summary>
        <Category("Datos")>
        <Description("Indica el...")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Tipo de Proceso")>
        Public Property ProcessType As eType

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property IconPath As String = String.Empty

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property ExeParameters As String = String.Empty

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property MinetraOptionType As CLS_OptionTypeInfo.eMinetraElement

        <Category("Datos")>
        <Description("")>
        <Browsable(False)>
        <[ReadOnly](True)>
        <Bindable(False)>
        <DesignOnly(False)>
        Public Property OptionTypeId As String = String.Empty

        ''' <summary>
        ''' Unlike the other string properties it has no initializer and no attributes, so a new
        ''' instance holds Nothing here and a property grid shows it as editable.
        ''' </summary>
        Public Property MinetraParameters As String

        ''' <summary>
        ''' Its Boolean default is False, so the grid is refreshed after running only when this flag
        ''' is set.
        ''' </summary>
        <Category("Datos")>
        <Description("Indica si se actualizara el gridview")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Actualizar despues de Ejecutar")>
        Public Property UpdateAfterExecution As Boolean

        ''' <summary>
        ''' Shown in the grid under the label Visible; a new instance starts at False.
        ''' </summary>
        <Category("Datos")>
        <Description("Indica si el control estara visible")>
        <Browsable(True)>
        <[ReadOnly](True)>
        <Bindable(True)>
        <DesignOnly(False)>
        <DisplayName("Visible")>
        Public Property Enabled As Boolean

#End Region


    End Class

End Namespace
