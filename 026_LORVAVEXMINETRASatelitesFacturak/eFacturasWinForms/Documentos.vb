Imports DevExpress.XtraBars
Imports LORVAVEX.MINETRA.Satelites.Facturak.BusinessLayer.Interfaces

' The documents of a series and of the payroll receipts, the import of CFD XML files and the
' update of the CFDI catalogues.

''' <summary>
''' The documents of the operation (the book of the series ViewSeries), or the operations still
''' to stamp when no series is named.
''' </summary>
Public Class DocumentForm
    Inherits eFacturasForm
    Protected Overrides Function LoadData() As Object
        If String.IsNullOrEmpty(ViewSeries) Then Return New CLS_OperacionBAL().GetOperacionesPendientesTable()
        Dim serie As CLS_SerieInfo = New CLS_SerieBAL().GetSeriesBySerie(ViewSeries)
        If serie Is Nothing Then Throw New InvalidOperationException(String.Format("No existe la serie {0}.", ViewSeries))
        Return BookDocuments(New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.CLS_Book().GetBookName(serie.BookId))
    End Function
End Class

''' <summary>Orders of a series; Pedido, when given, shows only that document.</summary>
Public Class OrderForm
    Inherits DocumentForm
    Public Property Pedido As Integer
    Protected Overrides Function LoadData() As Object
        Dim documents = TryCast(MyBase.LoadData(), DataTable)
        If Pedido = 0 OrElse documents Is Nothing OrElse Not documents.Columns.Contains("Id") Then Return documents
        documents.DefaultView.RowFilter = String.Format("Id = {0}", Pedido)
        Return documents.DefaultView.ToTable()
    End Function
End Class

''' <summary>Summary of an operation's documents.</summary>
Public Class xFEC500210
    Inherits DocumentForm
End Class

''' <summary>Series by operation; with IsReciboNET the payroll receipts' (ReciboNET) series.</summary>
Public Class xFEC550010
    Inherits SeriesForm
    Public Property IsReciboNET As Boolean
    Protected Overrides Function LoadData() As Object
        If IsReciboNET Then Return New CLS_SerieBAL().GetSeriesReciboNET()
        Return MyBase.LoadData()
    End Function
End Class

''' <summary>Payroll receipts of the month; with IsReciboNET as the SAT lists them.</summary>
Public Class xFEC790010
    Inherits eFacturasForm
    Public Property IsReciboNET As Boolean
    Protected Overrides Function LoadData() As Object
        Dim receipts As New Business.CLS_ReciboBAL()
        If IsReciboNET Then Return receipts.GetRecibosNominasSAT(Today.Year, Today.Month.ToString())
        Return receipts.GetRecibosNominas(Today.Year, Today.Month.ToString())
    End Function
End Class

''' <summary>
''' Import of CFD XML files of one direction (CFDDirection) from a folder (Path, or one the user
''' chooses); the files read are listed and Importar saves them (CLS_ImportCFDBAL). With
''' AutoProcess the folder's files are imported as the window opens.
''' </summary>
Public Class xFEC610014
    Inherits eFacturasForm

    Public ReadOnly ImportDirectionComboBoxEdit As New DevExpress.XtraEditors.ComboBoxEdit With {.Dock = DockStyle.Top}
    Private ReadOnly LoadButton As New BarButtonItem With {.Caption = "Cargar"}
    Private ReadOnly ImportButton As New BarButtonItem With {.Caption = "Importar"}
    Private importer As CLS_ImportCFDBAL

    Public Property CFDDirection As CLS_ComprobanteInfo.eCFDDirection

    Public Property AutoProcess As Boolean

    Public Property Path As String = String.Empty

    Public Property ActivarFTP As Boolean

    Public Property Sucursal As Integer

    Public Sub New()
        Text = "Importación de comprobantes"
        For Each direction As CLS_ComprobanteInfo.eCFDDirection In [Enum].GetValues(GetType(CLS_ComprobanteInfo.eCFDDirection))
            ImportDirectionComboBoxEdit.Properties.Items.Add(direction)
        Next
        ClientPanel.Controls.Add(ImportDirectionComboBoxEdit)
        AddButton(LoadButton, AddressOf LoadFiles)
        AddButton(ImportButton, AddressOf ImportFiles)
    End Sub

    Protected Overrides Function LoadData() As Object
        ImportDirectionComboBoxEdit.SelectedItem = CFDDirection
        If AutoProcess AndAlso Not String.IsNullOrEmpty(Path) Then
            ReadFolder(Path)
            ImportFiles()
        End If
        Return If(importer Is Nothing, Nothing, importer.ImportCFDXMLTable)
    End Function

    Private Sub LoadFiles()
        Dim folder As String = Path
        If String.IsNullOrEmpty(folder) Then
            Using dialog As New FolderBrowserDialog
                If dialog.ShowDialog() <> DialogResult.OK Then Return
                folder = dialog.SelectedPath
            End Using
        End If
        ReadFolder(folder)
        DataGrid.DataSource = importer.ImportCFDXMLTable
    End Sub

    Private Sub ReadFolder(ByVal folder As String)
        If ImportDirectionComboBoxEdit.SelectedItem IsNot Nothing Then CFDDirection = CType(ImportDirectionComboBoxEdit.SelectedItem, CLS_ComprobanteInfo.eCFDDirection)
        importer = New CLS_ImportCFDBAL(CFDDirection, IO.Path.Combine(folder, "Procesados")) With {.ActivarFTP = ActivarFTP}
        importer.LoadFilesFromDirectory(folder)
    End Sub

    Private Sub ImportFiles()
        If importer Is Nothing Then Throw New InvalidOperationException("Cargue primero los archivos a importar.")
        MessageBox.Show(String.Format("Comprobantes importados: {0}", importer.ImportCFDs()), Text)
        DataGrid.DataSource = importer.ImportCFDXMLTable
    End Sub

End Class

''' <summary>Import of CFD XML files for a branch (Sucursal).</summary>
Public Class xFEC610015
    Inherits xFEC610014
End Class

''' <summary>Import of the customs' CFD XML files.</summary>
Public Class xCUS010010
    Inherits xFEC610014
End Class

''' <summary>
''' Update of the CFDI 3.3 catalogues: from the SAT's originals (their download), or of the
''' customised books (clients and products) and the database to the catalogues.
''' </summary>
Public Class xFEC820110
    Inherits eFacturasForm

    Public Enum TypeSource
        Original
        Customize
        Database
        ValidaNET
    End Enum

    Private ReadOnly UpdateButton As New BarButtonItem With {.Caption = "Actualizar catálogos"}

    Public Property SourceDataFrom As TypeSource

    Public Sub New()
        Text = "Catálogos CFDI 3.3"
        AddButton(UpdateButton, AddressOf UpdateCatalogues)
    End Sub

    Private Sub UpdateCatalogues()
        Dim catalogues As New Business.CLS_CFDIMaster()
        If SourceDataFrom = TypeSource.Original Then
            catalogues.DescargarCatalogosCfdi33(Me)
        Else
            catalogues.ActualizarBooksCFDI33(Me)
        End If
        MessageBox.Show("Catálogos actualizados.", Text)
    End Sub

End Class

''' <summary>Import of CFD XML files.</summary>
Public Class xFEC590110
    Inherits xFEC610014
End Class
