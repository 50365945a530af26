Imports System.Windows.Forms

Imports LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects

Imports LORVAVEX.EVRERA.DataAccess
Imports LORVAVEX.EVRERA.[GLOBAL]

Partial Public Class xBook

    ''' <summary>
    ''' Checks the text in target's active control against saved records of owner's book type; True
    ''' accepts the entry.
    ''' </summary>
    Private Shared Function CheckBookNumber(ByVal owner As System.Object, ByVal target As System.Object) As Boolean
        Try
            Dim xKode As String = CStr(target.ActiveControl.Text)
            Dim xNilai As Integer
            Try
                xNilai = Convert.ToInt32(owner.DataSource.Current.Validated) '--check is enter under normal sitution or validated
            Catch ex As Exception
                xNilai = 0
            End Try

            Try
                ' Empty text or a lone "-" means no number, so nothing is checked.
                If (xKode = String.Empty Or xKode.Trim = "-") Then Return True          '--Cek terlebih dahulu keadaan syntax

                If (xKode.ToUpper.StartsWith("@*", StringComparison.Ordinal)) Then Return True      '-- penanganan untuk jenis nomor yang berawalan @*

                ' Text shorter than a prefix simply does not match it and goes on to the
                ' database checks.
                If (xKode.ToUpper.StartsWith("= UK=", StringComparison.Ordinal)) Then Return True      '-- penanganan untuk jenis nomor yang berawalan = UK=
            Catch
                Return True
            End Try

            Dim xBook As New CLS_Book
            Dim xInfo As CLS_BookInfo = xBook.GetBook(owner.BookType)

            Dim xStr As String
            If IsNumeric(xKode.Substring(0, 1)) Then
                ' Doubling single quotes keeps the typed text inside the SQL string literals.
                xStr = String.Format("SELECT * FROM {0} AS K INNER JOIN {1} AS D ON D.KODENOTA = K.KODENOTA " & _
                                "WHERE NOTASATUAN = '{2}' AND KODE NOT LIKE '{3}'", xInfo.HeaderTableName, xInfo.DetailTableName, xKode.Replace("'", "''"), xKode.ToString.Replace("'", "''"))
            Else
                ' For "A123" this ignores rows whose KODE is '123A' or begins with 'A*'; only
                ' other uses of the unit note count as duplicates.
                xStr = String.Format("SELECT * FROM {0} AS K INNER JOIN {1} AS D ON D.KODENOTA = K.KODENOTA " & _
                            "WHERE NOTASATUAN = '{2}' AND KODE != '{3}{4}' AND KODE NOT LIKE '{4}*%'", xInfo.HeaderTableName, xInfo.DetailTableName, xKode.Replace("'", "''"), xKode.Substring(1).Replace("'", "''"), xKode.Substring(0, 1).Replace("'", "''")) '--Ambil data detail untuk url SQL Command yaitu kode nota satuan
            End If

            Dim xDt As DataTable = New DataTable
            xDt = SqlHelper.ExecuteDatatable(xStr, CONFIG.SystemConnectionString)
            If xDt.Rows.Count > 0 Then
                MessageBox.Show(String.Format("Kode sudah pernah digunakan di dalam Nomor {0} pada Jenis {1}.", xDt.Rows(0).Item("NOMOR").ToString, xDt.Rows(0).Item("JENIS").ToString))
                Return False
            End If

            Dim xStr1 As String
            ' Placeholder {1} is unused, so this reads the header table only; {3}{4} rebuilds the
            ' code with its first character moved to the end, as above.
            xStr1 = String.Format("SELECT * FROM {0} WHERE NotaSatuan = '{2}' AND Kode != '{3}{4}' AND Kode LIKE '{4}*%'", xInfo.HeaderTableName, xInfo.DetailTableName, xKode.Replace("'", "''"), xKode.Substring(1).Replace("'", "''"), xKode.Substring(0, 1).Replace("'", "''"))

            Dim kt1 As DataTable = New DataTable
            kt1 = SqlHelper.ExecuteDatatable(xStr1, CONFIG.SystemConnectionString)
            If kt1.Rows.Count > 0 Then
                ' The first matching row's Validated must equal the current record's value (0 when
                ' it could not be read); any mismatch blocks the entry.
                If xNilai <> Convert.ToInt32(kt1.Rows(0).Item("Validated").ToString) Then
                    MessageBox.Show(String.Format("Dalam penggunaan angka Order, untuk Jenis Pekerjaan ini hanya dapat diisi dengan range angka " & _
                                                  "0 (Misal untuk Contract Change Order) atau yang lebih besar {0} (Misal untuk Order/ Invoice.)", kt1.Rows(0).Item("Validated").ToString))
                    Return False
                End If
            End If

            ' The editor receives the number only after both lookups pass.
            Dim xEditor As Object = owner.EditingControl
            xEditor.SetValue("Nomor", xKode)
            Return True
        Catch e As Exception
            MsgBox(String.Format("Terjadi Kesalahan pada saat melakukan proses Checking Nomor Detail! {0}", e.Message))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits the row's NOMOR into JENIS and KODE, rejects codes already used or outside the
    ''' allowed Validated range, then fills the row from the master table.
    ''' </summary>
    Private Shared Function ValidateGridEntry(ByVal owner As System.Object, ByVal target As System.Object) As Boolean
        Try
            Dim xDGV As DataGridView
            Try
                xDGV = CType(target, DataGridView)                                   '--DataGridView beserta sejumlah baris
            Catch
                ' Anything that is not a DataGridView is accepted without checks.
                Return True
            End Try

            Dim xTrim As String = IIf(IsDBNull(xDGV.CurrentRow.Cells("NOMOR").Value), String.Empty, xDGV.CurrentRow.Cells("NOMOR").Value)    '--Baca nilai Nomor Detail dan buang spasi yang tidak diperlukan
            ' Both cells are reset first so values from the previous entry never survive the split
            ' below.
            xDGV.CurrentRow.Cells("JENIS").Value = String.Empty                                 '--Jenis minor berpola angka dan 
            xDGV.CurrentRow.Cells("KODE").Value = 0                                      '--Kode minor berpola angka

            If IsNumeric(xTrim) OrElse xTrim = String.Empty Then                                        '--Jika Nomor Detail berpola angka maka
                xDGV.CurrentRow.Cells("KODE").Value = xTrim                               '--Nomor Detail Minor  diambil Spasi yang tidak diperlukan
            Else
                ' "B45" gives JENIS "B" and KODE "45"; a purely numeric "45" leaves JENIS empty.
                xDGV.CurrentRow.Cells("JENIS").Value = xTrim.Substring(0, 1)              '--Jenis Minor berpola Alphabet dan 
                xDGV.CurrentRow.Cells("KODE").Value = xTrim.Substring(1)                  '--Kode Minor berpola Angka
            End If

            Dim xStr As String = xDGV.CurrentRow.Cells("KODE").Value
            Dim xInfo As CLS_BookInfo

            Dim xNilai As Integer
            Try
                xNilai = Convert.ToInt32(owner.DataSource.Current.Validated) '--check is enter under normal sitution or validated
            Catch ex As Exception
                xNilai = 0
            End Try

            ' A lone letter such as "B" leaves KODE empty and is accepted here unchecked.
            If (xStr = String.Empty) Or (xStr.Trim = "-") Then Return True

            Dim xBook As New CLS_Book
            xInfo = xBook.GetBook(owner.BookType)                                  '--Ambil data informasi TabelHeader, TabelDetail, Judul Halaman, Jenis BookNya untuk url SQL Script
            ' NOTASATUAN is matched against the part after the letter, and rows whose KODE equals
            ' the letter are ignored.
            Dim xStrDetail As String = String.Format("SELECT * FROM {0} AS K INNER JOIN {1} AS D ON D.KODENOTA = K.KODENOTA " & _
                                "WHERE NOTASATUAN = '{2}' AND KODE != '{3}'", xInfo.HeaderTableName, xInfo.DetailTableName, xStr.Replace("'", "''"), Convert.ToString(xDGV.CurrentRow.Cells("JENIS").Value).Replace("'", "''"))           '--Ambil data detail untuk url SQL Command yaitu kode nota satuan
            Dim xDt As DataTable = New DataTable                                             '--Cek Detail apakah Nomor Bukti Pembayaran sudah pernah dipakai dalam kodenota yang sama
            xDt = SqlHelper.ExecuteDatatable(xStrDetail, CONFIG.SystemConnectionString)
            If xDt.Rows.Count > 0 Then
                MessageBox.Show(String.Format("Kode sudah pernah digunakan di dalam Nomor {0} pada Jenis {1}.", xDt.Rows(0).Item("NOMOR").ToString, xDt.Rows(0).Item("JENIS").ToString))
                Return False
            End If

            Dim xStrDetail1 As String = String.Format("SELECT * FROM {0} AS K INNER JOIN {1} AS D ON D.KODENOTA = K.KODENOTA " & _
                                "WHERE NOTASATUAN = '{2}' AND KODE != '{3}' AND KODE LIKE '{3}*%'", xInfo.HeaderTableName, xInfo.DetailTableName, xStr.Replace("'", "''"), Convert.ToString(xDGV.CurrentRow.Cells("JENIS").Value).Replace("'", "''")) '--Ambil data detail untuk url SQL Command yaitu kode nota satuan
            Dim kt1 As DataTable = New DataTable

            kt1 = SqlHelper.ExecuteDatatable(xStrDetail1, CONFIG.SystemConnectionString)

            If kt1.Rows.Count > 0 Then
                If xNilai <> Convert.ToInt32(kt1.Rows(0).Item("Validated").ToString) Then
                    MessageBox.Show(String.Format("Dalam penggunaan angka Order, untuk Jenis Pekerjaan ini hanya dapat diisi dengan range angka " & _
                                                  "0 (Misal untuk Contract Change Order) atau yang lebih besar {0} (Misal untuk Order/ Invoice.)", kt1.Rows(0).Item("Validated").ToString))
                    Return False
                End If
            End If

            ' The result of LoadRowSettings is ignored, so the entry is accepted even when no
            ' master row is found for NAMA.
            Call LoadRowSettings(owner, target)
            Return True
        Catch e As Exception
            MsgBox(String.Format("Terjadi Kesalahan pada saat melakukan proses Checking Nomor Detail! {0}", e.Message))
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Fills JENIS_, NAMA_ and FLAG of the current row from the master table mapped to JOBTYPE,
    ''' keyed by NAMA.
    ''' </summary>
    Private Shared Function LoadRowSettings(ByVal owner As System.Object, ByVal target As System.Object) As Boolean
        Try
            Dim xDGV As DataGridView
            Try
                xDGV = CType(target, DataGridView)
            Catch
                Return True
            End Try
            Dim xDT As DataTable
            Dim xYG As String()

            Dim xNota As String = IIf(IsDBNull(xDGV.CurrentRow.Cells("NAMA").Value), String.Empty, xDGV.CurrentRow.Cells("NAMA").Value) '--Baca Nama, nama bisa berbentuk string

            ' A blank NAMA leaves the row as it is and counts as success.
            If (xNota.Trim <> String.Empty) Then
                Dim xDtMapping As DataTable = SqlHelper.ExecuteDatatable("SELECT * FROM MASTER_MAPPINGTABLE WHERE TABLE_1 = 'JOBTYPE'", _
                                                                         CONFIG.SystemConnectionString)

                Dim xTableName As String = String.Empty
                If Not (xDtMapping Is Nothing) AndAlso (xDtMapping.Rows.Count > 0) Then
                    ' With no JOBTYPE mapping the table name stays empty, the query below fails
                    ' and the catch reports it.
                    If Not xDtMapping.Rows(0)("TABLE_2").ToString.Trim = String.Empty Then xTableName = xDtMapping.Rows(0)("TABLE_2").ToString.Trim
                End If

                '--Ambil data detail untuk url SQL Command yaitu kode kebaikan
                Dim xStr As String = String.Format("SELECT * FROM {0} WHERE KODE = '{1}'", xTableName, xNota.Replace("'", "''"))
                xDT = SqlHelper.ExecuteDatatable(xStr, CONFIG.SystemConnectionString)

                If (xDT.Rows.Count > 0) Then
                    ' Only FINALISASI "D" makes the narration editable; any other value locks FLAG
                    ' and overwrites it from the master row.
                    Dim xABC As Boolean = (xDT.Rows(0).Item("FINALISASI").ToString.Trim) = "D"          '--Jika D = Ditampilkan
                    xDGV.CurrentRow.Cells("FLAG").ReadOnly = Not xABC                                   '--Tentukan apakah Narasi bisa dituliskan atau tidak
                    xDGV.CurrentRow.Cells("JENIS_").Value = xDT.Rows(0).Item("JENIS_").ToString.Trim    '--Ambil Jenis Pekerjaan dan 
                    xDGV.CurrentRow.Cells("NAMA_").Value = xDT.Rows(0).Item("NAMA_").ToString.Trim      '--Ambil Nama Pekerjaan
                    If xABC = False Then

                        xDGV.CurrentRow.Cells("FLAG").Value = _
                            IIf(xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim <> String.Empty, _
                                xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim + " ", String.Empty) & _
                        xDT.Rows(0).Item("FLAG").ToString.Trim   '--Narasi diambil dari data master
                    Else

                        ' An editable but empty narration gets the default: NOMOR, a space, then
                        ' the master FLAG, for example "B45 Painting".
                        If IIf(IsDBNull(xDGV.CurrentRow.Cells("FLAG").Value), String.Empty, xDGV.CurrentRow.Cells("FLAG").Value) = String.Empty Then
                            xDGV.CurrentRow.Cells("FLAG").Value = _
                              IIf(xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim <> String.Empty, _
                                  xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim + " ", String.Empty) & _
                        xDT.Rows(0).Item("FLAG").ToString.Trim   '--Narasi diambil dari data master
                        Else
                            ' The old narration is split on "-" and only the second part is kept,
                            ' so NOMOR "B45" and "X - Painting - old" give "B45 Painting".
                            xYG = xDGV.CurrentRow.Cells("FLAG").Value.ToString.Trim.Split("-")       '--Jika sebelumnya sudah dituliskan narasi, simpan String tersebut kedalam Array dengan pemisah -
                            If IsNothing(xYG) Then
                                xDGV.CurrentRow.Cells("FLAG").Value = String.Empty                          '--Jika xYG adalah Nothing, maka kosongkan Narasi
                            ElseIf xYG.Count = 1 Then                                                         '--Jika Narasi sebelumnya tidak ada, isi dengan Narasi yang telah ditentukan
                                If Not xYG(0).Trim.StartsWith(xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim + " ", StringComparison.Ordinal) Then
                                xDGV.CurrentRow.Cells("FLAG").Value = _
                                    IIf(xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim <> String.Empty, _
                                        xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim + " ", String.Empty) & _
                        xYG(0).Trim      '--Ambil Narasi lama dan tambahkan Narasi yang telah ditentukan
                                End If
                            Else
                                xDGV.CurrentRow.Cells("FLAG").Value = _
                                    IIf(xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim <> String.Empty, _
                                        xDGV.CurrentRow.Cells("NOMOR").Value.ToString.Trim + " ", String.Empty) & _
                        xYG(1).Trim      '--Ambil Narasi lama dan tambahkan Narasi yang telah ditentukan
                            End If
                        End If
                    End If
                Else
                    ' No master row for NAMA leaves the row's cells unchanged and returns False.
                    Return False                                                                          '--Jika data tidak ditemukan
                End If
            End If
            Return True

        Catch ex As Exception
            MsgBox(String.Format("Prosedur Penentuan Jenis Item Detail gagal terjadi! Err. {0}", ex.Message))
            Return False
        End Try
    End Function

End Class
