Imports System.Threading
Imports LORVAVEX.EVRERA.BackgroundTask
Imports LORVAVEX.MINETRA.WinForms.Chk_Net.Classes

''' <summary>
''' The requirements the satellite installer checks before it downloads a product.
''' </summary>
Public Class SatelliteInstallerTests

    <Fact>
    Public Sub ConnectionRequirementFailsWithoutTheProductsService()
        Dim steps As New List(Of CLS_SatelliteInstaller.StatusVerifyStep)
        Dim reported As New ManualResetEventSlim(False)
        Dim callBack As New CLS_BackgroundCallBack()
        AddHandler callBack.GralCallBack, Sub(sender, e)
                                               SyncLock steps
                                                   steps.Add(CType(e.Response.Obj, CLS_SatelliteInstaller.StatusVerifyStep))
                                                   If steps.Count = 2 Then reported.Set()
                                               End SyncLock
                                           End Sub
        Dim processes As New CLS_SatelliteInstaller.CLS_Processes With {.CallBack = callBack}

        ' The products service's address is this machine, where no such service runs.
        Assert.True(processes.CheckConnection())
        Assert.True(reported.Wait(10000))

        Dim last = steps.Last()
        Assert.Equal(VerifySteps.Connection, last.CurrentStep)
        Assert.Equal(StatusStepType._Error, last.Status)
        Assert.Equal(check_internet_connection_PCL_ERROR, last.Message)
    End Sub

End Class
