Imports LORVAVEX.EVRERA
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer

''' <summary>
''' What the main window's hotkeys and its "about" button start. The windows that stand nowhere
''' in the code (documentation, general configuration, ABCP, eBook configuration, schedule,
''' ribbon configuration) are not part of this program: their keys report so.
''' </summary>
Public NotInheritable Class EstuderTrigger

    Private Sub New()
    End Sub

    ''' <summary>F1.</summary>
    Public Shared Sub PerfomEstuderDocumentationForm()
        Throw NotInThisProgram("La documentación de Estuder")
    End Sub

    ''' <summary>F11: backup of the project's three databases.</summary>
    Public Shared Sub PerformBackupProject()
        If New CLS_Project().BackupProject([GLOBAL].CONFIG) Then
            MessageBox.Show("El respaldo del proyecto se realizó correctamente.", "Respaldo", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>F5.</summary>
    Public Shared Sub PerfomEstuderGeneralConfiguration()
        Throw NotInThisProgram("La configuración general")
    End Sub

    ''' <summary>F9: the project switch of the main window.</summary>
    Public Shared Sub PerformProjectOrLicenseSelection()
        Dim mainWindow As MainMenuForm = Application.OpenForms.OfType(Of MainMenuForm)().FirstOrDefault()
        If mainWindow IsNot Nothing Then
            mainWindow.ExecuteProjectSwitchForm()
        End If
    End Sub

    ''' <summary>F2: the menu entry window.</summary>
    Public Shared Sub PerformMenuPermitionForm()
        Using menuForm As New MenuPermissionForm()
            menuForm.ShowDialog()
        End Using
    End Sub

    ''' <summary>F8.</summary>
    Public Shared Sub PerformABCPForm()
        Throw NotInThisProgram("La administración de usuarios, grupos y permisos")
    End Sub

    ''' <summary>F6.</summary>
    Public Shared Sub PerformeBookForm()
        Throw NotInThisProgram("La configuración de eBook")
    End Sub

    ''' <summary>Alt+A.</summary>
    Public Shared Sub PerformScheduleForm()
        Throw NotInThisProgram("La agenda")
    End Sub

    ''' <summary>Ctrl+R.</summary>
    Public Shared Sub PerformRibbonConfigurationForm()
        Throw NotInThisProgram("La configuración de la cinta de opciones")
    End Sub

    ''' <summary>The "about" button: program name and version.</summary>
    Public Shared Sub PerformAboutUs()
        MessageBox.Show(String.Format("{0} {1}", Application.ProductName, Application.ProductVersion), "Acerca de Estuder", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Shared Function NotInThisProgram(ByVal WindowName As String) As Exception
        Return New NotSupportedException(String.Format("{0} no forma parte de esta versión del programa.", WindowName))
    End Function

End Class
