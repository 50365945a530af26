Imports System.IO
Imports System.Reflection
Imports LORVAVEX.EVRERA.Data.GeneralTables

''' <summary>
''' The extension assemblies of the installed satellites: each satellite's program carries a book
''' structure class (CLS_AssemblyStructure) whose ExecuteAssemblyBookStructure creates or updates
''' the books, menus and ribbon entries the satellite needs in the project.
''' </summary>
Public Class CLS_AppExtAssemblyInfo

    ''' <summary>
    ''' Runs the book structure of every satellite registered in the project whose program is in
    ''' this program's folder. Progress goes to the first row of ProgressTable.
    ''' </summary>
    Public Shared Sub VerifyInstalledAssemblies(ByVal ProgressTable As ProgressTableDataTable)
        Dim satellites = New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_SatelliteBAL().GetSatellites()
        If satellites Is Nothing Then Exit Sub
        For Each satellite In satellites
            Dim assemblyFile As String = FindAssembly(satellite.ProgramCode)
            If assemblyFile Is Nothing Then Continue For
            ReportProgress(ProgressTable, String.Format("Verificando la estructura de {0}", satellite.ProgramCode))
            For Each structureType As Type In StructureTypes(Assembly.LoadFrom(assemblyFile))
                Dim bookStructure As Object = Activator.CreateInstance(structureType)
                Dim progressProperty As PropertyInfo = structureType.GetProperty("ProgressTable")
                If progressProperty IsNot Nothing AndAlso progressProperty.CanWrite AndAlso progressProperty.PropertyType.IsAssignableFrom(GetType(ProgressTableDataTable)) Then
                    progressProperty.SetValue(bookStructure, ProgressTable, Nothing)
                End If
                structureType.GetMethod("ExecuteAssemblyBookStructure", Type.EmptyTypes).Invoke(bookStructure, Nothing)
            Next
        Next
    End Sub

    Private Shared Function FindAssembly(ByVal ProgramCode As String) As String
        If String.IsNullOrWhiteSpace(ProgramCode) Then Return Nothing
        For Each extension As String In {".exe", ".dll"}
            Dim candidate As String = Path.Combine(Application.StartupPath, ProgramCode.Trim() & extension)
            If File.Exists(candidate) Then Return candidate
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The assembly's book structure classes: those derived from CLS_AssemblyStructure that can be
    ''' created and run.
    ''' </summary>
    Private Shared Function StructureTypes(ByVal Extension As Assembly) As IEnumerable(Of Type)
        Dim types() As Type
        Try
            types = Extension.GetTypes()
        Catch ex As ReflectionTypeLoadException
            types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
        End Try
        Return types.Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso DerivesFromStructure(t) AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing AndAlso t.GetMethod("ExecuteAssemblyBookStructure", Type.EmptyTypes) IsNot Nothing)
    End Function

    Private Shared Function DerivesFromStructure(ByVal Candidate As Type) As Boolean
        Dim baseType As Type = Candidate.BaseType
        While baseType IsNot Nothing
            If baseType.Name = "CLS_AssemblyStructure" Then Return True
            baseType = baseType.BaseType
        End While
        Return False
    End Function

    Private Shared Sub ReportProgress(ByVal ProgressTable As ProgressTableDataTable, ByVal Message As String)
        If ProgressTable Is Nothing OrElse ProgressTable.Rows.Count = 0 Then Exit Sub
        CType(ProgressTable.Rows(0), ProgressTableRow).Message = Message
        Application.DoEvents()
    End Sub

End Class
