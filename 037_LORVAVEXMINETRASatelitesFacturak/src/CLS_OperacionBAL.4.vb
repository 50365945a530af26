#Region "Imports"
Imports LORVAVEX.EVRERA
Imports LORVAVEX.EVRERA.GLOBAL
Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.MINETRA
Imports Scisa.eFact.SDK
Imports CFDLib.Entities
Imports ClosedXML.Excel
Imports LORVAVEX.MINETRA.CoreFoundation.CryptoManager.CryptoSettings
#End Region

Partial Public Class CLS_OperacionBAL

    Public Function FindProjectSinfGuardata(Proyecto As String) As String

        Dim mConnString As String = Nothing
        Try
            Dim productManager As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
            Dim products = productManager.DeserializeProjects()

            If products IsNot Nothing AndAlso products.Count > 0 Then
                Select Case Proyecto
                    ' Sinf returns only the database name. Guardata returns a full connection
                    ' string built from server, user and password.
                    Case "Sinf"
                        ' The loop does not stop on a match, so if several entries share the id,
                        ' the last one wins.
                        For Each info As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In products
                            ' An id of 0 means no linked project is set, so the current project's
                            ' own entry is used.
                            If MOD_General.gGeneralConfig.IdSINFProject = 0 Then
                                If info.Id = CONFIG.ProjectCode Then mConnString = info.EbookDatabase
                            Else
                                If info.Id = MOD_General.gGeneralConfig.IdSINFProject Then mConnString = info.EbookDatabase
                            End If
                        Next
                    Case "Guardata"
                        For Each info As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo In products
                            If MOD_General.gGeneralConfig.IdGuardataProject = 0 Then
                                If info.Id = CONFIG.ProjectCode Then mConnString = SqlHelper.BuildSQLConnectionString(info.EbookServer, info.EbookUser, info.EbookPassword, info.EbookDatabase)
                            Else
                                If info.Id = MOD_General.gGeneralConfig.IdGuardataProject Then mConnString = SqlHelper.BuildSQLConnectionString(info.EbookServer, info.EbookUser, info.EbookPassword, info.EbookDatabase)
                            End If
                        Next
                End Select
            End If

        Catch ex As Exception
            ' On any failure, returns whatever was found before it, or Nothing.
            Return mConnString

        End Try

        Return mConnString

    End Function

    ''' <summary>
    ''' Issuers not listed leave NextFolio unchanged.
    ''' </summary>
    Private Sub GetModificacionesEspecialesXCliente(RFCEmisor As String, Serie As String, mLorvavexFolios As FoliosEntity, OperacionInfo As CLS_OperacionInfo)
        Const iRFCClienteA As String = "XAA010101AB1"
        Const iRFCClienteB As String = "XBB020202CD2"
        Const iRFCClienteC As String = "XCC030303EF3"
        Const iRFCClienteD As String = "XDD040404GH4"

        ' Trimming and upper-casing make the match ignore case and padding.
        Select Case RFCEmisor.Trim.ToUpper

            Case iRFCClienteA
                Select Case Serie.Trim.ToUpper
                    Case "F"
                        ' Val reads only the leading number after the prefix, so "F123" gives 123
                        ' and a non-numeric rest gives 0. Substring throws if NumeroControl is
                        ' shorter than the prefix.
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(1))
                    Case "CRF"
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(3))
                    Case Else
                        mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                End Select

            Case iRFCClienteB
                Select Case Serie.Trim.ToUpper
                    Case "V"
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(1))
                    Case "NCV"
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(3))
                    Case "MV"
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(2))
                    Case "CRMV"
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(4))
                    Case Else
                        mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                End Select

            ' These issuers keep the whole control number for every series.
            Case iRFCClienteC, iRFCClienteD
                mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl

        End Select

    End Sub

End Class
