' Defines the business object for the risk book: the layout of the book's template fields, saving
' and deleting risks and their permits, and a scheduled risk check that runs across projects.
' Storage calls go through one CLS_Risks_DAL instance, whose connection string this class exposes
' and passes through. CheckRisks walks each project's satellites and raises or closes risk
' notifications through VerifyAlertRule. Each project's daily connection result is kept in an XML
' file next to the assembly. Transactional overloads take a CLS_SqlCommandWithTransaction so that
' several writes commit or roll back together.
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.DataLayer.InternalBooks

Namespace eBOOK.BusinessLayer.InternalBooks
    Public Class CLS_Risks_BAL
        Inherits CoreFoundation.eBook.BusinessLayer.CLS_InternalBook
        Implements IInternalBook
        ''' <summary>
        ''' The four constants below are exposed only through the IInternalBook properties. BookName
        ''' is implemented privately, so callers reach it only through the interface.
        ''' </summary>
        Private Const m_BookName As String = "Risks"
        Private Const m_BookDescription As String = "Centro de riesgos"
        Private Const m_Version As String = "1.0.0.0"
        Private Const m_FixedHeaderTable As Boolean = True
        ''' <summary>
        ''' Created in the constructor and used by every data call. ConnectionString reads and
        ''' writes straight through to it, so setting ConnectionString in an object initializer
        ''' works because New has already run.
        ''' </summary>
        Protected m_Risks_DAL As CLS_Risks_DAL

        ''' <summary>
        ''' Holds no value of its own. The value lives on the data layer object, and each
        ''' CLS_Risks_BAL instance targets only the database its own DAL points at.
        ''' </summary>
        Public Property ConnectionString As String
            Get
                Return m_Risks_DAL.ConnectionString
            End Get
            Set(value As String)
                m_Risks_DAL.ConnectionString = value
            End Set
        End Property

        Private ReadOnly Property BookName As String Implements IInternalBook.BookName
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

        Public ReadOnly Property FixedHeaderTable As Boolean Implements IInternalBook.FixedHeaderTable
            Get
                Return m_FixedHeaderTable
            End Get
        End Property

        Public Sub New()
            m_Risks_DAL = New CLS_Risks_DAL
        End Sub

        ''' <summary>
        ''' Builds the ten fields of the entry form in display order. Each field's position comes
        ''' from how many fields are already in the collection, so inserting or reordering a block
        ''' shifts every field after it.
        ''' </summary>
        Public Function GetTemplateFieldStruct() As CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection Implements IInternalBook.GetTemplateFieldStruct
            Dim fields As New CoreFoundation.eBook.BusinessLayer.CLS_Template_Field_Collection
            Dim fld As CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Key"
            fld.SectionType = "E"c
            fld.isMandatory = True
            fld.FieldType = "CLAVE"
            ' Key is set to 0 directly, which is the same value the count*4 rule gives for the
            ' first field.
            fld.TabIndex = 0
            fld.FieldName = "Key"
            fld.Coord_X = 5
            ' Fields stack vertically 21 units apart starting at 5: Key at 5, Name at 26,
            ' Description at 47, down to Notify, the tenth field, at 9*21+5=194.
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Name"
            fld.SectionType = "E"c
            fld.isMandatory = True
            fld.FieldType = "TEXTO"
            fld.Length = 100
            ' Tab order steps by 4 per field. Name gets 4 and Description 8, and Notify ends at
            ' 36.
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "Name"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Description"
            fld.SectionType = "E"c
            fld.isMandatory = True
            fld.FieldType = "TEXTO"
            fld.Length = 500
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "Description"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "RiskLevel"
            fld.SectionType = "E"c
            fld.isMandatory = True
            fld.FieldType = "NUMERO"
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "RiskLevel"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            ' ModuleName sets no isMandatory value, so it keeps whatever default
            ' CLS_Template_Fields has. CheckRisks treats an empty ModuleName as a risk that
            ' belongs to no satellite.
            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "ModuleName"
            fld.SectionType = "E"c
            fld.FieldType = "TEXTO"
            fld.Length = 100
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "ModuleName"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Category"
            fld.SectionType = "E"c
            fld.isMandatory = True
            fld.FieldType = "NUMERO"
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "Category"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "IdProcess"
            fld.SectionType = "E"c
            fld.isMandatory = False
            fld.FieldType = "NUMERO"
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "IdProcess"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "AlertRule"
            fld.SectionType = "E"c
            fld.isMandatory = False
            fld.FieldType = "TEXTO"
            fld.Length = 200
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "AlertRule"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Url"
            fld.SectionType = "E"c
            fld.isMandatory = False
            fld.Length = 500
            fld.FieldType = "TEXTO"
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "Url"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            ' Notify is a yes/no field, and CheckRisks only evaluates risks where it is true. It
            ' also leaves isMandatory at its default.
            fld = New CoreFoundation.eBook.BusinessLayer.CLS_Template_Fields
            fld.Description = "Notify"
            fld.SectionType = "E"c
            fld.FieldType = "SINO"
            fld.TabIndex = fields.Count * 4
            fld.FieldName = "Notify"
            fld.Coord_X = 5
            fld.Coord_Y = (fields.Count * 21) + 5
            fld.Width = 112
            fields.Add(fld)

            Return fields
        End Function

        Public Function GetEntityObject(ByVal Id As Integer) As EntityObjects.InternalBooks.CLS_Risks_Info
            Return m_Risks_DAL.GetEntityObject(Id)
        End Function
        Public Function GetId(ByVal Key As String) As Integer
            Return m_Risks_DAL.GetId(Key)
        End Function

        Public Function GetAllRisks() As DataTable
            Return m_Risks_DAL.GetAllRisks()
        End Function

        Public Function GetAllRisksByLevel(ByVal RiskLevel As CLS_Risks_Info.eRiskLevel) As DataTable
            Return m_Risks_DAL.GetAllRisksByLevel(RiskLevel)
        End Function

        ''' <summary>
        ''' A key counts as existing only when the data layer returns an Id greater than zero. Zero
        ''' or a negative Id means it does not exist.
        ''' </summary>
        Public Function RiskExists(ByVal Key As String) As Boolean
            Return GetId(Key) > 0
        End Function

        Public Function GetEntityHeader(ByVal row As DataRow) As EntityObjects.InternalBooks.CLS_Risks_Info
            Return m_Risks_DAL.GetEntityHeader(row)
        End Function

        ''' <summary>
        ''' An Id of exactly 0 means a new record, and the value Insert returns is passed back. Any
        ''' other Id, including a negative one, goes to Update, and the entity's own Id is returned
        ''' when at least one row changed, otherwise 0. Every failure, including a null entity, is
        ''' rethrown with a "Save:" prefix.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CLS_Risks_Info) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        If .Id = 0 Then
                            Return m_Risks_DAL.Insert(EntityObject)
                        Else
                            Return If(m_Risks_DAL.Update(EntityObject) > 0, .Id, 0)
                        End If
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Same rules as the other Save overload, but the insert or update runs on the caller's
        ''' transaction, which this method neither commits nor rolls back.
        ''' </summary>
        Public Function Save(ByVal EntityObject As CLS_Risks_Info, ByVal Transact As CLS_SqlCommandWithTransaction) As Integer
            Try
                If EntityObject IsNot Nothing Then
                    With EntityObject
                        If .Id = 0 Then
                            Return m_Risks_DAL.Insert(EntityObject, Transact)
                        Else
                            Return If(m_Risks_DAL.Update(EntityObject, Transact) > 0, .Id, 0)
                        End If
                    End With
                Else
                    Throw New Exception("No recibí el parámetro correcto para guardar los datos.")
                End If

            Catch ex As Exception
                Throw New Exception(String.Format("Save: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Saves the risk and brings its stored permits in line with RiskInfo.Permits, all in one
        ''' transaction.
        ''' </summary>
        Public Sub SaveRiskAndPermits(ByVal RiskInfo As CLS_Risks_Info)
            Dim Transact As CLS_SqlCommandWithTransaction = Nothing
            ' Captured before the transaction so the caller's entity can be put back as it was if
            ' any step fails.
            Dim OriginalId As Integer = RiskInfo.Id
            Try
                Transact = New CLS_SqlCommandWithTransaction(ConnectionString)

                ' The returned value replaces the caller's Id. On rollback the entity's Id is
                ' restored to its value before the save.
                RiskInfo.Id = Save(RiskInfo, Transact)
                ' A result of 0 from Save (an update that touched no rows) is turned into an
                ' exception here, so the rollback path runs.
                If RiskInfo.Id <= 0 Then
                    Throw New Exception("Ocurrio un error al intentar guardar")
                End If

                ' When Permits is Nothing or empty, the stored permits are neither deleted nor
                ' saved, and only the risk itself is written.
                If RiskInfo.Permits IsNot Nothing AndAlso RiskInfo.Permits.Count > 0 Then
                    Dim RisksPermitsBal As New CLS_RisksPermits_BAL
                    Dim tblRisk As DataTable = RisksPermitsBal.GetPermits(RiskInfo.Key, Transact)

                    ' Deletes stored permits whose NUM_DOC matches no Id in the incoming list. For
                    ' example, if the stored NUM_DOC values are 3, 5 and 8 and the incoming Ids
                    ' are 3, 8 and 0, only 5 is deleted. The three incoming permits are then
                    ' saved, and the 0 presumably becomes an insert.
                    For Each rk As DataRow In tblRisk.Rows
                        Dim NumDoc As Integer = Integer.Parse(rk("NUM_DOC"))
                        If RiskInfo.Permits.Where(Function(x) x.Id = NumDoc).ToList().Count <= 0 Then
                            RisksPermitsBal.Delete(NumDoc, Transact)
                        End If
                    Next

                    ' Saving happens after the deletes and on the same transaction, so the
                    ' stale-permit query above does not see the rows written here.
                    For Each RisksPermitInfo As CLS_RisksPermits_Info In RiskInfo.Permits
                        RisksPermitsBal.Save(RisksPermitInfo, Transact)
                    Next
                End If

                ' Nothing is persisted until this commit. Any exception before it reaches the
                ' rollback below.
                Transact.CommitTransaction()

            Catch ex As Exception
                If Transact IsNot Nothing Then
                    Transact.RollBackTransaction()
                End If
                ' Restores the pre-save Id, because Save may already have set a new Id from an
                ' insert that the rollback has now undone.
                RiskInfo.Id = OriginalId
                Throw New Exception($"SaveRiskAndPermits: {ex.Message}")
            End Try
        End Sub

        ''' <summary>
        ''' Runs the same steps without a transaction: each write commits on its own, stored permits
        ''' missing from the list are not deleted, and RiskInfo.Id keeps whatever Save returned even
        ''' if a later permit save throws.
        ''' </summary>
        Public Sub SaveRiskAndPermitsWithOutTransaction(ByVal RiskInfo As CLS_Risks_Info)
            Try
                RiskInfo.Id = Save(RiskInfo)
                If RiskInfo.Id <= 0 Then
                    Throw New Exception("Ocurrio un error al intentar guardar")
                End If

                If RiskInfo.Permits IsNot Nothing AndAlso RiskInfo.Permits.Count > 0 Then
                    Dim RisksPermitsBal As New CLS_RisksPermits_BAL
                    For Each RisksPermitInfo As CLS_RisksPermits_Info In RiskInfo.Permits
                        RisksPermitsBal.Save(RisksPermitInfo)
                    Next
                End If

            Catch ex As Exception
                Throw New Exception($"SaveRiskAndPermitsWithOutTransaction: {ex.Message}")
            End Try
        End Sub

        Public Function Delete(ByVal RiskKey As String) As Boolean
            Try
                Return m_Risks_DAL.Delete(RiskKey)
            Catch ex As Exception
                Throw New Exception($"Delete: {ex.Message}")
            End Try
        End Function

        Public Function Delete(ByVal Key As String, ByVal Transact As CLS_SqlCommandWithTransaction) As Boolean
            Try
                Return m_Risks_DAL.Delete(Key, Transact)
            Catch ex As Exception
                Throw New Exception($"Delete: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' Wraps the transactional Delete in a transaction of its own. The result is returned only
        ''' after the commit, and any error rolls back and is rethrown with a "DeleteTransaction:"
        ''' prefix.
        ''' </summary>
        Public Function DeleteTransaction(ByVal Key As String) As Boolean
            Dim Transact As CLS_SqlCommandWithTransaction = Nothing
            Try
                Transact = New CLS_SqlCommandWithTransaction(ConnectionString)
                Dim Res As Boolean = Delete(Key, Transact)
                Transact.CommitTransaction()

                Return Res

            Catch ex As Exception
                If Transact IsNot Nothing Then
                    Transact.RollBackTransaction()
                End If
                Throw New Exception($"DeleteTransaction: {ex.Message}")
            End Try
        End Function

        ''' <summary>
        ''' One entry of the XML configuration file for each project: the project Id, the day its
        ''' SQL connection was last tested, and whether that test succeeded. XmlSerializer needs the
        ''' public parameterless constructor and the read/write properties.
        ''' </summary>
        Public Class CLS_CetroRiesgosProject_Info


            Public Sub New()

            End Sub

            Private _IdProyecto As String
            Property IdProyecto As String
                Get
                    Return _IdProyecto
                End Get
                Set(value As String)
                    _IdProyecto = value
                End Set
            End Property

            Private _Fecha As String
            Property Fecha As String
                Get
                    Return _Fecha
                End Get
                Set(value As String)
                    _Fecha = value
                End Set
            End Property

            Private _Conexion As Boolean
            Property Conexion As Boolean
                Get
                    Return _Conexion
                End Get
                Set(value As Boolean)
                    _Conexion = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Goes through every deserialized project: it checks the cached connection, loads the
        ''' risks, and evaluates the alert rule of each notifiable risk. Risks tied to a licensed,
        ''' unexpired satellite's module are checked first, then risks that have no module. An error
        ''' in one project or satellite is swallowed so the loop goes on to the next.
        ''' </summary>
        Public Sub CheckRisks()
            Dim ProjectConfig As List(Of CLS_CetroRiesgosProject_Info) = Nothing

            Try
                Dim ProjectBAL As New Chk_Net.BusinessLayer.CLS_Project
                Dim Projects As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo) = ProjectBAL.DeserializeProjects()
                ' This exit happens before the configuration is loaded, so ProjectConfig is still
                ' Nothing and the Finally block writes nothing.
                If Projects Is Nothing OrElse Not Projects.Any Then Exit Sub

                ProjectConfig = GetConfiguration()
                If ProjectConfig Is Nothing Then
                    ProjectConfig = New List(Of CLS_CetroRiesgosProject_Info)
                End If

                For Each Project As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In Projects
                    Try
                        ' A connection string is built for each project from that project's eBook
                        ' settings. Every object created below in this iteration uses it, not this
                        ' instance's ConnectionString.
                        Dim ConnectionString As String = SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase)
                        ' The day is written as year-month-day without zero padding. It only needs
                        ' to match the same expression on a later run, because it is compared with
                        ' the stored Fecha as a plain string.
                        Dim today As String = $"{DateTime.Today.Year}-{DateTime.Today.Month}-{DateTime.Today.Day}"

                        Dim ProjConfig As CLS_CetroRiesgosProject_Info = ProjectConfig.Find(Function(x) x.IdProyecto = Project.Id)
                        If ProjConfig Is Nothing Then
                            ProjConfig = New CLS_CetroRiesgosProject_Info With {.IdProyecto = Project.Id}
                            ProjectConfig.Add(ProjConfig)
                        End If

                        ' The connection is tested at most once per project per day. A failed test
                        ' is stored as Conexion=False with today's Fecha, so the project is
                        ' skipped on every later run that day without retrying.
                        If String.IsNullOrWhiteSpace(ProjConfig.Fecha) OrElse ProjConfig.Fecha <> today Then
                            ProjConfig.Fecha = today
                            Try
                                ProjConfig.Conexion = SqlHelper.VerifyDatabaseConnection(ConnectionString, 2)
                            Catch
                                ProjConfig.Conexion = False
                            End Try
                        End If

                        If Not ProjConfig.Conexion Then
                            CoreFoundation.eBook.BusinessLayer.Functions.Log($"CheckRisksByLevel: {Project.ProjectName}: Conexión SQL invalida.", EventLogEntryType.Error, 0)
                            Continue For
                        End If

                        Dim Risks_BAL As New CLS_Risks_BAL With {.ConnectionString = ConnectionString}
                        Dim dtRisks As DataTable = Nothing
                        ' An exception here means the project's database lacks the risk structure.
                        ' It is logged, dtRisks stays Nothing, and the project is skipped by the
                        ' check below.
                        Try
                            dtRisks = Risks_BAL.GetAllRisks()
                        Catch ex As Exception
                            CoreFoundation.eBook.BusinessLayer.Functions.Log($"CheckRisksByLevel: El proyecto {Project.ProjectName} no cuneta con la estructura del centro de riesgos. {ex.Message}", EventLogEntryType.Error, 0)
                        End Try

                        If dtRisks Is Nothing OrElse dtRisks.Rows.Count <= 0 Then
                            Continue For
                        End If

                        ' A project with no satellites is skipped entirely, including the risks
                        ' that have no module.
                        Dim Satellites As List(Of CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo) = (New Chk_Net.BusinessLayer.CLS_SatelliteBAL With {.ConnectionString = ConnectionString}).GetAllSatellites()
                        If Satellites Is Nothing OrElse Not Satellites.Any Then
                            Continue For
                        End If

                        ' These helpers are created once per project and shared by every
                        ' VerifyAlertRule call for that project's database.
                        Dim RiskNotificationsBAL As New CLS_RisksNotifications_BAL With {.ConnectionString = ConnectionString}
                        Dim ProcedureDbBAl As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL With {.ConnectionString = ConnectionString}
                        Dim ProgramParametersBAL As New CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL With {.ConnectionString = ConnectionString}
                        Dim RisksCategoryBAL As New CLS_RisksCategory_BAL With {.ConnectionString = ConnectionString}

                        Dim RisksRow As DataRow() = Nothing

                        For Each Satellite As CoreFoundation.CHK_NET.EntityObjects.CLS_SatelliteInfo In Satellites
                            Try
                                ' The license is verified only when a serial key is present. The
                                ' expiration date below is checked for every satellite.
                                If Not String.IsNullOrWhiteSpace(Satellite.SerialKey) Then
                                    Dim LicVerification As New Chk_Net.BusinessLayer.CLS_LicenseVerification()
                                    Dim valid As Boolean = LicVerification.VerifyProductLicense(Satellite)
                                    If Not valid Then
                                        CoreFoundation.eBook.BusinessLayer.Functions.Log($"CheckRisksByLevel: {Project.ProjectName}: La licencia del producto {Satellite.ProgramCode} a expirado.", EventLogEntryType.Error, 0)
                                        Continue For
                                    End If
                                End If

                                ' The satellite counts as expired on its ExpirationDate itself,
                                ' not only after it.
                                If DateTime.Now.Date >= Satellite.ExpirationDate Then
                                    CoreFoundation.eBook.BusinessLayer.Functions.Log($"CheckRisksByLevel: {Project.ProjectName}: El producto {Satellite.ProgramCode} a expirado .", EventLogEntryType.Error, 0)
                                    Continue For
                                End If

                                ' Single quotes in the program code are doubled so they work in
                                ' the DataTable.Select filter syntax. The code is trimmed, but the
                                ' ModuleName column is compared as stored.
                                RisksRow = dtRisks.Select($"ModuleName = '{Satellite.ProgramCode.Trim().Replace("'", "''")}'")
                                If RisksRow Is Nothing OrElse RisksRow.Count <= 0 Then Continue For

                                ' Highest RiskLevel first, so the most severe risks are evaluated
                                ' and notified first.
                                RisksRow = RisksRow.OrderByDescending(Function(x) x("RiskLevel")).ToArray()
                                For Each xRow As DataRow In RisksRow
                                    Dim itm As CLS_Risks_Info = Risks_BAL.GetEntityHeader(xRow)
                                    If itm.Id > 0 AndAlso itm.Notify Then
                                        VerifyAlertRule(itm, Risks_BAL, RiskNotificationsBAL, ProcedureDbBAl, ProgramParametersBAL, RisksCategoryBAL)
                                    End If
                                Next
                            Catch
                            End Try
                        Next

                        ' Risks with a null or empty ModuleName are evaluated once per project,
                        ' after all satellites, whether or not any satellite passed its checks.
                        RisksRow = dtRisks.Select($"isnull(ModuleName,'') = ''")
                        If RisksRow IsNot Nothing AndAlso RisksRow.Count > 0 Then
                            RisksRow = RisksRow.OrderByDescending(Function(x) x("RiskLevel")).ToArray()
                            For Each xRow As DataRow In RisksRow
                                Dim itm As CLS_Risks_Info = Risks_BAL.GetEntityHeader(xRow)
                                If itm.Id > 0 AndAlso itm.Notify Then
                                    VerifyAlertRule(itm, Risks_BAL, RiskNotificationsBAL, ProcedureDbBAl, ProgramParametersBAL, RisksCategoryBAL)
                                End If
                            Next
                        End If
                    Catch
                    End Try
                Next
            Catch ex As Exception
                CoreFoundation.eBook.BusinessLayer.Functions.Log($"CheckRisksByLevel: {ex.Message}", EventLogEntryType.Error, 0)

            Finally
                ' Runs even after an error, so the connection results gathered so far are kept.
                ' Nothing is written when ProjectConfig is still Nothing.
                SaveToFile(ProjectConfig)
            End Try
        End Sub

        ''' <summary>
        ''' Runs the risk's alert procedure and keeps the notification table in step with its
        ''' result. The procedure returning rows means the risk condition is present: with no open
        ''' notification, one is created. No rows with an existing notification marks that
        ''' notification resolved. The other two combinations change nothing.
        ''' </summary>
        Private Sub VerifyAlertRule(ByVal RiskInfo As CLS_Risks_Info,
                                    ByVal RisksBal As CLS_Risks_BAL,
                                    ByVal RiskNotificationBal As CLS_RisksNotifications_BAL,
                                    ByVal procedureDbBAl As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProceduresDbBAL,
                                    ByVal ProgramParametersBAL As CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_ProgramParametersBAL,
                                    ByVal RisksCategoryBAL As CLS_RisksCategory_BAL)

            Try
                ' These are the same Id and Notify checks CheckRisks makes before calling, plus a
                ' requirement that AlertRule points to a procedure record.
                If RiskInfo.Id <= 0 OrElse Not RiskInfo.Notify OrElse RiskInfo.AlertRule <= 0 Then Exit Sub

                Dim Resolved As Boolean = False

                Try
                    Dim procedureDbInfo As CoreFoundation.eBook.EntityObjects.InternalBooks.CLS_ProceduresDbInfo = procedureDbBAl.GetEntityObjects(RiskInfo.AlertRule)

                    Dim ProgramParametersList As List(Of eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo) = Nothing
                    If procedureDbInfo IsNot Nothing Then
                        ProgramParametersList = ProgramParametersBAL.GetEntityObjectsList(procedureDbInfo.Id)
                    End If

                    ' Each parameter's default value is passed under its name. A duplicate name
                    ' makes Hashtable.Add throw, which lands in the catch below as Resolved=False.
                    Dim par As New Hashtable

                    If ProgramParametersList IsNot Nothing AndAlso ProgramParametersList.Count > 0 Then
                        For Each itm As eBook.EntityObjects.InternalBooks.CLS_ProgramParametersInfo In ProgramParametersList
                            par.Add(itm.Name, itm.DefaultValue)
                        Next
                    End If

                    'Ejecutar el procedimiento
                    Dim tbl As DataTable = SqlHelper.GetTableFromStoredProcedure($"usp_{procedureDbInfo.Name}", par, RisksBal.ConnectionString, 0)
                    ' True only when the procedure returned at least one row. Any failure in this
                    ' block, including a timeout or a missing procedure, counts as no rows.
                    Resolved = tbl IsNot Nothing AndAlso tbl.Rows.Count > 0

                Catch
                    Resolved = False
                End Try

                ' Notifications are looked up by risk key, so each risk has at most one
                ' notification this logic knows about.
                Dim NotificationId As Integer = RiskNotificationBal.GetId(RiskInfo.Key)

                ' Because a failed procedure call also leaves Resolved False, an error while
                ' running the rule closes an open notification.
                If NotificationId > 0 AndAlso Not Resolved Then
                    RiskNotificationBal.MarkAsResolved(NotificationId, RiskInfo.Key)
                    Exit Sub
                End If

                If Resolved AndAlso NotificationId <= 0 Then

                    ' The category is looked up only when a notification is about to be created.
                    ' If the lookup returns Nothing, Category.Name throws and the error is logged
                    ' instead.
                    Dim Category As CLS_RisksCategory_Info = RisksCategoryBAL.GetEntityObject(RiskInfo.Category)

                    '1. Crear notificación.
                    Dim NewRiskNotificationInfo As New eBOOK.EntityObjects.InternalBooks.CLS_RisksNotifications_Info
                    NewRiskNotificationInfo.RiskKey = RiskInfo.Key
                    NewRiskNotificationInfo.Name = RiskInfo.Name
                    NewRiskNotificationInfo.Description = RiskInfo.Description
                    ' The level enum is stored in the notification as its description text, not
                    ' its numeric value.
                    NewRiskNotificationInfo.RiskLevel = PROCNASA.Funciones.GetEnumDescription(RiskInfo.RiskLevel)
                    NewRiskNotificationInfo.ModuleName = RiskInfo.ModuleName
                    NewRiskNotificationInfo.Category = Category.Name
                    NewRiskNotificationInfo.Solved = False

                    RiskNotificationBal.Save(NewRiskNotificationInfo)
                End If



            Catch ex As Exception
                ' Errors are logged and not rethrown, so one failing risk does not stop CheckRisks
                ' from evaluating the rest.
                CoreFoundation.eBook.BusinessLayer.Functions.Log($"VerifyAlertRule: {ex.Message}", EventLogEntryType.Error, 0)
            End Try
        End Sub

        ''' <summary>
        ''' The path is fixed for each instance when it is constructed. It is the directory of the
        ''' assembly that GetCallingAssembly reports, plus a fixed file name.
        ''' </summary>
        Private ProjetcsConfigurationFileName As String = $"{IO.Path.GetDirectoryName(Reflection.Assembly.GetCallingAssembly().Location)}\CentroRiesgosConfiguration.xml"
        ''' <summary>
        ''' Creates an empty list file the first time so Deserialize always has a file to read. A
        ''' corrupt or unreadable file makes this throw.
        ''' </summary>
        Public Function GetConfiguration() As List(Of CLS_CetroRiesgosProject_Info)
            If Not IO.File.Exists(ProjetcsConfigurationFileName) Then
                SaveToFile(New List(Of CLS_CetroRiesgosProject_Info)())
            End If

            Return Deserialize()
        End Function

        Private Sub Serialize(ByVal ProjectsConfig As List(Of CLS_CetroRiesgosProject_Info))
            Try
                ' StreamWriter replaces any existing file, so each save writes out the whole list.
                Using sw As IO.StreamWriter = New IO.StreamWriter(ProjetcsConfigurationFileName)
                    Dim serial As New Xml.Serialization.XmlSerializer(GetType(List(Of CLS_CetroRiesgosProject_Info)))
                    serial.Serialize(sw, ProjectsConfig)
                End Using

            Catch ex As Exception
                ' The original exception is kept as the inner exception. The message gets the
                ' method name as a prefix.
                Throw New Exception($"Serialize: {ex.Message}", ex)
            End Try
        End Sub

        Private Function Deserialize() As List(Of CLS_CetroRiesgosProject_Info)
            Try
                Dim x As New Xml.Serialization.XmlSerializer(GetType(List(Of CLS_CetroRiesgosProject_Info)))
                Using myFileStream As New System.IO.StreamReader(ProjetcsConfigurationFileName)
                    Return x.Deserialize(myFileStream)
                End Using

            Catch ex As Exception
                Throw New Exception($"Deserialize: {ex.Message}", ex)
            End Try
        End Function

        Public Sub SaveToFile(ByVal ProjectsConfig As List(Of CLS_CetroRiesgosProject_Info))
            ' A Nothing list is ignored, so the existing file stays as it is. An empty list
            ' overwrites the file with an empty collection.
            If ProjectsConfig Is Nothing Then Exit Sub
            Serialize(ProjectsConfig)
        End Sub

    End Class
End Namespace
