' Registers default dashboards and dashboard launch buttons, filling in each record's values
' before business-layer classes save them. A dashboard definition may arrive as Base64 AES-256
' ciphertext, so GetDecryptData first yields readable content, and GetDashVersion then pulls a
' version tag from it into the description. A button reuses an existing record matched on
' configuration, prompt, program and section. GetResourceIconPath supplies its icon path and
' writes an embedded image to disk only when the previous icon file is gone. The methods with Try
' blocks rewrap failures in an exception whose message is prefixed with the class and method
' names.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects

Namespace DataLayer

    Public Class CLS_Dashboards_DAL

        ''' <summary>
        ''' Loads the dashboard by name, overwrites its fields with the supplied definition and
        ''' returns its id. A missing record, or one with a non-positive id, is replaced by a fresh
        ''' object.
        ''' </summary>
        Public Function GetOrCreateDefaultDashboard(ByVal dashboardName As String,
                                                    ByVal dashboardData As String,
                                                    ByVal dashboardQuestions As List(Of CLS_DashboardQuestionInfo),
                                                    Optional ByVal dashboardDescription As String = "") As Integer
            Try
                Dim dashboardId As Integer = 0
                Dim DashboardBAL As New CLS_DashboardBAL
                Dim Dashboard As CLS_DashboardInfo = DashboardBAL.GetEntityObject(DashboardBAL.GetId(dashboardName))
                If Dashboard Is Nothing OrElse Dashboard.Id <= 0 Then
                    Dashboard = New CLS_DashboardInfo
                End If
                Dashboard.Name = dashboardName
                ' The version goes in parentheses before the description, e.g. "(v1.2.3) Sales".
                ' With no description it is just "(v1.2.3)", because Trim drops the trailing
                ' space.
                Dashboard.Description = String.Format("({0}) {1}", GetDashVersion(dashboardData), dashboardDescription).Trim
                Dashboard.XMLName = String.Format("{0}.xml", dashboardName)
                Dashboard.XMLContent = dashboardData
                Dashboard.DashboardType = CLS_DashboardInfo.eDashboardType.Datos
                ' Save runs only when UpdateByChk is true; otherwise nothing is written and the
                ' result depends solely on the loaded id.
                If Dashboard.UpdateByChk Then
                    dashboardId = DashboardBAL.Save(Dashboard, dashboardQuestions)
                End If
                ' A positive id already on the object overrides Save's return value. 0 is returned
                ' when nothing was saved and no record existed.
                If Dashboard.Id > 0 Then dashboardId = Dashboard.Id

                Return dashboardId
            Catch ex As Exception
                Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message, Environment.NewLine))
            End Try
        End Function
        ''' <summary>
        ''' Registers or refreshes a dashboard launch button and returns the saved id. The caller's
        ''' dataInfo object is itself modified and saved, and it gets the fixed program and section
        ''' names used in the lookup.
        ''' </summary>
        Public Function GetOrCreateProcessIntoDashboard(ByVal iconName As String,
                                                        ByVal dataInfo As CLS_ButtonInfo) As Integer
            Try
                Dim newId As Integer = 0
                Dim iconPath As String = ""
                Dim BtnBAL As New CLS_Button

                dataInfo.ProgramName = "Minetra"
                dataInfo.ProgramSectionName = "Dashboard"
                Dim list As List(Of CLS_ButtonInfo) = New CLS_Button().FindBy(New CLS_ButtonInfo() With {.IdConfiguracion = dataInfo.IdConfiguracion, .Prompt = dataInfo.Prompt, .ProgramName = dataInfo.ProgramName, .ProgramSectionName = dataInfo.ProgramSectionName})
                Dim btn As CLS_ButtonInfo
                If list Is Nothing Then
                    btn = New CLS_ButtonInfo
                End If
                btn = dataInfo

                ' When a match exists, its id and icon path are carried over so the save targets
                ' that record and its icon can be reused.
                If list IsNot Nothing Then
                    btn.Id = list.First.Id
                    btn.IconPath = list.First.IconPath
                End If
                btn.ExeParameters = String.Format("&USR &PASS {0}", dataInfo.ExeParameters)
                btn.MinetraOptionType = CLS_OptionTypeInfo.eMinetraElement.Dash
                btn.Enabled = True
                iconPath = GetResourceIconPath(iconName, btn.IconPath)
                ' The icon is uploaded only when GetResourceIconPath returned a different path,
                ' meaning a new image file was written.
                Dim isNewIcon As Boolean = iconPath <> btn.IconPath
                btn.IconPath = iconPath
                newId = BtnBAL.Save(btn)
                If isNewIcon Then
                    BtnBAL.UploadIconImageFile(newId, iconPath, gUsuario.Iniciales)
                End If

                Return newId
            Catch ex As Exception
                Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message, Environment.NewLine))
            End Try
        End Function
        ''' <summary>
        ''' Finds the VERSION_DASH expression and returns its quoted value. For
        ''' Expression="'v1.2.3'", the last piece after splitting on '=' is the 10-character text
        ''' wrapped in double and single quotes. Substring(2, 6) strips both quote pairs and gives
        ''' v1.2.3. With no match the piece is empty and has no apostrophe, so v1.0.0 is returned.
        ''' </summary>
        Public Function GetDashVersion(ByVal Resource As String) As String
            Dim convertedData = GetDecryptData(Resource)
            Dim versionRow = System.Text.RegularExpressions.Regex.Match(convertedData, "Name=""VERSION_DASH""\sExpression=""'[vV]\d{1,}.\d{1,}.\d{1,}'""", Text.RegularExpressions.RegexOptions.Singleline).Value
            Dim rowData = versionRow.Split("="c).Last
            If Not rowData.Contains("'") Then
                Return "v1.0.0"
            End If
            Return rowData.Substring(2, rowData.Length - 4)
        End Function
        ''' <summary>
        ''' Input that is not Base64 is returned untouched; Base64 input is passed through AES-256
        ''' decryption.
        ''' </summary>
        Public Function GetDecryptData(ByVal Resource As String) As String

            If Not Funciones.IsBase64String(Resource) Then
                Return Resource
            End If
            Return CLS_Encryption.AES256_Decrypt(Resource)
        End Function
        ''' <summary>
        ''' Returns a path relative to the current directory. A previous path is kept while its file
        ''' still exists. Otherwise the matching embedded image is saved under G_Icons as the name
        ''' plus a 14-digit timestamp, e.g. PDF_ followed by yyyyMMddHHmmss and .png.
        ''' </summary>
        Public Function GetResourceIconPath(ByVal btnName As String, ByVal prevPath As String) As String
            Try
                If Not String.IsNullOrEmpty(prevPath) Then
                    Dim fPath As String = Path.Combine(Environment.CurrentDirectory, prevPath)
                    If File.Exists(fPath) Then
                        Return prevPath
                    End If
                End If
                Dim icPath = Path.Combine(Environment.CurrentDirectory, "G_Icons")
                If Not Directory.Exists(icPath) Then Directory.CreateDirectory(icPath)
                Dim icName = String.Format("{0}_{1:yyyyMMddHHmmss}.png", btnName, DateTime.Now)
                Dim fNamePath = Path.Combine(icPath, icName)
                Select Case btnName
                    Case "PDF"
                        My.Resources.pdf_v.Save(fNamePath)
                    Case "XML"
                        My.Resources.xml.Save(fNamePath)
                    Case "LUPA"
                        My.Resources.open.Save(fNamePath)
                    Case "CLOUD"
                        My.Resources.sync.Save(fNamePath)
                    Case "CFDI"
                        My.Resources.cfdi.Save(fNamePath)
                    Case "INTERNET"
                        My.Resources.internet.Save(fNamePath)
                    Case "GENERATE"
                        My.Resources.Documents_Search.Save(fNamePath)
                End Select
                Return String.Format("G_Icons{0}{1}", Path.DirectorySeparatorChar, icName)
            Catch ex As Exception
                Throw New Exception(String.Format("{0}.{1}: {2}{3}", Me.GetType().Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex.Message, Environment.NewLine))
            End Try
        End Function

    End Class

End Namespace
