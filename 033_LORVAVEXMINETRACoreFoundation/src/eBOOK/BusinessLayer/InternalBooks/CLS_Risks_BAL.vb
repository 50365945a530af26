' Business layer for the risks internal book. It builds the book's field template, passes reads
' and deletes to a CLS_Risks_DAL, and saves a risk together with its permits, either inside one
' SQL transaction or without one. The CheckRisks routines walk the installed programs of one
' project or of many. For each program they pick the risks whose ModuleName matches it, then the
' risks with no module, and run VerifyAlertRule on each risk that notifies; that method opens or
' resolves a risk notification from the result of a stored procedure. For the multi-project scan,
' an XML file stores per project the day of the last connection check and its result, so a
' database is probed again only when that stored day differs from today.
#Region "Imports"

Imports System.ComponentModel
Imports System.Xml.Serialization
Imports DevExpress.XtraEditors
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.EntityObjects
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.DataAccess

#End Region

Namespace eBOOK.BusinessLayer.InternalBooks
''' <summary>
''' Each instance owns one DAL, and ConnectionString reads and writes that DAL's setting, so all
''' queries of an instance go to the same database.
''' </summary>
Public Class CLS_Risks_BAL
    Inherits CLS_InternalBook
    Implements IInternalBook

#Region "Private Members"

    ''' <summary>
    ''' Fixed identity values of the book, returned unchanged by the IInternalBook properties below.
    ''' </summary>
    Private Const m_BookName As String = "Risks"
    Private Const m_BookDescription As String = "Centro de riesgos"
    Private Const m_Version As String = "1.0.0.1"
    Private Const m_FixedHeaderTable As Boolean = True

    ''' <summary>
    ''' Created in the constructor, so ConnectionString can only be set after New has run, as the
    ''' With initializers in CheckRisks do.
    ''' </summary>
    Protected m_Risks_DAL As CLS_Risks_DAL

    ''' <summary>
    ''' Full path of the per-project connection cache used by GetConfiguration, Serialize and
    ''' Deserialize.
    ''' </summary>
    Private ProjetcsConfigurationFileName As String

#End Region

    ''' <summary>
    ''' There is no backing field; the value lives only in the DAL, so copies of this object made
    ''' through With {.ConnectionString = ...} each point their own DAL at that database.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            Return m_Risks_DAL.ConnectionString
        End Get
        Set(ByVal value As String)
            m_Risks_DAL.ConnectionString = value
        End Set
    End Property

