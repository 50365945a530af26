' The completion data of the licence and document-receipt services' asynchronous calls that
' LicenseSoapClient and DocReciboSoapClient raise and that were missing: each holds the call's result.

<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),
 System.Diagnostics.DebuggerStepThroughAttribute()>
Public MustInherit Class ServiceCompletedEventArgs(Of T)
    Inherits System.ComponentModel.AsyncCompletedEventArgs

    Private ReadOnly results() As Object

    Protected Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub

    Public ReadOnly Property Result() As T
        Get
            Me.RaiseExceptionIfNecessary()
            Return CType(Me.results(0), T)
        End Get
    End Property
End Class

Public NotInheritable Class CreateDemoLicenseCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of mx.com.minetra.www.CLS_LicenseInfo)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class RegisterSatelliteCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Long)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class CreateProjectCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Integer)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class RegisterSatelliteSerialKeyCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Boolean)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class CreateTrainingProjectCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Integer)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class RegisterTellMeCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Long)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class DeleteProjectCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Boolean)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class SatelliteSerialIsValidForRegisterCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class GetTellMeProjectsCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of mx.com.minetra.www.CLS_ProjectTellMeInfo())
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class GetVersionByLicenseAndProjectCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of System.Data.DataTable)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class HelloWorldCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class RecibeCFDCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class ListasRFCCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of String())
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class

Public NotInheritable Class LoadBlacklistIndividualCompletedEventArgs
    Inherits ServiceCompletedEventArgs(Of Integer)
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(results, exception, cancelled, userState)
    End Sub
End Class
