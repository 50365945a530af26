Imports System.IO
Imports System.Xml.Linq
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base

Namespace Common.Classes

    ''' <summary>
    ''' Keeps the layout a user gave a grid (which columns show, in what order and how wide)
    ''' between sessions: one file per form and grid, v and the layout's name (.xml) in the Temp folder beside the
    ''' program (StartupPath\Temp), where the windows look for it.
    ''' </summary>
    Public Class CLS_xtraGridControl

        ''' <summary>
        ''' Name of the layout of a form's grid that several variants share.
        ''' </summary>
        Public Shared Function GetLayoutName(ByVal FormName As String, ByVal Suffix As String) As String
            Return String.Format("{0}_{1}", FormName, Suffix)
        End Function

        Public Sub SaveDevexpressLayout(ByVal LayoutName As String, ByVal View As ColumnView)
            SaveDevexpressLayout(LayoutName, Nothing, View)
        End Sub

        Public Sub SaveDevexpressLayout(ByVal LayoutName As String, ByVal Suffix As String, ByVal View As ColumnView)
            Dim fileName As String = LayoutFileName(LayoutName, Suffix)
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            Dim layout As New XElement("Layout")
            For Each column As GridColumn In View.Columns
                layout.Add(New XElement("Column", New XAttribute("Name", ColumnKey(column)), New XAttribute("Visible", column.Visible), New XAttribute("VisibleIndex", column.VisibleIndex), New XAttribute("Width", column.Width)))
            Next
            layout.Save(fileName)
        End Sub

        Public Sub RestoreDevexpressLayout(ByVal LayoutName As String, ByVal View As ColumnView)
            RestoreDevexpressLayout(LayoutName, Nothing, View)
        End Sub

        ''' <summary>
        ''' Gives the grid's columns the layout saved; leaves the grid as it is when none was saved.
        ''' </summary>
        Public Sub RestoreDevexpressLayout(ByVal LayoutName As String, ByVal Suffix As String, ByVal View As ColumnView)
            Dim fileName As String = LayoutFileName(LayoutName, Suffix)
            If Not File.Exists(fileName) Then Exit Sub
            Dim saved = XElement.Load(fileName).Elements("Column").OrderBy(Function(c) CInt(c.Attribute("VisibleIndex")))
            For Each element As XElement In saved
                Dim column As GridColumn = View.Columns.Cast(Of GridColumn)().FirstOrDefault(Function(c) ColumnKey(c) = CStr(element.Attribute("Name")))
                If column Is Nothing Then Continue For
                column.Width = CInt(element.Attribute("Width"))
                column.Visible = CBool(element.Attribute("Visible"))
                If column.Visible Then column.VisibleIndex = CInt(element.Attribute("VisibleIndex"))
            Next
        End Sub

        Private Shared Function ColumnKey(ByVal Column As GridColumn) As String
            Return If(String.IsNullOrEmpty(Column.Name), Column.FieldName, Column.Name)
        End Function

        Private Shared Function LayoutFileName(ByVal LayoutName As String, ByVal Suffix As String) As String
            Dim name As String = If(String.IsNullOrEmpty(Suffix), LayoutName, String.Format("{0}_{1}", LayoutName, Suffix))
            For Each invalid As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(invalid, "_"c)
            Next
            Return Path.Combine(Application.StartupPath, "Temp", "v" & name & ".xml")
        End Function

    End Class

End Namespace
