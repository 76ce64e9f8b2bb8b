' Keeps the customer data directory in a two-line settings file beside the executable, and
' converts data files into fixed reports. WriteIniFile writes a header line and a tab-separated
' directory line. ReadIniFile checks that header, then loads the directory into TopForm and its
' status label. FixDataFiles needs that directory to be set first. It reads each data file that
' has no matching fixed .xls and writes both a CSV and an Excel file from the resulting
' objPourReport.
Imports System.IO

Module ReportFix_FileFunctions
    Const CTab As Char = ControlChars.Tab


    Friend Function ReadIniFile() As Boolean

        ' Every failure path clears TopForm.CustomerDataDirectory and shows the unset label, so
        ' later calls see an empty directory rather than a stale one.
        If System.IO.File.Exists(Application.StartupPath & "\data.ini") Then
            Dim oSR As StreamReader = New StreamReader(Application.StartupPath & "\data.ini")
            Dim line As String
            line = oSR.ReadLine()

            Try
                ' The text before the first "v", upper-cased, must equal the prefix WriteIniFile
                ' puts before the version. An empty file leaves line as Nothing, and Split then
                ' throws into the Catch.
                If line.Split("v")(0).ToUpper <> "ZENREBEX REPORT FIX " Then Throw New Exception
                line = oSR.ReadLine()
                ' The second line must hold a label, a tab and an existing directory. A missing
                ' line or tab throws inside the Try, and the Catch returns False.
                If Not Directory.Exists(line.Split(CTab)(1)) Then Throw New Exception
                TopForm.CustomerDataDirectory = line.Split(CTab)(1)
                TopForm.TSSL_MainLabel.Text = "DATA DIRECTORY: " & TopForm.CustomerDataDirectory

            Catch ex As Exception
                MessageBox.Show(".ini file corrupt or missing customer data directory." & vbCrLf & "Please choose new customer data directory")
                TopForm.CustomerDataDirectory = ""
                TopForm.TSSL_MainLabel.Text = "NO DATA DIRECTORY SET"
                oSR.Close()
                Return False
            End Try

            oSR.Close()
            Return True

        Else
            MessageBox.Show("No customer data directory set." & vbCrLf & "Please choose new customer data directory")
            TopForm.CustomerDataDirectory = ""
            TopForm.TSSL_MainLabel.Text = "NO DATA DIRECTORY SET"
            Return False
        End If


    End Function

    Friend Sub WriteIniFile()
        Dim oSW As New StreamWriter(Application.StartupPath & "\data.ini")
        oSW.WriteLine("Zenrebex Report Fix v" & TopForm.Version)
        oSW.WriteLine("Customer Data Directory:" & CTab & TopForm.CustomerDataDirectory)
        oSW.Close()
    End Sub

    Friend Sub FixDataFiles(DataDirectory As String, FixedFileDestination As String)
        ' Both the existence check and the file listing use TopForm.CustomerDataDirectory.
        If Not IO.Directory.Exists(TopForm.CustomerDataDirectory) Then
            MessageBox.Show("No data directory set")
            Exit Sub
        End If


        Try
            Dim lDataFiles As List(Of String)
            lDataFiles = GetFilesInDirectory(TopForm.CustomerDataDirectory, "*.ebd")
            Dim lReportFiles As List(Of String)
            lReportFiles = GetFilesInDirectory("C:\Fixed Reports", "*.xls")
            Dim iUnfixed As Integer = 0

            Dim iCounter As Integer = 0

            ' This first pass only counts, so the label can show a total before any work. A data
            ' file counts as fixed when the report list holds its extension-stripped name plus
            ' "_fixed.xls".
            For Each sFile In lDataFiles
                If Not lReportFiles.Contains(RemoveExtension(sFile) & "_fixed.xls") Then iUnfixed += 1
            Next

            TopForm.TSSL_MainLabel.Text = "Files Fixed: " & iCounter & "/" & iUnfixed
            ' Refresh repaints the form so the label changes show while the loop keeps running.
            TopForm.Refresh()


            For Each sFile In lDataFiles
                If Not lReportFiles.Contains(RemoveExtension(sFile) & "_fixed.xls") Then
                    iCounter += 1
                    TopForm.TSSL_MainLabel.Text = "Fixing File: " & iCounter & "/" & iUnfixed
                    TopForm.Refresh()
                    Dim oPR As objPourReport
                    oPR = DBRead_Report(TopForm.CustomerDataDirectory & "\" & sFile)

                    ' The CSV goes into a CVS subfolder of the destination, and the Excel file
                    ' goes into the destination itself.
                    PourReportToCSV(oPR, FixedFileDestination & "\CVS\" & RemoveExtension(sFile) & "_fixed.csv")
                    CreateExcelFileFromPourReport(oPR, FixedFileDestination & "\" & RemoveExtension(sFile) & "_fixed.xls")

                End If
            Next

            If iUnfixed = 0 Then
                MessageBox.Show("No unfixed data files found")
            Else
                MessageBox.Show("Fixed " & iUnfixed & " data files")
            End If

        Catch ex As Exception
            MessageBox.Show("Error fixing customer data files")
        End Try


    End Sub


End Module
