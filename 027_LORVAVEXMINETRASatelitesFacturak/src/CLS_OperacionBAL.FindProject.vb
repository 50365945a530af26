' Resolves a project's ebook database from a deserialized project list, and derives the next folio
' number from a control number. The lookup takes a project Id from the general configuration,
' falling back to the configured project code when that Id is zero. It returns either a bare
' database name or a full connection string. The folio routine strips a fixed-length prefix,
' chosen by vendor and control type, before parsing. The two methods share no state.
Imports LORVAVEX.MINETRA.CoreFoundation
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports System.Data.SqlClient
Imports CFDLib.Entities
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.Common.Mappers
Imports LORVAVEX.EVRERA
Imports CFDLib
Imports LORVAVEX.EVRERA.Services
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports CryptoLib

Partial Public Class CLS_OperacionBAL

    ''' <summary>
    ''' Any exception is swallowed, so Nothing comes back on failure, on a missing or empty list, or
    ''' for a Proyecto other than SINF or GUARDATA.
    ''' </summary>
    Public Function FindProjectSinfGuardata(ByVal Proyecto As String) As String
        Dim projectList As List(Of CLS_ProjectInfo)
        Dim _proyecto As String
        Dim _d As String = Nothing

        Try


            projectList = New CLS_Project().DeserializeProjects
            If projectList Is Nothing Then
                Exit Function
            End If
            If projectList.Count > 0 Then
                _proyecto = Proyecto
                Select Case _proyecto
                    Case "SINF"
                        ' The loop never exits early, so if several projects share the Id, the
                        ' last match wins.
                        For Each p As CLS_ProjectInfo In projectList
                            If gGeneralConfig.IdSINFProject = 0 Then
                                If p.Id = CDbl(CONFIG.ProjectCode) Then
                                    _d = p.EbookDatabase
                                End If
                            Else
                                If p.Id = gGeneralConfig.IdSINFProject Then
                                    _d = p.EbookDatabase
                                End If
                            End If
                        Next
                    ' Unlike SINF, which yields only the database name, this case builds a
                    ' connection string from the matching project's server, user, password and
                    ' database.
                    Case "GUARDATA"
                        For Each p As CLS_ProjectInfo In projectList
                            If gGeneralConfig.IdGuardataProject = 0 Then
                                If p.Id = CDbl(CONFIG.ProjectCode) Then
                                    _d = SqlHelper.BuildSQLConnectionString(p.EbookServer, p.EbookUser, p.EbookPassword, p.EbookDatabase)
                                End If
                            Else
                                If p.Id = gGeneralConfig.IdGuardataProject Then
                                    _d = SqlHelper.BuildSQLConnectionString(p.EbookServer, p.EbookUser, p.EbookPassword, p.EbookDatabase)
                                End If
                            End If
                        Next
                End Select
            End If
        Catch
        End Try
        Return _d
    End Function

    ''' <summary>
    ''' Vendor and control codes are compared after trimming and upper-casing; an unrecognized
    ''' vendor leaves fe.NextFolio unchanged.
    ''' </summary>
    Private Sub GetNextFolio(ByVal cVendor As String, ByVal cCtrl As String, ByVal fe As FoliosEntity, ByVal oCtrl As CLS_OperacionInfo)
        Dim _v As String = cVendor.Trim.ToUpper
        Dim _ctrl As String

#Region "Facturak"
        Const vFacturak As String = "SECFACTURAK"
        Const vFacturak_FCIA As String = "SECFACTURAK_FCIA"
#End Region

        Const vProcnasaNext As String = "PROCNASA_NEXT"
        Const vProcnasaMax As String = "PROCNASA_MAX"

        Select Case _v
            Case vFacturak
                Select Case cCtrl.Trim.ToUpper
                    Case "FCIA"
                        ' Val parses the leading digits after the prefix: for example, a control
                        ' number of "F0042" gives Substring(1) = "0042" and a folio of 42. A
                        ' control number shorter than the prefix makes Substring throw.
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(1))
                    Case "ARR"
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(3))
                    Case Else
                        ' With no known prefix, the whole control number is assigned unchanged.
                        fe.NextFolio = oCtrl.NumeroControl
                End Select

            Case vFacturak_FCIA
                _ctrl = cCtrl.Trim.ToUpper
                Select Case _ctrl
                    Case "AVN_FCIA"
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(1))
                    Case "AVN_AERO"
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(3))
                    Case "AVN_ARRE"
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(2))
                    Case "ALOJAMIENTO"
                        fe.NextFolio = Val(oCtrl.NumeroControl.Substring(4))
                    Case Else
                        fe.NextFolio = oCtrl.NumeroControl
                End Select

            Case vProcnasaNext, vProcnasaMax
                fe.NextFolio = oCtrl.NumeroControl
        End Select
    End Sub

End Class
