Namespace DataLayer.Interfaces

    Partial Public Class CLS_XmlCfdV22
        ''' <summary>The interface creates its readers on the connection of the source database.</summary>
        Public Sub New(ByVal ConnString As String)
            MyBase.New(ConnString)
        End Sub
    End Class

    ''' <summary>
    ''' The CFDI 3.2 files' interface, which the first commit names but lacks: it imports the files of
    ''' the input folder through the CFD 2.2 reader, whose fields the 3.2 files share.
    ''' </summary>
    Public Class CLS_XmlCfdV32
        Inherits CLS_XmlCfdV22

        Public Sub New(ByVal ConnString As String)
            MyBase.New(ConnString)
        End Sub
    End Class

End Namespace
