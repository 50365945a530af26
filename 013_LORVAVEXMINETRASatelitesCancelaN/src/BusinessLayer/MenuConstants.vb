Namespace BusinessLayer

    ''' <summary>
    ''' What the installer (CLS_Cancelacion_CHK) writes into Estuder's menu and ribbon. A dialog
    ''' option is a "custom" row of the menu: Estuder loads the assembly the row names (CancelaNET)
    ''' and runs the key of its parameters through the assembly's BaseMenuOptions
    ''' (CancellationMenuOptions). The keys hold their own name; the cancelled vouchers' option
    ''' opens the mass cancellation window (the key PB_CANCELACION_CFDI).
    ''' </summary>
    Friend Module MenuConstants

        Public Const OPTIONTYPE_DIALOG As String = "custom"
        Public Const OPTIONTYPE_BOOK As String = "BOOK"

        Public Const CONFIGCOMPROBANTESCANCELADOS As String = "PB_CANCELACION_CFDI"
        Public Const REPORTECOMPROBANTESCANCELADOS As String = "REPORTECOMPROBANTESCANCELADOS"
        Public Const REPORTECANCELACIONPENDIENTE As String = "REPORTECANCELACIONPENDIENTE"
        Public Const CONFIGWEBSERVICE As String = "CONFIGWEBSERVICE"
        Public Const CONFIGFACTURASCANCELACIONNOCANCELADAS As String = "CONFIGFACTURASCANCELACIONNOCANCELADAS"
        Public Const GUARDADATOSCONFIG As String = "GUARDADATOSCONFIG"
        Public Const CONFIGASIENTOCONTABLE As String = "CONFIGASIENTOCONTABLE"
        Public Const CONFIGFACTURASRECIBIDASCANCELADAS As String = "CONFIGFACTURASRECIBIDASCANCELADAS"
        Public Const CONFIGPACCONFIGURATION As String = "CONFIGPACCONFIGURATION"

        ''' <summary>Columns of the ribbon and menu rows the installer looks up.</summary>
        Public Const CATALOGUE_FIELD_ID As String = "Id"
        Public Const CATALOGUE_FIELD_PROGRAM_CODE As String = "PROGRAM_CODE"
        Public Const CATALOGUE_FIELD_OPTION_MENU_CAPTION As String = "Option_Menu_Caption"

        ''' <summary>The menu entries with their caption and program code (Estuder's DBNIVMEN00).</summary>
        Public Const SELECT_MENU_CLEAN_NO_PROGRAM_CODE As String = "SELECT [Id], [Opcion00] AS [Option_Menu_Caption], [ProgramCode00] AS [PROGRAM_CODE] FROM [DBNIVMEN00]"
        ''' <summary>Gives the entry {1} the program code {0}.</summary>
        Public Const UPDATE_MENU_PROGRAM_CODE As String = "UPDATE [DBNIVMEN00] SET [ProgramCode00] = '{0}' WHERE [Id] = {1};"

        ''' <summary>
        ''' Would link the inventory movements to the cancellations book; the inventory tables stand
        ''' in no part, so the statement changes nothing.
        ''' </summary>
        Public Const QRY_FacturasEmitidas_FK_Inventario_Movimiento As String = "SELECT 0"

        Public ReadOnly Property SystemConnectionString As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.SystemConnectionString
            End Get
        End Property

        Public ReadOnly Property EstuderConnectionString As String
            Get
                Return PROCNASA.GLOBAL.CONFIG.EstuderConnectionString
            End Get
        End Property

    End Module

End Namespace
