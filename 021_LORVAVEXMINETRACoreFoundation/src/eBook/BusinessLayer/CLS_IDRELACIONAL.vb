' Static entry points that copy their integer arguments and forward them to the GUARDAR_ and
' ACTUALIZAR_ routines of eBook.CLS_IDRELACIONAL, with Update also passing cve_enc. Any exception
' is written to the console with the failing method's name and is not rethrown. Callers therefore
' get no sign that a save or update failed.
Namespace eBook.BusinessLayer

    ''' <summary>
    ''' Summary description for CLS_IDRELACIONAL
    ''' </summary>
    Public Class CLS_IDRELACIONAL
        Public Shared Sub Save(ByVal cve_bloq As Integer, ByVal num_doc As Integer)
            Try
                Dim _cve_bloq As Integer = cve_bloq
                Dim _num_doc As Integer = num_doc
                LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_IDRELACIONAL.GUARDAR_(_cve_bloq, _num_doc)
            Catch ex As Exception
                Console.WriteLine("Error en rutina " & ex.TargetSite.Name & ". Detalle :" & ex.Message)
            End Try
        End Sub

        Public Shared Sub Update(ByVal cve_bloq As Integer, ByVal num_doc As Integer, ByVal cve_enc As Integer)
            Try
                Dim _cve_bloq As Integer = cve_bloq
                Dim _num_doc As Integer = num_doc
                Dim _cve_enc As Integer = cve_enc
                LORVAVEX.MINETRA.CoreFoundation.eBook.CLS_IDRELACIONAL.ACTUALIZAR_(_cve_bloq, _num_doc, _cve_enc)
            Catch ex As Exception
                Console.WriteLine("Error en rutina " & ex.TargetSite.Name & ". Detalle :" & ex.Message)
            End Try
        End Sub
    End Class
End Namespace
