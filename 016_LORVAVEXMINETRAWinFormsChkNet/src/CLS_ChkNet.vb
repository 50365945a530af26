''' <summary>
''' Entry to the project wizard and to the product manager. The programs open the wizard at start
''' when they have no usable project configuration, and the manager from their products bar or
''' when a product's licence has expired.
''' </summary>
Public Class CLS_ChkNet

    ''' <summary>
    ''' Opens the wizard that chooses the project the program works on, checks its databases and
    ''' saves its configuration.
    ''' </summary>
    Public Function ExecuteChkNet() As Boolean
        Using wizard As New Forms.ProjectWizardForm()
            Return wizard.ShowDialog() = DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' Opens the manager of the satellite products: their versions, downloads and updates.
    ''' </summary>
    Public Sub ExecuteSatelliteManagmentForm()
        Using manager As New Forms.SatelliteManagementForm()
            manager.ShowDialog()
        End Using
    End Sub

End Class
