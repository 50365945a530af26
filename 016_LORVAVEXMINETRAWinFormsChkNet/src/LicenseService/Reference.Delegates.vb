''' The completed-event delegates of this web reference, which its other files leave out. They
''' follow the generated pattern of the other web references of the project.
Namespace LicenseService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetSerialTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetSerialTableCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub UpdateVerificationDataCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateVerificationDataCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetClientTableForLicenseCompletedEventHandler(ByVal sender As Object, ByVal e As GetClientTableForLicenseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetProjectTableForSerialCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectTableForSerialCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetProjectAllInfoTableCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectAllInfoTableCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub GetProjectDatabaseUsesCompletedEventHandler(ByVal sender As Object, ByVal e As GetProjectDatabaseUsesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub DeleteProjectCompletedEventHandler(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub CreateProjectCompletedEventHandler(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RegisterCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RegisterCFDICompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ExisteCFDICompletedEventHandler(ByVal sender As Object, ByVal e As ExisteCFDICompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub TieneFoliosActivosCompletedEventHandler(ByVal sender As Object, ByVal e As TieneFoliosActivosCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub PuedeTibrarCFDICompletedEventHandler(ByVal sender As Object, ByVal e As PuedeTibrarCFDICompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub RecuperaCFDICompletedEventHandler(ByVal sender As Object, ByVal e As RecuperaCFDICompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ObtenCategoriasDeBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenCategoriasDeBibliotecasCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ObtenLicenciasBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenLicenciasBibliotecasCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>  _
    Public Delegate Sub ObtenProyectosBibliotecasCompletedEventHandler(ByVal sender As Object, ByVal e As ObtenProyectosBibliotecasCompletedEventArgs)

End Namespace