#Region "IInternalBook Members"

    ''' <summary>
    ''' Nombre del libro interno
    ''' </summary>
    Private ReadOnly Property IInternalBook_BookName As String Implements IInternalBook.BookName
        Get
            ' The name is exposed only through the interface because the property is private.
            Return m_BookName
        End Get
    End Property

    Public ReadOnly Property BookDescription As String
        Get
            Return m_BookDescription
        End Get
    End Property

    Public ReadOnly Property Version As String
        Get
            Return m_Version
        End Get
    End Property

    Public ReadOnly Property FixedHeaderTable As Boolean
        Get
            Return m_FixedHeaderTable
        End Get
    End Property

#End Region

#Region "Contructors"

    Public Sub New()
        ' The cache file sits in the directory of the assembly whose code calls this constructor,
        ' so instances created from different assemblies may use different files.
        ProjetcsConfigurationFileName = String.Format("{0}\CentroRiesgosConfiguration.xml", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetCallingAssembly().Location))
        m_Risks_DAL = New CLS_Risks_DAL
    End Sub

#End Region

    ''' <summary>
    ''' Builds ten field descriptors in a fixed order: Key, Name, Description, RiskLevel,
    ''' ModuleName, Category, IdProcess, AlertRule, Url and Notify. Layout values come from the
    ''' collection's Count before each Add, so reordering the blocks moves fields on screen and
    ''' changes their tab order.
    ''' </summary>
    Public Function GetTemplateFieldStruct() As CLS_Template_Field_Collection
        Dim lo_CLS_Template = New CLS_Template_Field_Collection

        ''Key
        Dim lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Key"
            .SectionType = "E"c
            .isMandatory = True
            .FieldType = "CLAVE"
            .TabIndex = 0
            .FieldName = "Key"
            .Coord_X = 5
            ' Fields stack vertically 21 units apart from a top margin of 5. Key is added at Count
            ' 0 and gets Y 5; Description at Count 2 gets 5 + 42 = 47; Notify at Count 9 gets 194.
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''Name
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Name"
            .SectionType = "E"c
            .isMandatory = True
            .FieldType = "TEXTO"
            .Length = 300
            ' Apart from Key, which is fixed at 0, the tab index grows in steps of 4: Name gets 4,
            ' Description 8, and Notify 36.
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "Name"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''Description
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Description"
            .SectionType = "E"c
            .isMandatory = True
            .FieldType = "TEXTO"
            .Length = 500
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "Description"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''RiskLevel
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "RiskLevel"
            .SectionType = "E"c
            .isMandatory = True
            .FieldType = "NUMERO"
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "RiskLevel"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''ModuleName
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "ModuleName"
            .SectionType = "E"c
            ' isMandatory is not set here, unlike the neighbouring blocks, so this field keeps
            ' whatever default CLS_Template_Fields gives it.
            .FieldType = "TEXTO"
            .Length = 100
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "ModuleName"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        '' Category
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Category"
            .SectionType = "E"c
            .isMandatory = True
            .FieldType = "NUMERO"
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "Category"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''IdProcess
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "IdProcess"
            .SectionType = "E"c
            .isMandatory = False
            .FieldType = "NUMERO"
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "IdProcess"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''AlertRule
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "AlertRule"
            .SectionType = "E"c
            .isMandatory = False
            .FieldType = "TEXTO"
            .Length = 200
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "AlertRule"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''Url
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Url"
            .SectionType = "E"c
            .isMandatory = False
            .Length = 500
            .FieldType = "TEXTO"
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "Url"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        ''Notify
        lo_Template = New CLS_Template_Fields
        With lo_Template
            .Description = "Notify"
            .SectionType = "E"c
            ' Notify is the flag that CheckRisks and VerifyAlertRule test before evaluating a
            ' risk's alert rule.
            .FieldType = "SINO"
            .TabIndex = lo_CLS_Template.Count * 4
            .FieldName = "Notify"
            .Coord_X = 5
            .Coord_Y = 5 + (lo_CLS_Template.Count * 21)
            .Width = 112
        End With
        lo_CLS_Template.Add(lo_Template)

        'end fields

        Return lo_CLS_Template
    End Function

    Public Function GetEntityObject(ByVal Id As Integer) As CLS_Risks_Info
        Return m_Risks_DAL.GetEntityObject(Id)
    End Function

    Public Function GetEntityObjectByName(ByVal RiskName As String) As CLS_Risks_Info
        Return m_Risks_DAL.GetEntityObjectByName(RiskName)
    End Function

    Public Overloads Function GetId(ByVal Key As String) As Integer
        Return m_Risks_DAL.GetId(Key)
    End Function

    Public Function GetAllRisks() As DataTable
        Return m_Risks_DAL.GetAllRisks()
    End Function

    Public Function GetAllRisksByLevel(ByVal RiskLevel As CLS_Risks_Info.eRiskLevel) As DataTable
        Return m_Risks_DAL.GetAllRisksByLevel(RiskLevel)
    End Function

    ''' <summary>
    ''' True only when the DAL returns a positive id for the key; zero or negative ids count as
    ''' absent.
    ''' </summary>
    Public Function RiskExists(ByVal Key As String) As Boolean
        Return GetId(Key) > 0
    End Function

    ''' <summary>
    ''' Maps one row of GetAllRisks into an entity, which is how CheckRisks turns filtered rows back
    ''' into risks.
    ''' </summary>
    Public Function GetEntityHeader(ByVal row As DataRow) As CLS_Risks_Info
        Return m_Risks_DAL.GetEntityHeader(row)
    End Function

    ''' <summary>
    ''' An Id of 0 means insert, and the DAL's insert result is returned. Any other Id means update,
    ''' which returns that same Id when at least one row changed and 0 otherwise. Callers treat a
    ''' result of zero or less as a failed save.
    ''' </summary>
    Public Overloads Function Save(ByVal EntityObject As CLS_Risks_Info) As Integer
        Dim lo_Result As Integer

        Try
            If EntityObject IsNot Nothing Then

                With EntityObject
                    If .Id = 0 Then
                        ' Inserta el registro
                        lo_Result = m_Risks_DAL.Insert(EntityObject)
                    Else
                        ' Se actualiza el registro
                        Dim lo_Rows As Integer = m_Risks_DAL.Update(EntityObject)
                        lo_Result = If(lo_Rows > 0, .Id, 0)
                    End If
                End With
            Else
                ' This exception is caught by the handler below, so callers see it prefixed with
                ' "Save: ".
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            ' Every failure, including the DAL's, is rethrown as a new exception whose text starts
            ' with "Save: ".
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try

        Return lo_Result
    End Function

    ''' <summary>
    ''' Same insert-or-update rule as the overload above, but both DAL calls run on the caller's
    ''' transaction, so the caller decides whether to commit or roll back.
    ''' </summary>
    Public Overloads Function Save(ByVal EntityObject As CLS_Risks_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
        Dim lo_Result As Integer

        Try
            If EntityObject IsNot Nothing Then

                With EntityObject
                    If .Id = 0 Then
                        ' Inserta el registro
                        lo_Result = m_Risks_DAL.Insert(EntityObject, Transact)
                    Else
                        ' Se actualiza el registro
                        Dim lo_Rows As Integer = m_Risks_DAL.Update(EntityObject, Transact)
                        lo_Result = If(lo_Rows > 0, .Id, 0)
                    End If
                End With
            Else
                Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try

        Return lo_Result
    End Function

    ''' <summary>
    ''' Saves the risk and brings its permits in line with RiskInfo.Permits inside one transaction.
    ''' It saves the risk, deletes stored permits that are missing from the list, saves each listed
    ''' permit, and commits. If Permits is Nothing or empty, the stored permits are left unchanged.
    ''' </summary>
    Public Sub SaveRiskAndPermits(ByVal RiskInfo As CLS_Risks_Info)
        Dim Transact As CLS_SqlCommandWithTransaction = Nothing
        ' Kept so the caller's object can be restored if the transaction is rolled back; otherwise
        ' an insert that was undone would leave a new Id on the object.
        Dim OriginalId As Integer = RiskInfo.Id
        Try

            Transact = New CLS_SqlCommandWithTransaction(ConnectionString)
            ' Save returns the new key on insert, so the permits below can be tied to a risk that
            ' already exists in the transaction.
            RiskInfo.Id = Save(RiskInfo, Transact)

            If (RiskInfo.Id <= 0) Then
                Throw New Exception("Ocurrio un error al intentar guardar")
            End If

            If (RiskInfo.Permits IsNot Nothing AndAlso RiskInfo.Permits.Count > 0) Then
                Dim RisksPermitsBal = New CLS_RisksPermits_BAL()
                ' The current permits are read on the same transaction, so they include anything
                ' already written in this unit of work.
                Dim PermitsActuales As DataTable = RisksPermitsBal.GetPermits(RiskInfo.Key, Transact)

                For Each Permit As DataRow In PermitsActuales.Rows
                    ' NUM_DOC is parsed as an integer and compared with each permit's Id. A value
                    ' that is not numeric throws, and the whole operation rolls back.
                    Dim idmatrix As Integer = Integer.Parse(CStr(Permit("NUM_DOC")))
                    Dim ItemsBorrados = RiskInfo.Permits.Where(Function(x) x.Id = idmatrix).ToList()
                    ' A stored permit with no matching Id in the new list is deleted. For example,
                    ' stored permits 4 and 7 with a list holding only Id 7 delete 4.
                    If ItemsBorrados.Count <= 0 Then
                        RisksPermitsBal.Delete(CStr(idmatrix), Transact)
                    End If
                Next

                ' Every listed permit is then saved, whether it is new or already stored.
                For Each item In RiskInfo.Permits
                    RisksPermitsBal.Save(item, Transact)
                Next

            End If

            ' Nothing is persisted until this commit; any exception above skips it and reaches the
            ' rollback.
            Transact.CommitTransaction()

        Catch ex As Exception
            If (Transact IsNot Nothing) Then
                Transact.RollBackTransaction()
                Transact = Nothing
            End If
            ' Restores the Id captured before the save, so a retry of an insert again starts from
            ' the original Id.
            RiskInfo.Id = OriginalId

            Throw New Exception(String.Format("SaveRiskAndPermits: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Performs the same steps as SaveRiskAndPermits without a transaction. Each save commits on
    ''' its own and stored permits missing from the list are not deleted. If a permit save fails,
    ''' the risk and any earlier permits stay written, and RiskInfo.Id keeps the value returned by
    ''' Save.
    ''' </summary>
    Public Sub SaveRiskAndPermitsWithOutTransaction(ByVal RiskInfo As CLS_Risks_Info)
        Try
            RiskInfo.Id = Save(RiskInfo)

            If (RiskInfo.Id <= 0) Then
                Throw New Exception("Ocurrio un error al intentar guardar")
            End If

            If (RiskInfo.Permits IsNot Nothing AndAlso RiskInfo.Permits.Count > 0) Then
                Dim RisksPermitsBal = New CLS_RisksPermits_BAL()
                For Each item In RiskInfo.Permits
                    RisksPermitsBal.Save(item)
                Next

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("SaveRiskAndPermitsWithOutTransaction: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Deletes by key through the DAL; the returned Boolean comes straight from the DAL.
    ''' </summary>
    Public Function Delete(ByVal RiskKey As String) As Boolean
        Try
            Return m_Risks_DAL.Delete(RiskKey)
        Catch ex As Exception
            Throw New Exception(String.Format("Delete: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Runs on the caller's transaction and neither commits nor rolls back, which is what lets
    ''' DeleteTransaction wrap it.
    ''' </summary>
    Public Function Delete(ByVal Key As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Boolean
        Try
            Return m_Risks_DAL.Delete(Key, Transact)
        Catch ex As Exception
            Throw New Exception(String.Format("Delete: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Opens its own transaction for a single delete. It commits when the delete returns, whatever
    ''' the Boolean result, and rolls back only when an exception is thrown.
    ''' </summary>
    Public Function DeleteTransaction(ByVal Key As String) As Boolean
        Dim Transact As CLS_SqlCommandWithTransaction = Nothing
        Try
            Transact = New CLS_SqlCommandWithTransaction(ConnectionString)
            Dim result As Boolean = Delete(Key, Transact)
            Transact.CommitTransaction()
            Return result
        Catch ex As Exception
            If Transact IsNot Nothing Then
                Transact.RollBackTransaction()
            End If
            Throw New Exception(String.Format("DeleteTransaction: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Scans every project that the Chk_Net project list returns, using ProjectPath when it is
    ''' given and the default location otherwise. A failure in one project is swallowed so the next
    ''' project is still checked. The Finally block always writes the connection cache back, and
    ''' SaveToFile ignores it when it is still Nothing because the routine exited before loading it.
    ''' </summary>
    Public Sub CheckRisks(ByVal ProjectPath As String)
        Dim lo_Configuration As List(Of CLS_CetroRiesgosProject_Info) = Nothing
        Try
            ' Declared as Object, so DeserializeProjects below is resolved by late binding at run
            ' time.
            Dim lo_Projects As Object = If(String.IsNullOrWhiteSpace(ProjectPath), New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project(), New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project(ProjectPath))

            Dim Projects As List(Of CLS_ProjectInfo) = lo_Projects.DeserializeProjects
            If Projects Is Nothing OrElse Not Projects.Any Then
                Exit Sub
            End If

            ' Loading the cache creates an empty file first when none exists.
            lo_Configuration = GetConfiguration()
            If (lo_Configuration Is Nothing) Then
                lo_Configuration = New List(Of CLS_CetroRiesgosProject_Info)
            End If

            For Each lo_Project In Projects
                Try
                    ' Each project has its own database, and this connection string is handed to
                    ' every BAL created for the project below.
                    Dim ConnectionString = SqlHelper.BuildSQLConnectionString(lo_Project.EbookServer, lo_Project.EbookUser, lo_Project.EbookPassword, lo_Project.EbookDatabase)
                    ' The stamp is year-month-day with no zero padding, for example month 3 and
                    ' day 7 end in "-3-7". It is compared only for equality with the stored Fecha.
                    Dim CurrentDate As String = String.Format("{0}-{1}-{2}", Date.Today.Year, Date.Today.Month, Date.Today.Day)
                    ' The stored IdProyecto string is converted with CDbl before comparing. A
                    ' value that is not numeric throws, and the handler below skips that project.
                    Dim CurrentProjectConfig = lo_Configuration.Find(Function(x As CLS_CetroRiesgosProject_Info) CDbl(x.IdProyecto) = lo_Project.Id)
                    If CurrentProjectConfig Is Nothing Then
                        CurrentProjectConfig = New CLS_CetroRiesgosProject_Info() With {.IdProyecto = CStr(lo_Project.Id)}
                        lo_Configuration.Add(CurrentProjectConfig)
                    End If


                    ' The connection is tested only when the stored day differs from today. On the
                    ' same day the cached Conexion is reused, even if it is False, so a project
                    ' that failed earlier is skipped until the next day.
                    If String.IsNullOrWhiteSpace(CurrentProjectConfig.Fecha) OrElse CurrentProjectConfig.Fecha <> CurrentDate Then
                        CurrentProjectConfig.Fecha = CurrentDate
                        Try
                            CurrentProjectConfig.Conexion = SqlHelper.VerifyDatabaseConnection(ConnectionString, 2)
                        Catch
                            CurrentProjectConfig.Conexion = False
                        End Try
                    End If

                    If Not CurrentProjectConfig.Conexion Then
                        Functions.Log(String.Format("CheckRisksByLevel: {0}: Conexión SQL invalida.", lo_Project.ProjectName), EventLogEntryType.Error, 0)
                        Continue For
                    End If

                    ' A separate BAL is created so queries go to the project's database and not to
                    ' this instance's connection.
                    Dim RisksBal = New CLS_Risks_BAL() With {.ConnectionString = ConnectionString}
                    Dim tabla_riesgos As DataTable = Nothing
                    Try
                        tabla_riesgos = RisksBal.GetAllRisks()
                    Catch ex As Exception
                        Functions.Log(String.Format("CheckRisksByLevel: El proyecto {0} no cuneta con la estructura del centro de riesgos. {1}", lo_Project.ProjectName, ex.Message), EventLogEntryType.Error, 0)
                    End Try

                    ' A failed read has already been logged; a missing or empty risk table ends
                    ' this project's scan.
                    If tabla_riesgos Is Nothing OrElse Not tabla_riesgos.Rows.Count > 0 Then
                        Continue For
                    End If

                    Dim SatelliteBal = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL() With {.ConnectionString = ConnectionString}
                    Dim ProgramsInstalled = SatelliteBal.GetAllSatellites()
                    ' With no installed programs, the module-less risks at the end of the loop are
                    ' also skipped for this project.
                    If ProgramsInstalled Is Nothing OrElse Not ProgramsInstalled.Any Then
                        Continue For
                    End If

                    ' These helpers are shared by every VerifyAlertRule call for this project.
                    Dim RisksNotificationBal = New CLS_RisksNotifications_BAL() With {.ConnectionString = ConnectionString}
                    Dim procedureDbBAl = New InternalBooks.CLS_ProceduresDbBAL() With {.ConnectionString = ConnectionString}
                    Dim ProgramParametersBAL = New InternalBooks.CLS_ProgramParametersBAL() With {.ConnectionString = ConnectionString}
                    Dim RisksCategoryBAL = New CLS_RisksCategory_BAL() With {.ConnectionString = ConnectionString}
                    Dim filas As DataRow() = Nothing
                    For Each Program In ProgramsInstalled
                        Try
                            ' The license check runs only for programs that have a serial key; the
                            ' expiration date below applies to all programs.
                            If Not String.IsNullOrWhiteSpace(Program.SerialKey) Then
                                Dim Licence = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseVerification()
                                If Not Licence.VerifyProductLicense(Program) Then
                                    Functions.Log(String.Format("CheckRisksByLevel: {0}: La licencia del producto {1} a expirado.", lo_Project.ProjectName, Program.ProgramCode), EventLogEntryType.Error, 0)
                                    Continue For
                                End If
                            End If

                            ' A program is skipped from its expiration day onward, because the
                            ' comparison uses greater-or-equal against today's date.
                            If Date.Now.Date >= Program.ExpirationDate Then
                                Functions.Log(String.Format("CheckRisksByLevel: {0}: El producto {1} a expirado .", lo_Project.ProjectName, Program.ProgramCode), EventLogEntryType.Error, 0)
                                Continue For
                            End If

                            ' Single quotes are doubled, as DataTable.Select filter syntax
                            ' requires, and the trimmed program code must equal ModuleName
                            ' exactly.
                            filas = tabla_riesgos.Select(String.Format("ModuleName = '{0}'", Program.ProgramCode.Trim().Replace("'", "''")))
                            If filas Is Nothing OrElse Not filas.Count > 0 Then
                                Continue For
                            End If

                            ' Risks are evaluated from the highest RiskLevel value to the lowest.
                            filas = filas.OrderByDescending(Function(x) x("RiskLevel")).ToArray()

                            For Each row As DataRow In filas
                                Dim RiskInfo = RisksBal.GetEntityHeader(row)
                                ' Rows that map to no saved risk, or whose Notify flag is off,
                                ' raise no alert.
                                If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify Then
                                    Continue For
                                End If

                                VerifyAlertRule(RiskInfo, RisksBal, RisksNotificationBal, procedureDbBAl, ProgramParametersBAL, RisksCategoryBAL, ConnectionString)
                            Next

                        Catch
                        End Try
                    Next

                    ' Risks with a null or empty ModuleName belong to no program, so they are
                    ' checked once per project after all programs, whatever the program results
                    ' were.
                    filas = tabla_riesgos.Select("isnull(ModuleName,'') = ''")
                    If filas IsNot Nothing AndAlso filas.Count > 0 Then
                        filas = filas.OrderByDescending(Function(x) x("RiskLevel")).ToArray()

                        For Each row2 As DataRow In filas
                            Dim RiskInfo = RisksBal.GetEntityHeader(row2)
                            If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify Then
                                Continue For
                            End If

                            VerifyAlertRule(RiskInfo, RisksBal, RisksNotificationBal, procedureDbBAl, ProgramParametersBAL, RisksCategoryBAL, ConnectionString)
                        Next
                    End If
                Catch
                End Try
            Next


        Catch ex As Exception
            Functions.Log(String.Format("CheckRisksByLevel: {0}", ex.Message), EventLogEntryType.Error, 0)
        Finally
            SaveToFile(lo_Configuration)
        End Try
    End Sub

    ''' <summary>
    ''' Single-project version of the scan that logs to a file instead of the event log. The
    ''' connection comes from ConnectionProyect only when IsProcessWeb is True. It has no daily
    ''' connection cache, and it stops at once when the risk table cannot be read.
    ''' </summary>
    Public Sub CheckRisks(ByVal IsProcessWeb As Boolean, ByVal idproyect As Integer, ByVal ConnectionProyect As String)

        Try
            Dim ConnectionString = ""
            If IsProcessWeb Then
                ConnectionString = ConnectionProyect
            End If

            ' The connection is handed to a new BAL, as in the multi-project scan, so this
            ' instance's own connection is not used.
            Dim RisksBal = New CLS_Risks_BAL() With {.ConnectionString = ConnectionString}
            Dim tabla_riesgos As DataTable = Nothing
            Try
                tabla_riesgos = RisksBal.GetAllRisks()
            Catch ex As Exception
                CLS_EventLog.AppendToLogFile(String.Format("GetAllRisks: El idproyecto:{0} no cuenta con la estructura del centro de riesgos. {1}", idproyect, ex.Message))
                Exit Sub
            End Try

            Dim SatelliteBal = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL() With {.ConnectionString = ConnectionString}
            Dim ProgramsInstalled = SatelliteBal.GetAllSatellites()
            If ProgramsInstalled Is Nothing OrElse Not ProgramsInstalled.Any Then
                Exit Sub
            End If

            Dim RisksNotificationBal = New CLS_RisksNotifications_BAL() With {.ConnectionString = ConnectionString}
            Dim procedureDbBAl = New InternalBooks.CLS_ProceduresDbBAL() With {.ConnectionString = ConnectionString}
            Dim ProgramParametersBAL = New InternalBooks.CLS_ProgramParametersBAL() With {.ConnectionString = ConnectionString}
            Dim RisksCategoryBAL = New CLS_RisksCategory_BAL() With {.ConnectionString = ConnectionString}
            Dim filas As DataRow() = Nothing
            ' The per-program steps match the multi-project scan: license, expiration, matching
            ' ModuleName, then descending RiskLevel. Failures for one program are swallowed.
            For Each Program In ProgramsInstalled
                Try
                    If Not String.IsNullOrWhiteSpace(Program.SerialKey) Then
                        Dim Licence = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_LicenseVerification()
                        If Not Licence.VerifyProductLicense(Program) Then
                            CLS_EventLog.AppendToLogFile(String.Format("Checklicense: La licencia del producto {0} a expirado.", Program.ProgramCode))

                            Continue For
                        End If
                    End If

                    If Date.Now.Date >= Program.ExpirationDate Then
                        CLS_EventLog.AppendToLogFile(String.Format(" El producto {0} a expirado .", Program.ProgramCode))

                        Continue For
                    End If

                    filas = tabla_riesgos.Select(String.Format("ModuleName = '{0}'", Program.ProgramCode.Trim().Replace("'", "''")))
                    If filas Is Nothing OrElse Not filas.Count > 0 Then
                        Continue For
                    End If

                    filas = filas.OrderByDescending(Function(x) x("RiskLevel")).ToArray()

                    For Each row As DataRow In filas
                        Dim RiskInfo = RisksBal.GetEntityHeader(row)
                        If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify Then
                            Continue For
                        End If

                        VerifyAlertRule(RiskInfo, RisksBal, RisksNotificationBal, procedureDbBAl, ProgramParametersBAL, RisksCategoryBAL, ConnectionString)
                    Next

                Catch
                End Try
            Next

            ' Module-less risks are evaluated after the program loop, as in the other overload.
            filas = tabla_riesgos.Select("isnull(ModuleName,'') = ''")
            If filas IsNot Nothing AndAlso filas.Count > 0 Then
                filas = filas.OrderByDescending(Function(x) x("RiskLevel")).ToArray()

                For Each row2 As DataRow In filas
                    Dim RiskInfo = RisksBal.GetEntityHeader(row2)
                    If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify Then
                        Continue For
                    End If

                    VerifyAlertRule(RiskInfo, RisksBal, RisksNotificationBal, procedureDbBAl, ProgramParametersBAL, RisksCategoryBAL, ConnectionString)
                Next
            End If
        Catch ex As Exception
            CLS_EventLog.AppendToLogFile(String.Format("CheckRisks:{0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Decides whether a risk's alert fires and keeps its notification in line with the result.
    ''' AlertRule selects a procedure, whose program parameters supply default values. The stored
    ''' procedure "usp_" plus that procedure's Name is run, and any returned row counts as a
    ''' trigger. Errors are logged, never thrown, so one risk cannot stop the scan.
    ''' </summary>
    Private Sub VerifyAlertRule(ByVal RiskInfo As CLS_Risks_Info, RisksBal As CLS_Risks_BAL, RiskNotificationBal As CLS_RisksNotifications_BAL, procedureDbBAl As CLS_ProceduresDbBAL, ProgramParametersBAL As CLS_ProgramParametersBAL, RisksCategoryBAL As CLS_RisksCategory_BAL, ConnectionString As String)
        Try

            ' Rechecks the caller's filter and also requires a positive AlertRule, since that
            ' value is the procedure to look up.
            If RiskInfo.Id > 0 AndAlso RiskInfo.Notify AndAlso RiskInfo.AlertRule > 0 Then

                Dim AlertTrigger As Boolean = False
                Try
                    Dim lo_Procedure = procedureDbBAl.GetEntityObjects(RiskInfo.AlertRule)
                    Dim ProgramParametersList As List(Of CLS_ProgramParametersInfo) = Nothing

                    If lo_Procedure IsNot Nothing Then
                        ProgramParametersList = ProgramParametersBAL.GetEntityObjectsList(lo_Procedure.Id)
                    End If

                    ' Each parameter name maps to its default value. A repeated name makes
                    ' Hashtable.Add throw, which counts as no trigger.
                    Dim params As New Hashtable
                    If ProgramParametersList IsNot Nothing AndAlso ProgramParametersList.Count > 0 Then
                        For Each parameter In ProgramParametersList
                            params.Add(parameter.Name, parameter.DefaultValue)
                        Next
                    End If

                    ' If no procedure was found, reading its Name throws here, and the handler
                    ' below also treats that as no trigger.
                    Dim resultset = SqlHelper.GetTableFromStoredProcedure(String.Format("usp_{0}", lo_Procedure.Name), params, ConnectionString, 0)
                    ' An empty or missing result set means the risk condition is not present.
                    AlertTrigger = (resultset IsNot Nothing AndAlso resultset.Rows.Count > 0)
                Catch
                    AlertTrigger = False
                End Try

                ' A positive id means the risk already has a notification. Four cases follow: an
                ' open notification with no trigger is resolved, a trigger with no notification
                ' creates one, and the other two cases change nothing.
                Dim notificationId = RiskNotificationBal.GetId(RiskInfo.Key)
                If notificationId > 0 AndAlso Not AlertTrigger Then
                    RiskNotificationBal.MarkAsResolved(notificationId, RiskInfo.Key)
                ElseIf AlertTrigger AndAlso notificationId <= 0 Then
                    ' The category is read only to copy its name into the notification.
                    Dim lo_Category = RisksCategoryBAL.GetEntityObject(RiskInfo.Category)
                    Dim lo_Notification = New CLS_RisksNotifications_Info()
                    With lo_Notification
                        .RiskKey = RiskInfo.Key
                        .Name = RiskInfo.Name
                        .Description = RiskInfo.Description
                        ' The level is stored as the enum's description text, not as its number.
                        .RiskLevel = Funciones.GetEnumDescription(RiskInfo.RiskLevel)
                        .ModuleName = RiskInfo.ModuleName
                        .Category = lo_Category.Name
                        .Solved = False
                    End With
                    ' Solved is False, so the next run can find it through GetId and resolve it
                    ' once the procedure returns no rows.
                    RiskNotificationBal.Save(lo_Notification)
                End If
            End If
        Catch ex As Exception
            Functions.Log(String.Format("VerifyAlertRule: {0}", ex.Message), EventLogEntryType.Error, 0)
        End Try

    End Sub

    ''' <summary>
    ''' One record of the XML cache per project. IdProyecto holds the project id as text, Fecha
    ''' holds the day stamp of the last connection test, and Conexion holds that test's result.
    ''' </summary>
    Public Class CLS_CetroRiesgosProject_Info
        Public Property IdProyecto As String
        Public Property Fecha As String
        Public Property Conexion As Boolean
    End Class

    ''' <summary>
    ''' Ensures the file exists by writing an empty list, then always reads it back from disk.
    ''' </summary>
    Public Function GetConfiguration() As List(Of CLS_CetroRiesgosProject_Info)
        If Not System.IO.File.Exists(ProjetcsConfigurationFileName) Then
            SaveToFile(New List(Of CLS_CetroRiesgosProject_Info))
        End If

        Return Deserialize()
    End Function

    ''' <summary>
    ''' Overwrites the cache file with the whole list. Errors are rethrown with the original
    ''' exception kept as the inner exception.
    ''' </summary>
    Private Sub Serialize(ProjectsConfig As List(Of CLS_CetroRiesgosProject_Info))
        Try
            Using writer As New System.IO.StreamWriter(ProjetcsConfigurationFileName)
                Dim x As Object = New XmlSerializer(GetType(List(Of CLS_CetroRiesgosProject_Info)))
                x.Serialize(writer, ProjectsConfig)
            End Using

        Catch ex As Exception
            Throw New Exception(String.Format("Serialize: {0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' The file must contain an XML list of CLS_CetroRiesgosProject_Info; an unreadable or
    ''' malformed file throws "Deserialize: ..." to the caller.
    ''' </summary>
    Private Function Deserialize() As List(Of CLS_CetroRiesgosProject_Info)
        Try
            Dim serializer As Object = New XmlSerializer(GetType(List(Of CLS_CetroRiesgosProject_Info)))
            Using reader = New System.IO.StreamReader(ProjetcsConfigurationFileName)
                Return CType(serializer.Deserialize(reader), List(Of CLS_CetroRiesgosProject_Info))
            End Using

        Catch ex As Exception
            Throw New Exception(String.Format("Deserialize: {0}", ex.Message), ex)
        End Try
    End Function

    Public Sub SaveToFile(ByVal ProjectsConfig As List(Of CLS_CetroRiesgosProject_Info))
        ' A Nothing list leaves the existing file untouched, which is what CheckRisks relies on
        ' when it ends before loading the configuration.
        If ProjectsConfig Is Nothing Then Exit Sub
        Serialize(ProjectsConfig)
    End Sub

End Class
End Namespace
