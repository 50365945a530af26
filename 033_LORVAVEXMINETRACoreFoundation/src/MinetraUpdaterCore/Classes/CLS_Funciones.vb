' Builds Module records for the executables in an installation folder by matching them against the
' catalog from CheckUpdateProductsFile. Each module's name and version come from the file's
' version resource, not from the catalog, while Executables comes from the catalog. GetModules
' handles every catalog product found in the folder, and GetModule handles a single product. Every
' call downloads the catalog at least once.
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Business.VerifyModules
Imports LORVAVEX.MINETRA.CoreFoundation.MinetraUpdaterCore.Entities

Namespace MinetraUpdaterCore.Classes
Public Class CLS_Funciones

    Public Shared Function GetModules(installationFolderPath As String) As List(Of [Module])
        Dim lstModules As New List(Of [Module])
        Dim dir As New IO.DirectoryInfo(installationFolderPath)
        ' Only the top folder is searched, not subfolders.
        Dim files As IO.FileInfo() = dir.GetFiles("*.exe")
        Dim ProdFile As New CheckUpdateProductsFile()
        Dim products = ProdFile.GetProducts()

        For Each product In products
            For Each file In files
                ' String.Equals is ordinal and case-sensitive, so App.EXE does not match product
                ' App.
                If file.Name.Equals($"{product.Name}.exe") Then
                    Dim fileVersion As FileVersionInfo = FileVersionInfo.GetVersionInfo(file.FullName)
                    Dim es = New [Module]()
                    ' FileDescription may differ from product.Name, and the later catalog lookup
                    ' uses this value.
                    es.Name = fileVersion.FileDescription()
                    es.FilesPath = installationFolderPath
                    es.Version = fileVersion.FileVersion
                    es.Executables = product.Executables
                    ' GetProduct downloads the catalog again for each match and looks it up by
                    ' FileDescription and version. If no catalog entry has that pair, it returns
                    ' Nothing and Files is left unset.
                    Dim catalogProduct = ProdFile.GetProduct(es)
                    If catalogProduct IsNot Nothing Then es.Files = catalogProduct.Files
                    lstModules.Add(es)
                End If
            Next
        Next

        Return lstModules
    End Function

    Public Shared Function GetModule(installationPath As String, moduleName As String) As [Module]
        Dim dir As New IO.DirectoryInfo(installationPath)
        Dim files As IO.FileInfo() = dir.GetFiles("*.exe")
        Dim ProdFile As New CheckUpdateProductsFile()
        Dim products = ProdFile.GetProducts()
        ' moduleName must match a catalog product ignoring case. Otherwise prd is Nothing, and
        ' building the path below throws NullReferenceException.
        Dim prd = products.Find(Function(x) x.Name.Equals(moduleName, StringComparison.OrdinalIgnoreCase))

        Dim file = New IO.FileInfo(IO.Path.Combine(installationPath, $"{prd.Name}.exe"))
        ' GetVersionInfo throws FileNotFoundException when the executable is absent.
        Dim fileVersion As FileVersionInfo = FileVersionInfo.GetVersionInfo(file.FullName)

        Dim mod1 = New [Module]()
        mod1.Name = fileVersion.FileDescription()
        mod1.FilesPath = installationPath
        mod1.Version = fileVersion.FileVersion
        ' Unlike GetModules, this does not look up the catalog entry, so Files stays unset.
        mod1.Executables = prd.Executables

        Return mod1
    End Function

End Class
End Namespace
