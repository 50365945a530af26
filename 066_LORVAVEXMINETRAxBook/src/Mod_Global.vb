' Holds a shared configuration field and opens resources embedded in the executing assembly.
Imports System.IO

Imports LORVAVEX.MINETRA.xBook.MINETRALogic

Imports LORVAVEX.MINETRA.xBook.MINETRA
Imports LORVAVEX.EVRERA.BusinessLayer
Imports LORVAVEX.EVRERA.[GLOBAL]


Public Module Mod_Global


    Public gConfig As CLS_Config99

    Public Function GetResourceStream(ByVal ResourceName As String) As Stream
        Dim resourceStream As Stream = Nothing
        Try
            Dim BaseName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
            ' Names resolve as AssemblyName.ResourceName, so assembly App and logo.png give
            ' App.logo.png; an unmatched name returns Nothing.
            resourceStream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(String.Format("{0}.{1}", BaseName, ResourceName))
        Catch ex As Exception
            ' An error shows a message box, and the method then returns Nothing.
            MessageBox.Show(String.Format("cargar archivo asociado a la clase: {0}", ex.Message))
        End Try
        Return resourceStream
    End Function


End Module
