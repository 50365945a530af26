' Opens a dashboard as a modal form after checking its id, loading its definition and variables,
' and collecting answers for those variables. The answers are gathered through the report code, so
' each dashboard variable is first converted to a report question. A successful run logs an audit
' entry for the current user before the dialog is shown. Any exception is reported in a message
' box and gives a return value of -1, while other paths end with the default 0.
Option Explicit On
Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.WinForms.eBook
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.Estuder.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.Util
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks

Namespace eBOOK
Public Class CLS_DashboardReal
    Public Property Id As Integer
    ''' <summary>
    ''' Passed to the answer loader along with the questions, so it should be set before
    ''' PerformDashboard is called.
    ''' </summary>
    Public Property MdiParent As Form
    Public Property UrlDocumentation As String
    Public Property connectionString As String = String.Empty

    ''' <summary>
    ''' Runs the dashboard with no preset answers; the inner call's result is not returned, so this
    ''' overload yields 0.
    ''' </summary>
    Public Function PerformDashboard(ByVal DashboardId As Integer, ByVal SessionId As Integer) As Integer
        PerformDashboard(DashboardId, New ArrayList())
    End Function

    ''' <summary>
    ''' Returns -1 only when an exception is caught; every other path, including rejected ids, ends
    ''' with the function's default value of 0.
    ''' </summary>
    Public Function PerformDashboard(ByVal DashboardId As Integer, ByVal DashboardAnswers As ArrayList) As Integer
        Try
            If DashboardId > 0 Then
                Dim dashboardBAL As New CLS_DashboardBAL()
                Dim dInfo As CLS_DashboardInfo = dashboardBAL.GetEntityObject(DashboardId)
                Dim DashboardVariables As List(Of CLS_DashboardQuestionInfo) = dashboardBAL.GetDashboardsVariables(DashboardId)

                If dInfo IsNot Nothing Then
                    If dInfo.Id > 0 Then
                        ' When this check fails, nothing is shown and no message appears.
                        If dashboardBAL.CheckParametersStatus(DashboardId) Then

                            ' One report question is built per variable, in the order the
                            ' variables were loaded.
                            Dim Questionaries As New List(Of CLS_ReportQuestionInfo)()
                            For Each item As CLS_DashboardQuestionInfo In DashboardVariables
                                Questionaries.Add(CLS_DashboardBAL.GetAsReportQuestion(item))
                            Next

                            Dim z As New CLS_Bitacora()
                            Dim f As DashboardForm

                            f = New DashboardForm()
                            Try
                                f.Text = dInfo.Name.Trim.ToUpper()
                                f.DashboardInfo = dInfo

                                ' Starts as True and is read after the loader runs; the log entry
                                ' and the dialog happen only when it is still True.
                                Dim status As Boolean = True
                                f.Answers = CLS_Report.LoadReportAnswers(MdiParent, Questionaries, DashboardAnswers, status)
                                If status Then
                                    z.PushBitacora(gUsuario.ID, CLS_BitacoraInfo.eType.dashboards, String.Format(StringTable.a(-680726225), f.DashboardInfo.Name))
                                    f.ShowDialog()
                                End If
                            Finally
                                ' A form shown with ShowDialog is not disposed on close, so it is
                                ' disposed here, whether or not it was shown.
                                f.Dispose()
                            End Try
                        End If
                    Else
                        ' A record that loads with an Id of 0 gets the same not-found message as a
                        ' record that is missing.
                        MessageBox.Show(StringTable.a(-680726284) + DashboardId.ToString() + StringTable.a(-680569095), StringTable.a(-680620972), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If
                Else
                    MessageBox.Show(StringTable.a(-680726284) + DashboardId.ToString() + StringTable.a(-680569095), StringTable.a(-680620972), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' Zero or negative ids are rejected here, before anything is loaded.
                MessageBox.Show(StringTable.a(-680726305), StringTable.a(-680620972), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(String.Format(StringTable.a(-680726372), ex.Message))
            Return -1
        End Try
    End Function
End Class
End Namespace
