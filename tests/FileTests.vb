Imports WindowsApplication1
Imports Xunit

''' <summary>data.ini, the fix's choice of files, and the file helpers that the jobs rest on.</summary>
Public Class FileTests
    Inherits ProgramTest

    <Fact>
    Public Sub ReadIniFileTakesWhatWriteIniFileWritesAndNothingElse()
        Form.CustomerDataDirectory = Drive
        WriteIniFile()
        Dim written = IO.File.ReadAllText(Ini)
        Assert.True(ReadIniFile())
        Assert.Equal("DATA DIRECTORY: " & Drive, Form.TSSL_MainLabel.Text)
        For Each changed In {written.Replace("Fix v", "Fixer v"), written.Replace(vbTab, " ")}
            IO.File.WriteAllText(Ini, changed)
            Dim read = True
            Assert.StartsWith(".ini file corrupt or missing customer data directory.", Answering(Sub() read = ReadIniFile()))
            Assert.False(read)
            Assert.Equal("", Form.CustomerDataDirectory)
        Next
    End Sub

    <Fact>
    Public Sub FixDataFilesSkipsFixedFilesAndStopsAtABadOne()
        LayOut()
        Form.CustomerDataDirectory = Bar()
        Dim good = Rec("Rum", {1, 0, 0}, {6, 0, 0}, bottle:=750)
        WriteEbd(Form.CustomerDataDirectory & "/B.ebd", good)
        IO.File.WriteAllText("C:/Fixed Reports/A_fixed.xls", "kept")
        Dim fix As Action = Sub() FixDataFiles(Form.CustomerDataDirectory, TopForm.FixedReportPath)
        Assert.Equal("Fixed 1 data files", Answering(fix))
        Assert.Equal("kept", IO.File.ReadAllText("C:/Fixed Reports/A_fixed.xls"))
        Assert.True(IO.File.Exists("C:/Fixed Reports/CVS/B_fixed.csv"))
        WriteEbd(Form.CustomerDataDirectory & "/C.ebd", good, good.Take(100).ToArray())
        Assert.Equal("Error fixing customer data files", Answering(fix))
        WriteEbd(Form.CustomerDataDirectory & "/C.ebd", Rec("Rum", {1, 0, 0}, {0, 0, 0}, bottle:=750))
        Assert.Equal("Error fixing customer data files", Answering(fix))
        Assert.True(IO.File.Exists("C:/Fixed Reports/B_fixed.xls"))
    End Sub

    <Fact>
    Public Sub FileNamesAndExtensions()
        IO.File.WriteAllText("A.ebd", "")
        IO.File.WriteAllText("b.txt", "")
        For Each extension In {"ebd", ".ebd", "*.ebd"}
            Assert.Equal({"A.ebd"}, GetFilesInDirectory(Drive, extension))
        Next
        Assert.Equal({"A.ebd", "b.txt"}, GetFilesInDirectory(Drive).OrderBy(Function(f) f))
        Assert.Null(GetFilesInDirectory(Drive & "/Gone", "ebd"))
        Assert.Throws(Of IO.DirectoryNotFoundException)(Sub() CopyFilestoDirectory(Drive & "/Gone", Drive))
        Assert.Equal({"a.b", "ab"}, {RemoveExtension("a.b.ebd"), RemoveExtension("ab")})
        Assert.Equal({"Sample_Bar", "Sample Bar"}, {GetFileOrDirectoryNameFromPath("C:\x\Sample_Bar"), GetFileOrDirectoryNameFromPath("C:\x/Sample Bar")})
    End Sub

    <Fact>
    Public Sub CreateOrOverwriteTextFileReplacesAReadOnlyFileAndMakesItsFolder()
        IO.File.WriteAllText("old.txt", "old")
        SetFileReadOnly("old.txt", True)
        For Each name In {Drive & "\old.txt", Drive & "\New\new.txt"}
            Dim writer As IO.StreamWriter = CreateOrOverwriteTextFile(name)
            writer.Write("new")
            writer.Close()
            Assert.Equal("new", IO.File.ReadAllText(name))
        Next
    End Sub
End Class
