' Runs the Facturak launcher actions: a tray-balloon task that mails pending receipts and logs the
' outcome, a modal dialog launcher, a form opener that runs modal or as an MDI child, a
' received-receipts report sender, and a database structure update behind a confirmation prompt
' with a progress form. Every routine catches its own exceptions and reports them by message box
' or log file instead of passing them to the caller.
Imports System.IO

Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer

Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms
Imports LORVAVEX.MINETRA.Satelites.Facturak.eFacturasWinForms.Forms

Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.MINETRA.WinForms
Imports LORVAVEX.MINETRA.CoreFoundation.PresentationLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer

Partial Module FormLauncher
	Public Sub SendPendingInvoicesByMail()
		Dim objNotifyIcon As New System.Windows.Forms.NotifyIcon

		objNotifyIcon.Visible = True
		objNotifyIcon.Icon = System.Drawing.SystemIcons.Application
		objNotifyIcon.BalloonTipTitle = "Facturak"

		Try
			objNotifyIcon.BalloonTipIcon = ToolTipIcon.Info
			objNotifyIcon.BalloonTipText = "Buscando nuevos comprobantes por correo"
			objNotifyIcon.ShowBalloonTip(3000)

			Dim objImportDBAL As New CLS_ImportCFDBAL
			' The returned flag only chooses which suffix the final balloon text gets.
			Dim blnPendingCFD As Boolean = objImportDBAL.SendPendingCFDByMail()

			objNotifyIcon.BalloonTipIcon = ToolTipIcon.Info
			objNotifyIcon.BalloonTipText = "Busqueda de nuevos comprobantes por correo terminada"

			If blnPendingCFD Then
				objNotifyIcon.BalloonTipText = objNotifyIcon.BalloonTipText + " y con envios por correo"
			Else
				objNotifyIcon.BalloonTipText = objNotifyIcon.BalloonTipText + " y sin envios por correo"
			End If
		Catch ex As Exception
			objNotifyIcon.BalloonTipIcon = ToolTipIcon.Error
			objNotifyIcon.BalloonTipText = "Error al buscar nuevos comprobantes por correo"

			CLS_EventLog.AppendToLogFile(String.Format("{0}", ex.Message))
		Finally
			' Runs on both paths, so the log always records the last balloon text, whether success
			' or error, before it is shown.
			CLS_EventLog.AppendToLogFile(String.Format("{0}", objNotifyIcon.BalloonTipText))

			objNotifyIcon.ShowBalloonTip(3000)

			' Keeps the tray icon alive for the 3000 ms balloon, because disposing the NotifyIcon
			' removes it from the tray at once.
			Threading.Thread.Sleep(3000)

			objNotifyIcon.Dispose()
		End Try
	End Sub


	Public Sub ShowInvoiceDialog()
		Try
			Using frm As New xFEC1170010
				frm.ShowDialog()
			End Using

		Catch ex As Exception
			MessageBox.Show(String.Format("No se puede realizar la operación: {0}", ex.Message), eFacturasWinForms.eFacturasLiterals.MessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
		End Try
	End Sub

	Public Sub OpenChildForm(frmMDIParent As System.Windows.Forms.Form)
		Try
			Dim frm As New xFER140010
			' With no parent the form is modal and is disposed here once closed. With a parent it
			' opens non-modally as an MDI child, and its lifetime is left to the parent.
			If frmMDIParent Is Nothing Then
				frm.ShowDialog()
				frm.Dispose()
			Else
				frm.MdiParent = frmMDIParent
				frm.Show()
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format("No se puede realizar la operación: {0}", ex.Message))
		End Try
	End Sub

	''' <summary>
	''' Envia por correo comprobantes recibidos a uno o varios destinatarios 
	''' </summary>
	''' <param name="p_RecipientList"></param>
	''' <remarks></remarks>
	Public Sub SendReceivedReport(ByVal p_RecipientList As Collections.Specialized.StringCollection, ByVal p_ReportType As CLS_ReceivedComprobanteDAO.TipoReporteRecibidos)
		Try
			Dim eReportDate As Date = Now.Date

			' The report date is derived from the argument. Nothing gives yesterday, and an empty
			' list keeps today. Otherwise the first item is read as days back, so "7" gives the
			' date seven days before today. A non-numeric item makes CInt throw, which is logged
			' below.
			If p_RecipientList Is Nothing Then
				eReportDate = eReportDate.AddDays(-1)
			ElseIf Not p_RecipientList Is Nothing AndAlso p_RecipientList.Count > 0 Then
				eReportDate = eReportDate.AddDays(-CInt(p_RecipientList.Item(0)))
			End If

			BusinessLayer.CLS_ReceivedComprobanteBAL.SendReceivedReport(eReportDate, p_ReportType)

		Catch ex As Exception
			' Failures are only written to the log file, so no message box appears.
			CLS_EventLog.AppendToLogFile(Now.ToString & ex.Message)
		End Try
	End Sub

	Public Sub RunAssemblyBookStructure()
		Dim objTerra As Terra.CHK_Terra = Nothing

		Try
			If MessageBox.Show("Se realizarán cambios en el sistema se recomienda mandar hacer copia de seguridad de la base de datos. " & _
												 vbCrLf & "¿Desea continuar?", "Terra Se tiene", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
				objTerra = New Terra.CHK_Terra
				' The progress form is built on the checker's progress table. DoEvents lets it
				' paint before the blocking structure update runs on this same thread.
				Using frm As New xFrmProgress(objTerra.ProgressTable)
					frm.ProgressBarControl1.Properties.Maximum = 11
					frm.Show() : System.Windows.Forms.Application.DoEvents()

					objTerra.ExecuteAssemblyBookStructure()

					' Closing before the success message keeps the progress form from staying on
					' screen behind it.
					frm.Close()
				End Using
				MessageBox.Show("Se han hecho correctamente los cambios en la base de datos", _
				  eFacturasWinForms.eFacturasLiterals.MessageBoxTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
			End If
		Catch ex As Exception
			MessageBox.Show(String.Format("{0}", ex.Message))
		End Try
	End Sub
End Module
