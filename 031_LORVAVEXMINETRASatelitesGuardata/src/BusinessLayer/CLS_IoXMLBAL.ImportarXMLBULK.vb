Imports System.IO
Imports LORVAVEX.EVRERA.BackgroundTask

Namespace BusinessLayer
    Partial Public Class CLS_IoXMLBAL

        ''' <summary>
        ''' Imports the XML files of a company's folder (the Guardata program's database migration): the
        ''' multi-company bulk import, every file taken as not cancelled; the files imported and those that failed
        ''' are left in ListXMLImport and ListXMLError, the run in BitacoraInfo.
        ''' </summary>
        Public Sub ImportarXMLBULK(ByVal Callback As CLS_BackgroundCallBack, ByVal Files As List(Of FileInfo), ByVal MoveXML As Boolean, Optional ByVal ShowAll As Boolean = True)
            ImportarXMLBULKAndStatusMultiEmpresa(Callback, Files.ToDictionary(Function(f) f, Function(f) "0"), MoveXML, ShowAll)
        End Sub

    End Class
End Namespace
