' Turns a CFD comprobante, read either from a file path or from an XML string, into the entity
' object for the version given. Both loaders choose a version-specific Comprobante type from the
' trimmed version string. A version with no matching case returns Nothing. Any error is written to
' the console and rethrown as a new Exception that carries only the message. ImportCFD passes its
' arguments on to ImportCfdEx and reports whether that call returned an object.
Imports System.Web.Services
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Namespace BusinessLayer.Interfaces
Partial Public Class CLS_ImportCFDBAL

    Public Function LoadComprobante(ByVal FileName As String, ByVal Version As String) As Object

        Dim objRet As Object = Nothing

        Try

            ' Trimming lets " 3.3 " match "3.3". A Nothing Version fails inside the Try, so it
            ' also arrives as the wrapped exception.
            Select Case Version.Trim
                Case "2.0"

                    objRet = EntityObjects.cfdv2.Comprobante.LoadFromFile(FileName)

                Case "2.2"

                    objRet = EntityObjects.cfdv2_2.Comprobante.LoadFromFile(FileName)

                Case "3.0"

                    objRet = EntityObjects.cfdv3.Comprobante.LoadFromFile(FileName)


                Case "3.2"

                    objRet = EntityObjects.cfdv3_2.Comprobante.LoadFromFile(FileName)

                Case "3.3"

                    objRet = EntityObjects.cfdv3_3.Comprobante.LoadFromFile(FileName)


            End Select

        Catch ex As Exception
            Dim SOS As String = String.Format("Ocurrió el siguiente error al intentar procesar el comprobante {0}", ex.Message)
            Console.WriteLine(SOS)
            ' Callers get only the formatted message. The original exception is not attached as an
            ' inner exception.
            Dim MyCustomEx As New Exception(SOS)
            Throw MyCustomEx
        End Try

        Return objRet

    End Function


    ''' <summary>
    ''' Same version dispatch as LoadComprobante, but it deserializes XML text already in memory
    ''' instead of reading a file.
    ''' </summary>
    Public Function LoadComprobante2(ByVal xml As String, ByVal Version As String) As Object

        Dim objRet As Object = Nothing

        Try

            Select Case Version.Trim
                Case "2.0"

                    objRet = EntityObjects.cfdv2.Comprobante.Deserialize(xml)

                Case "2.2"

                    objRet = EntityObjects.cfdv2_2.Comprobante.Deserialize(xml)

                Case "3.0"

                    objRet = EntityObjects.cfdv3.Comprobante.Deserialize(xml)


                Case "3.2"

                    objRet = EntityObjects.cfdv3_2.Comprobante.Deserialize(xml)

                Case "3.3"

                    objRet = EntityObjects.cfdv3_3.Comprobante.Deserialize(xml)


            End Select

        Catch ex As Exception
            Dim SOS As String = String.Format("Ocurrió el siguiente error al intentar procesar el comprobante {0}", ex.Message)
            Console.WriteLine(SOS)
            Dim MyCustomEx As New Exception(SOS)
            Throw MyCustomEx
        End Try

        Return objRet

    End Function


    Public Function ImportCFD(ByVal XMLPath As String, ByVal Version As String, ByVal Row As DataRow, Optional ByVal Sucursal As String = "1", Optional ByVal isForCFDExt2FE As Boolean = False, Optional ByVal FormForImportProcess As System.Windows.Forms.Form = Nothing) As Boolean
        ' Returns True exactly when ImportCfdEx returns something other than Nothing.
        Return CBool(IIf(ImportCfdEx(XMLPath, Version, Row, Sucursal, isForCFDExt2FE, FormForImportProcess) IsNot Nothing, True, False))
    End Function

End Class
End Namespace
