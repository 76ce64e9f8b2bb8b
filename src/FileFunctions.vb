''' <summary>
''' Path, file and directory helpers that work on plain strings, slicing paths at "\" and "." rather
''' than parsing them, plus a desktop-shortcut writer and a numeric column total. RemoveExtension
''' decides whether Excel_SpreadSheet.Save adds ".xlsx", and CreateOrOverwriteTextFile relies on
''' GetDirectoryfromFilename and SetFileReadOnly. The listing functions return Nothing on any error,
''' so callers must check the result before using it.
''' </summary>
Module FileFunctions
    ''' <summary>
    ''' Output depends on the current culture's short date and long time formats. "/" becomes "-",
    ''' spaces are removed, ":" becomes ".", and the time is placed in parentheses.
    ''' </summary>
    Friend Function MakeDateTimeFilenameAppropriate(ByVal time As DateTime) As String
        Dim filename As String = time.ToShortDateString.Replace("/", "-") & "(" & time.ToLongTimeString & ")"
        filename = filename.Replace(" ", Nothing).Replace(":", ".")
        Return filename
    End Function
    ''' <summary>
    ''' Uses the last "." in the whole string, so "a.b.c" gives "a.b" and a dot in a folder name
    ''' cuts there too. A string with no dot is returned unchanged.
    ''' </summary>
    Friend Function RemoveExtension(ByVal filename As String) As String
        Dim pos As Integer = filename.LastIndexOf(".")
        If pos <> -1 Then filename = filename.Substring(0, pos)
        Return filename
    End Function
    ''' <summary>
    ''' Drops everything from the last "\" on, so "C:\a\b" gives "C:\a". With no "\", LastIndexOf
    ''' returns -1 and Substring throws.
    ''' </summary>
    Friend Function UpOneDirectory(ByVal filename As String) As String
        Return filename.Substring(0, filename.LastIndexOf("\"))
    End Function
    Friend Function GetDirectoryfromFilename(ByVal filename As String) As String
        Return filename.Substring(0, filename.LastIndexOf("\"))
    End Function
    Friend Function GetFileOrDirectoryNameFromPath(ByVal path As String) As String
        ' Nothing compares equal to "", so an empty path also returns Nothing. A path without "\"
        ' or "/" is returned whole.
        If path <> Nothing Then
            ' A trailing separator yields an empty string.
            Return path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
        Else
            Return Nothing
        End If
    End Function
    Friend Sub SetFileReadOnly(ByVal file As String, ByVal ReadOnly_Setting As Boolean)
        My.Computer.FileSystem.GetFileInfo(file).IsReadOnly = ReadOnly_Setting
    End Sub
    ''' <summary>
    ''' Copies only top-level files. File.Copy does not overwrite, and any error ends the loop
    ''' and reaches the caller, leaving earlier copies in place.
    ''' </summary>
    Friend Sub CopyFilestoDirectory(ByVal SourceDirectory As String, ByVal DestinationDirectory As String)
        Try
            Dim FilesInDirectory() As String = System.IO.Directory.GetFiles(SourceDirectory)
            Dim filename As String
            For i As Integer = 0 To UBound(FilesInDirectory)
                filename = FilesInDirectory(i).Substring(FilesInDirectory(i).LastIndexOf("\") + 1)
                System.IO.File.Copy(FilesInDirectory(i), DestinationDirectory & "\" & filename)
            Next
        Catch ex As Exception
            ' Throw without an argument rethrows the same exception with its stack trace intact.
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' A read-only file would make Delete fail, so the attribute is cleared first. The directory is
    ''' created only when the file is missing. Returns the StreamWriter from File.CreateText as
    ''' Object, and the caller must close it.
    ''' </summary>
    Friend Function CreateOrOverwriteTextFile(ByVal filename As String)
        If System.IO.File.Exists(filename) Then
            SetFileReadOnly(filename, False) 'set read-only property to false so we can modify it
            System.IO.File.Delete(filename)
        ElseIf Not System.IO.Directory.Exists(GetDirectoryfromFilename(filename)) Then
            System.IO.Directory.CreateDirectory(GetDirectoryfromFilename(filename))
        End If
        Return System.IO.File.CreateText(filename)
    End Function
    Friend Function RemoveIllegalCharsfromFilename(ByVal filename As String)
        Dim arr() As Char = New Char() {Chr(0), Chr(&H1), Chr(&H2), Chr(&H3), Chr(&H4), Chr(&H5), Chr(&H6), Chr(&H7), Chr(&H8), Chr(&H9), Chr(&HA), Chr(&HB), Chr(&HC), Chr(&HD), Chr(&HE), Chr(&HF), Chr(&H10), Chr(&H11), Chr(&H12), Chr(&H13), Chr(&H14), Chr(&H15), Chr(&H16), Chr(&H17), Chr(&H18), Chr(&H19), Chr(&H1A), Chr(&H1B), Chr(&H1C), Chr(&H1D), Chr(&H1E), Chr(&H1F), "<", ">", ":", """", "/", "\", "|", "?", "*", Chr(&H7F)}
        If filename = Nothing Then Return ""
        For Each c As Char In arr
            filename = Replace(filename, c, "")
        Next
        Return filename.Trim
    End Function
    ''' <summary>
    ''' Each cell is converted to Decimal, so a non-numeric string throws. {"1.5"} and {"2"} with
    ''' Column 0 give 3.5, and an empty list gives 0.
    ''' </summary>
    Friend Function AddStringListColumn(ByVal StringList As List(Of String()), ByVal Column As Integer)
        Dim total As Decimal = 0
        For i As Integer = 0 To StringList.LongCount - 1
            total += StringList.Item(i)(Column)
        Next
        Return total
    End Function

    Friend Sub CreateDesktopShortcut(ByVal TargetPath As String, ByVal ShortCutName As String)
        Dim WshShell = New IWshRuntimeLibrary.WshShell
        Dim DesktopPath = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim objSC As IWshRuntimeLibrary.WshShortcut
        ' The .lnk file is named after ShortCutName and placed in the current user's desktop
        ' folder.
        objSC = WshShell.CreateShortcut(DesktopPath & "/" & ShortCutName & ".lnk")
        objSC.TargetPath = TargetPath
        objSC.Description = "Description (optional)"
        objSC.Save()
    End Sub
    ''' <summary>
    ''' Returns only folder names, not full paths, as a List(Of String) typed Object, or Nothing if
    ''' listing fails.
    ''' </summary>
    Friend Function GetSubDirectories(ByVal directory As String) As Object
        Dim Lst As New List(Of String)
        Try
            Dim di As New IO.DirectoryInfo(directory)
            Dim aryDi As IO.DirectoryInfo() = di.GetDirectories
            Dim diTemp As IO.DirectoryInfo

            For Each diTemp In aryDi
                Lst.Add(diTemp.Name)
            Next
        Catch ex As Exception
            Return Nothing
        End Try
        Return Lst
    End Function
    ''' <summary>
    ''' No extension lists every file. Errors while listing return Nothing.
    ''' </summary>
    Friend Function GetFilesInDirectory(ByVal directory As String, Optional ByVal extension As String = "") As List(Of String)
        Dim Lst As New List(Of String)
        ' Normalizes to a "*.ext" pattern: "txt", ".txt" and "*txt" all become "*.txt". This runs
        ' outside the Try, so a one-character extension makes Substring(0, 2) throw.
        If extension <> "" Then
            If extension.Substring(0, 2) <> "*." Then
                If extension.Substring(0, 1) = "." Or extension.Substring(0, 1) = "*" Then
                    extension = "*." & extension.Substring(1) 'remove period
                Else
                    extension = "*." & extension.Substring(0) 'dont remove period
                End If
            End If
        End If

        Try
            Dim di As New IO.DirectoryInfo(directory)
            Dim aryfi As IO.FileInfo() = di.GetFiles(If(extension = "", "*", extension))
            Dim FileInfo As IO.FileInfo

            For Each FileInfo In aryfi
                Lst.Add(FileInfo.Name)
            Next
        Catch ex As Exception
            Return Nothing
        End Try

        Return Lst
    End Function
End Module
