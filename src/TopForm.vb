''' <summary>
''' On load, ensures the fixed-report folder exists with a desktop shortcut and records the Excel
''' version. If ReadIniFile returns True, the form shows itself, fixes the data files from
''' CustomerDataDirectory into FixedReportPath, then closes; otherwise it stays open. The menu lets
''' the user pick a customer directory and rerun the fix, and all fix calls read the shared
''' CustomerDataDirectory field.
''' </summary>
Public Class TopForm
    Public Const Version As String = "1.1"
    Public Const FixedReportPath As String = "C:\Fixed Reports"
    Public ExcelVersion As Integer
    Public CustomerDataDirectory As String

    Private Sub TopForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        System.IO.Directory.CreateDirectory(FixedReportPath)
        FileFunctions.CreateDesktopShortcut(FixedReportPath, "Fixed Reports")
        ExcelVersion = Excel_FileFunctions.GetExcelVersion()
        If ReportFix_FileFunctions.ReadIniFile = True Then
            ' Shown before FixDataFiles runs so the window is visible during the fix.
            Me.Show()
            ReportFix_FileFunctions.FixDataFiles(CustomerDataDirectory, FixedReportPath)
            Me.Close()

        End If

    End Sub

    Private Sub SetCustomerDirectoryToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SetCustomerDirectoryToolStripMenuItem.Click
        Dim FBD As New FolderBrowserDialog
        With FBD
            .RootFolder = Environment.SpecialFolder.Desktop
            Dim SubDirectories As List(Of String) = FileFunctions.GetSubDirectories("C:\Program Files\TORSATRA\Zenrebex\customers")
            ' With exactly one customer subfolder, the dialog opens inside it; with none or
            ' several, it opens at the customers folder.
            If SubDirectories.Count = 1 Then
                .SelectedPath = "C:\Program Files\TORSATRA\Zenrebex\customers\" & SubDirectories(0)
            Else
                .SelectedPath = "C:\Program Files\TORSATRA\Zenrebex\customers"
            End If

            .Description = "Select Customer File Data Directory (Usually C:\Program Files\TORSATRA\Zenrebex\customers\**YOUR NAME**)"

            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' A folder without *.ebd files is rejected, so CustomerDataDirectory and the ini
                ' file keep their old values.
                If (FileFunctions.GetFilesInDirectory(.SelectedPath, "*.ebd")).LongCount = 0 Then
                    MessageBox.Show("No data files in that directory")
                    Exit Sub
                End If
                CustomerDataDirectory = .SelectedPath
                TSSL_MainLabel.Text = "Customer Data Directory: " & .SelectedPath
                ' WriteIniFile runs only after CustomerDataDirectory is set.
                ReportFix_FileFunctions.WriteIniFile()
                ReportFix_FileFunctions.FixDataFiles(CustomerDataDirectory, FixedReportPath)
            End If

        End With

    End Sub

    Private Sub FixDataFilesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FixDataFilesToolStripMenuItem.Click
        ReportFix_FileFunctions.FixDataFiles(CustomerDataDirectory, FixedReportPath)
    End Sub

End Class
