Imports System.IO
Imports System.Xml.Linq
Imports DevExpress.XtraPivotGrid

Namespace Common.Classes

    ''' <summary>
    ''' Keeps the layout a user gave a pivot grid (each field's area, position, visibility and width) between
    ''' sessions, as CLS_xtraGridControl keeps a grid's: one file per form and pivot grid, in the user's
    ''' application data. Written from AuditaNET's annual summaries (xANR100011, xANR140010), which restore it on
    ''' load and save it on closing.
    ''' </summary>
    Public Class CLS_xtraPivotGridControl

        Public Sub SaveDevexpressLayout(ByVal LayoutName As String, ByVal Suffix As String, ByVal Pivot As PivotGridControl)
            Dim fileName As String = LayoutFileName(LayoutName, Suffix)
            Directory.CreateDirectory(Path.GetDirectoryName(fileName))
            Dim layout As New XElement("Layout")
            For Each field As PivotGridField In Pivot.Fields
                layout.Add(New XElement("Field", New XAttribute("Name", FieldKey(field)), New XAttribute("Area", CInt(field.Area)), New XAttribute("AreaIndex", field.AreaIndex), New XAttribute("Visible", field.Visible), New XAttribute("Width", field.Width)))
            Next
            layout.Save(fileName)
        End Sub

        ''' <summary>
        ''' Gives the pivot grid's fields the layout saved; leaves the pivot grid as it is when none was saved.
        ''' </summary>
        Public Sub RestoreDevexpressLayout(ByVal LayoutName As String, ByVal Suffix As String, ByVal Pivot As PivotGridControl)
            Dim fileName As String = LayoutFileName(LayoutName, Suffix)
            If Not File.Exists(fileName) Then Exit Sub
            For Each element As XElement In XElement.Load(fileName).Elements("Field")
                Dim field As PivotGridField = Pivot.Fields.FirstOrDefault(Function(f) FieldKey(f) = CStr(element.Attribute("Name")))
                If field Is Nothing Then Continue For
                field.Area = CType(CInt(element.Attribute("Area")), PivotArea)
                field.AreaIndex = CInt(element.Attribute("AreaIndex"))
                field.Visible = CBool(element.Attribute("Visible"))
                field.Width = CInt(element.Attribute("Width"))
            Next
        End Sub

        Private Shared Function FieldKey(ByVal Field As PivotGridField) As String
            Return If(String.IsNullOrEmpty(Field.Name), Field.FieldName, Field.Name)
        End Function

        Private Shared Function LayoutFileName(ByVal LayoutName As String, ByVal Suffix As String) As String
            Dim name As String = If(String.IsNullOrEmpty(Suffix), LayoutName, String.Format("{0}_{1}", LayoutName, Suffix))
            For Each invalid As Char In Path.GetInvalidFileNameChars()
                name = name.Replace(invalid, "_"c)
            Next
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Layouts", "Pivot_" & name & ".xml")
        End Function

    End Class

End Namespace
