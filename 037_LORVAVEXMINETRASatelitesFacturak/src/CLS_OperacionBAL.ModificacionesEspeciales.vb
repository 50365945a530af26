' Sets a folio entity's next folio from an operation's control number, using rules chosen by
' issuer RFC and then series. Listed prefixed series drop their prefix before Val reads the
' number, while issuers not listed leave the folio unchanged.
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

    Private Sub GetModificacionesEspecialesXCliente(RFCEmisor As String, Serie As String, mLorvavexFolios As FoliosEntity, OperacionInfo As CLS_OperacionInfo)
        Const iRFCClienteA As String = "XAA010101AB1"
        Const iRFCClienteB As String = "XBB020202CD2"
        Const iRFCClienteC As String = "XCC030303EF3"
        Const iRFCClienteD As String = "XDD040404GH4"

        ' Trimming and upper-casing first means padded or lower-case RFCs and series still match.
        Select Case RFCEmisor.Trim.ToUpper

            Case iRFCClienteA
                Select Case Serie.Trim.ToUpper
                    Case "F"
                        ' Substring skips as many characters as the series prefix has, so "F00125"
                        ' gives Val("00125") = 125. Val stops at the first non-numeric character
                        ' and yields 0 if none lead.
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
                        ' A control number shorter than four characters makes Substring throw
                        ' here.
                        mLorvavexFolios.NextFolio = Val(OperacionInfo.NumeroControl.Substring(4))
                    Case Else
                        mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl
                End Select

            ' These two issuers take the control number unchanged, whatever the series.
            Case iRFCClienteC, iRFCClienteD
                mLorvavexFolios.NextFolio = OperacionInfo.NumeroControl

        End Select

    End Sub

End Class
