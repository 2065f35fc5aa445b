Public Class frmDemoRugVersionConverter
    Private Declare Function RugVersionConverter Lib "RugVersionConverter.dll" Alias "_RugVersionConverter@12" _
                                (ByVal sInputRecord As String, _
                                ByVal mds2_rec As String, _
                                ByVal version As String) As Integer

    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim input_file As String
        Dim output_file As String
        Dim infile As System.IO.StreamReader
        Dim outfile As System.IO.StreamWriter
        Dim sRecord As String
        Dim sResult As String
        Dim lReturn As Long
        Dim iCount As Integer
        Dim iError As Integer
        Dim dll_version As String

        input_file = ""
        sRecord = ""
        sResult = ""

        output_file = ""
        dll_version = ""

        'Disable Run button during conversion process
        cmdRun.Enabled = False

        'Specify input and output files
        input_file = Application.StartupPath & "\mds3_test_recs_v7.txt"
        output_file = Application.StartupPath & "\demo_net.txt"

        'Specify input and output streams
        infile = New System.IO.StreamReader(input_file)
        ' False overwrites any earlier output, and Encoding.Default writes in the system ANSI code
        ' page.
        outfile = New System.IO.StreamWriter(output_file, False, System.Text.Encoding.Default)


        Try
            'Initialize record and error counters
            iCount = 0
            iError = 0


            'Pass each record from the input file to the Version Converter DLL.
            'Then pass the result to the output file
            While infile.EndOfStream <> True
                sRecord = infile.ReadLine()
                iCount = iCount + 1
                ' The DLL writes its result into this string, so it must be refilled with 1814 spaces
                ' before every call; only the first 1812 characters are written out.
                sResult = Space(1814)
                ' A 5-character buffer the DLL fills; the value shown at the end comes from the last
                ' call.
                dll_version = Space(5)
                lblStatus.Text = "Processing " & iCount
                lReturn = RugVersionConverter(sRecord, sResult, dll_version)
                ' Only a return of 1 counts as an error; the record is still written either way.
                If lReturn = 1 Then
                    iError = iError + 1
                End If
                'Write new record to output file
                outfile.Write(Mid(sResult, 1, 1812) & vbCrLf)
            End While

            'Display processing results
            lblStatus.Text = iCount & " records processed." & vbLf & iError & " errors encountered." & vbLf & "DLL version: " & dll_version
        Finally
            'Close input and output files, also when a call or a read or write throws
            infile.Close()
            outfile.Close()
        End Try

    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        End
    End Sub

End Class
