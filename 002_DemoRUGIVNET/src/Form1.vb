''' <summary>
''' Runs a batch test of the RugCalcIV function in RugIV.dll against a fixed input file when Run is
''' clicked. The file is read one line at a time, and each line goes to the DLL with freshly reset
''' output variables. Two code fields cut from the record are then compared with the DLL's two
''' hierarchical results, and any mismatch counts as an error. One comma-separated line per record
''' goes to an output file, and a status label shows progress. The reader and writer are opened
''' before the loop and closed in a Finally block.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' The decorated alias follows the stdcall convention: 176 bytes is 44 parameters of four bytes
    ''' each on a 32-bit process, every one a string or by-reference pointer. Arguments bind by
    ''' position, so the order in any call must match this list exactly.
    ''' </summary>
    Private Declare Function RugCalcIV Lib "RugIV.dll" Alias "_RugCalcIV@176" (ByVal sMdsRecord As String, _
                ByVal sRehabType As String, ByVal sModel As String, ByRef nCmiArray As Double, _
                ByRef l_Mcare_short_stay As Long, ByVal sAI_code As String, ByRef i_adl_tot As Long, _
                ByRef l_depression As Long, ByRef l_rnursing_cnt As Long, ByRef i_ext_serv_level As Long, _
                ByRef l_sp_high_cond As Long, ByRef l_sp_low_cond As Long, ByRef l_cog_impair As Long, _
                ByRef l_beh_sympt As Long, ByRef l_ext_serv As Long, ByRef n_tot_rehab_min As Double, _
                ByRef i_tot_rehab_days As Long, ByRef i_rehab_type_5days As Long, _
                ByRef i_rehab_type_3days As Long, ByRef n_avg_rehab_min As Double, _
                ByRef l_rehab_ultra As Long, ByRef l_rehab_very As Long, ByRef l_rehab_high As Long, _
                ByRef l_rehab_medium As Long, ByRef l_rehab_low As Long, ByRef l_special_high As Long, _
                ByRef l_special_low As Long, ByRef l_clin_complex As Long, ByRef l_beh_cog As Long, _
                ByVal sRugHier As String, ByVal sRugMax As String, ByRef nRugHier As Long, _
                ByRef nRugMax As Long, ByRef nCmiValueHier As Double, ByRef nCmiValueMax As Double, _
                ByVal sRugHier_NT As String, ByVal sRugMax_NT As String, ByRef nRugHier_NT As Long, _
                ByRef nRugMax_NT As Long, ByRef nCmiValueHier_NT As Double, _
                ByRef nCmiValueMax_NT As Double, ByVal sRugsVersion As String, _
                ByVal sDllVersion As String, ByRef lError As Long) As Long

    ''' <summary>
    ''' End stops the whole application at once rather than just closing this form.
    ''' </summary>
    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        End
    End Sub
    ''' <summary>
    ''' Builds the file paths, clears the arrays, then loops over records, calling the DLL, counting
    ''' mismatches, writing a line and updating the status label for each.
    ''' </summary>
    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim dRet As Long
        Dim i As Integer
        Dim sSourceFileName As String
        Dim sDestFileName As String
        Dim io_Stream_Reader As System.IO.StreamReader
        Dim sRecord As String
        Dim io_Stream_Output As System.IO.StreamWriter
        Dim sSection As String
        Dim sRehabType As String
        ' Bounds 0 to 72 give 73 elements; only element 0 is passed, as the nCmiArray argument.
        Dim nDummy(72) As Double
        Dim sState As String
        Dim l_Mcare_short_stay As Long
        Dim sAI_code As String
        Dim i_adl_tot As Long
        Dim l_depression As Long
        Dim l_rnursing_cnt As Long
        Dim i_ext_serv_level As Long
        Dim l_sp_high_cond As Long
        Dim l_sp_low_cond As Long
        Dim l_cog_impair As Long
        Dim l_beh_sympt As Long
        Dim l_ext_serv As Long
        Dim n_tot_rehab_min As Double
        Dim i_tot_rehab_days As Long
        Dim i_rehab_type_5days As Long
        Dim i_rehab_type_3days As Long
        Dim n_avg_rehab_min As Double
        Dim l_rehab_ultra As Long
        Dim l_rehab_very As Long
        Dim l_rehab_high As Long
        Dim l_rehab_medium As Long
        Dim l_rehab_low As Long
        Dim l_special_high As Long
        Dim l_special_low As Long
        Dim l_clin_complex As Long
        Dim l_beh_cog As Long
        Dim sRugHier As String
        Dim sRugMax As String
        Dim nRugHier As Long
        Dim nRugMax As Long
        Dim nCmiValueHier As Double
        Dim nCmiValueMax As Double
        Dim sRugHier_NT As String
        Dim sRugMax_NT As String
        Dim nRugHier_NT As Long
        Dim nRugMax_NT As Long
        Dim nCmiValueHier_NT As Double
        Dim nCmiValueMax_NT As Double
        Dim sRugsVersion As String
        Dim sDLLVersion As String
        Dim lError As Long
        Dim sRUGVer As String
        Dim nTotalErrors As Integer

        ' Nothing in this handler turns the button back on, so Run works only once per launch of
        ' the form.
        cmdRun.Enabled = False

        ' Both files sit beside the executable, and their names are fixed.
        sSourceFileName = System.Windows.Forms.Application.StartupPath + "\Gp66_Reh_Other_Test_v3.txt"
        sDestFileName = System.Windows.Forms.Application.StartupPath + "\Gp66_Reh_Other_Test_v3_Out.txt"

        io_Stream_Reader = New System.IO.StreamReader(sSourceFileName)
        ' Passing False overwrites any earlier output file. Encoding.Default writes in the
        ' system's ANSI code page.
        io_Stream_Output = New System.IO.StreamWriter(sDestFileName, False, System.Text.Encoding.Default)

        Try
            For i = 0 To 72
                nDummy(i) = 0
            Next i

            nTotalErrors = 0
            ' The counter is reused as a 1-based record number, so the first line read is record
            ' 1.
            i = 0
            Do While Not (io_Stream_Reader.EndOfStream)
                sRecord = io_Stream_Reader.ReadLine
                i = i + 1
                lblStatus.Text = "Processing " & i
                sSection = "other"
                sRehabType = "66"
                ' Every output is reset before each call, so a value the DLL leaves untouched
                ' cannot carry over from the previous record.
                l_Mcare_short_stay = 0
                ' Strings are preset to spaces so each has the length the DLL writes into: three
                ' for codes, six for versions.
                sAI_code = Space(3)
                i_adl_tot = 0
                l_depression = 0
                l_rnursing_cnt = 0
                i_ext_serv_level = 0
                l_sp_high_cond = 0
                l_sp_low_cond = 0
                l_cog_impair = 0
                l_beh_sympt = 0
                l_ext_serv = 0
                n_tot_rehab_min = 0
                i_tot_rehab_days = 0
                i_rehab_type_5days = 0
                i_rehab_type_3days = 0
                n_avg_rehab_min = 0
                l_rehab_ultra = 0
                l_rehab_very = 0
                l_rehab_high = 0
                l_rehab_medium = 0
                l_rehab_low = 0
                l_special_high = 0
                l_special_low = 0
                l_clin_complex = 0
                l_beh_cog = 0
                sRugHier = Space(3)
                nRugHier = 0
                nCmiValueHier = 0.0
                sRugMax = Space(3)
                nRugMax = 0
                nCmiValueMax = 0.0
                sRugHier_NT = Space(3)
                nRugHier_NT = 0
                nCmiValueHier_NT = 0.0
                sRugMax_NT = Space(3)
                nRugMax_NT = 0
                nCmiValueMax_NT = 0.0
                sRugsVersion = Space(6)
                sDLLVersion = Space(6)
                lError = 0

                ' By position, "other" fills the DLL's second parameter and "66" its third. The
                ' later checks and output read only the two hierarchical codes and numbers, the
                ' ADL total, both version strings and lError.
                dRet = RugCalcIV(sRecord, sSection, sRehabType, nDummy(0), l_Mcare_short_stay, _
                    sAI_code, i_adl_tot, l_depression, l_rnursing_cnt, i_ext_serv_level, _
                    l_sp_high_cond, l_sp_low_cond, l_cog_impair, l_beh_sympt, l_ext_serv, _
                    n_tot_rehab_min, i_tot_rehab_days, i_rehab_type_5days, i_rehab_type_3days, _
                    n_avg_rehab_min, l_rehab_ultra, l_rehab_very, l_rehab_high, l_rehab_medium, _
                    l_rehab_low, l_special_high, l_special_low, l_clin_complex, l_beh_cog, _
                    sRugHier, sRugMax, nRugHier, nRugMax, nCmiValueHier, nCmiValueMax, _
                    sRugHier_NT, sRugMax_NT, nRugHier_NT, nRugMax_NT, nCmiValueHier_NT, _
                    nCmiValueMax_NT, sRugsVersion, sDLLVersion, lError)

                ' Mid is 1-based, so this takes characters 3562 to 3564 and the next line takes
                ' 3568 to 3570. On a shorter record, Mid returns a shorter or empty string, and
                ' that mismatch counts as an error.
                sState = Mid(sRecord, 3562, 3)
                sRUGVer = Mid(sRecord, 3568, 3)
                ' A record counts as one error if either comparison fails, even if both do.
                If sState <> sRugHier Or sRUGVer <> sRugHier_NT Then
                    nTotalErrors = nTotalErrors + 1
                End If
                '       write result to output file

                io_Stream_Output.WriteLine(CStr(i) + ",""" + sRugHier + """,""" + sRugHier_NT + """," + _
                                           CStr(nRugHier) + "," + CStr(nRugHier_NT) + "," + _
                                           CStr(i_adl_tot) + ",""" + sRugsVersion + """,""" + _
                                           sDLLVersion + """," + CStr(lError) + ",""" + sState + _
                                           """,""" + sRUGVer + """")

                ' Chr(10) breaks the label onto three lines: the record count, the error count and
                ' the DLL version from the latest call.
                lblStatus.Text = CStr(i) + " records processed." + Chr(10) + CStr(nTotalErrors) + _
                                 " errors encountered." + Chr(10) + "DLL version: " + sDLLVersion

            Loop
        Finally
            ' Closing the writer flushes buffered lines, so the output file is incomplete until this
            ' runs; it runs also when the call or a read or write throws.
            io_Stream_Reader.Close()
            io_Stream_Output.Close()
        End Try

    End Sub
End Class
