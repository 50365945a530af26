Imports LORVAVEX.MINETRA.Satelites.Facturak.DataLayer
Imports LORVAVEX.MINETRA.Satelites.Facturak.EntityObjects

Namespace BusinessLayer

    Partial Class CLS_AddendaTypeBAL

        ''' <summary>
        ''' The addenda types the satellite's addenda classes name (their AddendaTypeCode): each one
        ''' the book lacks is stored, with its code as description.
        ''' </summary>
        Public Shared Sub VerifyData()
            Dim dao As New CLS_AddendaTypeDAO
            For Each code As String In {Addendas.CLS_AddendaComexBAL.AddendaTypeCode, Addendas.CLS_AddendaSantanderBAL.AddendaTypeCode,
                                        Addendas.CLS_AddendaLiverpoolBAL.AddendaTypeCode, Addendas.CLS_AddendaQualitasBAL.AddendaTypeCode,
                                        Addendas.CLS_AddendaRaltenoBAL.AddendaTypeCode, Addendas.CLS_AddendaDalvolioBAL.AddendaTypeCode,
                                        Addendas.CLS_AddendaAHMSABAL.AddendaTypeCode, Addendas.CLS_AddendaJalvaviaBAL.AddendaTypeCode,
                                        Addendas.CLS_AddendaVolkswagenBAL.AddendaTypeCode, Addendas.CLS_AddendaArcelorMittalBAL.AddendaTypeCode,
                                        Addendas.CLS_AddendaWellarioBAL.AddendaTypeCode, Addendas.CLS_AddendaSupernetoBAL.AddendaTypeCode}
                If dao.GetEntityObject(code) Is Nothing Then
                    dao.Insert(New CLS_AddendaTypeInfo With {.Code = code, .Description = code})
                End If
            Next
        End Sub

        ''' <summary>The addenda type with that id, or Nothing.</summary>
        Public Function GetAddendaType(ByVal Id As Integer) As CLS_AddendaTypeInfo
            Return dq.GetEntityObject(Id)
        End Function

    End Class

    Partial Class CLS_SucursalBAL

        ''' <summary>The company's branch field (Sucursal) takes the branches' help, when the company's book holds that field.</summary>
        Public Sub VerifyCompanyHelpInFieldSucursal()
            CoreFoundation.eBook.BusinessLayer.DefaultBooks.DefaultBookStructure.SetFieldHelp(CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL.BookName, "Sucursal", dq.GetSucursalHelp())
        End Sub

    End Class

End Namespace
