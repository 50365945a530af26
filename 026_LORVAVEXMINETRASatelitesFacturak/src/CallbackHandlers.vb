''' <summary>
''' Declares 38 delegate types, CallbackHandler01 through CallbackHandler38, each a Sub that takes
''' the sending Object and one completion event-args type, in the usual .NET sender/e event shape
''' used for the results of asynchronous web-service calls. A caller attaches a method with a
''' matching signature to an event typed by one of these delegates. Whatever raises that event
''' passes itself as sender and the finished call's data as e. The delegates hold no state and need
''' no call order; each one only fixes a signature. Every declaration carries GeneratedCodeAttribute
''' naming System.Web.Services, so tools treat these declarations as generated code.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler01(ByVal sender As Object, ByVal e As CreateDemoLicenseCompletedEventArgs)

''' <summary>
''' Only the args type, RegisterSatelliteCompletedEventArgs, sets this delegate apart from its
''' neighbours. Delegate types are still distinct, so an instance of one CallbackHandler type cannot
''' be stored in a variable of another, even when both have the same parameter list.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler02(ByVal sender As Object, ByVal e As RegisterSatelliteCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler03(ByVal sender As Object, ByVal e As CreateProjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler04(ByVal sender As Object, ByVal e As RegisterSatelliteSerialKeyCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler05(ByVal sender As Object, ByVal e As CreateTrainingProjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler06(ByVal sender As Object, ByVal e As RegisterTellMeCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler07(ByVal sender As Object, ByVal e As DeleteProjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler08(ByVal sender As Object, ByVal e As SatelliteSerialIsValidForRegisterCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler09(ByVal sender As Object, ByVal e As IntCompletedArgs)

''' <summary>
''' Names IntegerCompletedArgs, while CallbackHandler09 names IntCompletedArgs. Choose the delegate
''' whose args type matches what the raising event declares, because the two delegates are separate
''' types and cannot be swapped.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler10(ByVal sender As Object, ByVal e As IntegerCompletedArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler11(ByVal sender As Object, ByVal e As ServerInfoCompletedArgs)

''' <summary>
''' Several boolean-result delegates sit side by side: this one with BoolCompletedArgs, and later
''' ones with BoolResultCompletedEventArgs, BooleanResultCompletedEventArgs and
''' BooleanResultAsyncCompletedEventArgs. Match the delegate to the event being handled, since each
''' is its own type.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler12(ByVal sender As Object, ByVal e As BoolCompletedArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler13(ByVal sender As Object, ByVal e As NumberCompletedArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler14(ByVal sender As Object, ByVal e As StringResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler15(ByVal sender As Object, ByVal e As DataTableResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler16(ByVal sender As Object, ByVal e As BoolResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler17(ByVal sender As Object, ByVal e As IntegerResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler18(ByVal sender As Object, ByVal e As FlagResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler19(ByVal sender As Object, ByVal e As LicenseInfoResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler20(ByVal sender As Object, ByVal e As TextResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler21(ByVal sender As Object, ByVal e As ClientInfoResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler22(ByVal sender As Object, ByVal e As ValueTextResultCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler23(ByVal sender As Object, ByVal e As TableResultCompletedEventArgs)

''' <summary>
''' ProjectInfoCompletedEventArgs, ProjectInfoCompletedEventArgs2 and ProjectInfoCompletedEventArgs3
''' are three different type names, bound to CallbackHandler24, 25 and 27. The numeric suffix is
''' just part of each name, so a handler must name the exact one its event passes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler24(ByVal sender As Object, ByVal e As ProjectInfoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler25(ByVal sender As Object, ByVal e As ProjectInfoCompletedEventArgs2)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler26(ByVal sender As Object, ByVal e As SatelliteSerialKeyInfoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler27(ByVal sender As Object, ByVal e As ProjectInfoCompletedEventArgs3)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler28(ByVal sender As Object, ByVal e As SerialKeyInfoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler29(ByVal sender As Object, ByVal e As GetTellMeProjectsCompletedEventArgs)

''' <summary>
''' The args type is written with its full mx.com.minetra.www path. It therefore resolves to that
''' namespace's SatelliteInfoCompletedEventArgs whatever Imports the file has, and this line must
''' follow if that type moves.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler30(ByVal sender As Object, ByVal e As mx.com.minetra.www.SatelliteInfoCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler31(ByVal sender As Object, ByVal e As GetVersionByLicenseAndProjectCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler32(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

''' <summary>
''' Handler for RecibeCFD completions. Its GeneratedCodeAttribute carries a different tool version
''' string from the rest; that string is metadata only and does not change how the delegate binds.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.3062.0")>
Public Delegate Sub CallbackHandler33(ByVal sender As Object, ByVal e As RecibeCFDCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler34(ByVal sender As Object, ByVal e As ListasRFCCompletedEventArgs)

''' <summary>
''' IntegerResultEventArgs, without "Completed", is a separate type from the
''' IntegerResultCompletedEventArgs used by CallbackHandler17, so the two delegates are not
''' interchangeable.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler35(ByVal sender As Object, ByVal e As IntegerResultEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler36(ByVal sender As Object, ByVal e As LoadBlacklistIndividualCompletedEventArgs)

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler37(ByVal sender As Object, ByVal e As BooleanResultCompletedEventArgs)

''' <summary>
''' Last of the boolean-result variants; it takes BooleanResultAsyncCompletedEventArgs rather than
''' the BooleanResultCompletedEventArgs of CallbackHandler37.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0")>
Public Delegate Sub CallbackHandler38(ByVal sender As Object, ByVal e As BooleanResultAsyncCompletedEventArgs)
