Imports LORVAVEX.MINETRA.CoreFoundation.eBook.DataLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace eBook.BusinessLayer.InternalBooks
    ''' <summary>
    ''' The alerts the main window shows at start, among them the process month of each
    ''' accounting company (titled "P_" + its code).
    ''' </summary>
    Public Class CLS_AlertasConfigBAL
        Private ReadOnly m_DataLayer As New CLS_AlertasConfigDAL

        ''' <summary>The active alerts, to be shown.</summary>
        Public Function VerifyNewAlerts() As List(Of CLS_AlertasConfigInfo)
            Return m_DataLayer.GetActiveAlerts()
        End Function

        ''' <summary>
        ''' Sets the alert of a process to the current interface month of the program and section
        ''' (their project variables GL_Current_Interface_Month and _Year), as "MM/yyyy", and makes
        ''' it active; the alert is created when missing.
        ''' </summary>
        Public Sub UpdateProcessMonth(ByVal ProcessName As String, ByVal ProgramName As String, ByVal SectionName As String)
            Dim Variables As New CLS_ProjectVariableBAL
            Dim Month As EntityObjects.InternalBooks.CLS_ProjectVariableInfo = Variables.GetProjectVariable(ProgramName, SectionName, "GL_Current_Interface_Month")
            Dim Year As EntityObjects.InternalBooks.CLS_ProjectVariableInfo = Variables.GetProjectVariable(ProgramName, SectionName, "GL_Current_Interface_Year")
            If Month Is Nothing OrElse Year Is Nothing Then Exit Sub
            Dim Alert As CLS_AlertasConfigInfo = If(m_DataLayer.GetAlert(ProcessName), New CLS_AlertasConfigInfo With {.Titulo = ProcessName})
            Alert.Valor = String.Format("{0:00}/{1:0000}", CInt(Month.NumeroValue), CInt(Year.NumeroValue))
            Alert.Activo = 1
            If Alert.Id = 0 Then
                m_DataLayer.InsertRecord(Alert)
            Else
                m_DataLayer.UpdateRecord(Alert)
            End If
        End Sub
    End Class
End Namespace
