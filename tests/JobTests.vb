Imports WindowsApplication1
Imports Xunit

''' <summary>One test a job, from the program's start and its menu.</summary>
Public Class JobTests
    Inherits ProgramTest

    <Fact>
    Public Sub StartWithoutIniAsksForTheDirectory()
        Dim shortcut = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "/Fixed Reports.lnk"
        IO.File.Delete(shortcut)
        Assert.Equal("No customer data directory set. Please choose new customer data directory", Answering(AddressOf Form.Show))
        Assert.True(Form.Visible)
        Assert.Equal("NO DATA DIRECTORY SET", Form.TSSL_MainLabel.Text)
        Assert.True(IO.Directory.Exists("C:\Fixed Reports"))
        Assert.Equal("C:\Fixed Reports", IO.File.ReadAllText(shortcut).Trim())
    End Sub

    <Fact>
    Public Sub StartWithIniFixesTheFilesAndCloses()
        LayOut()
        Form.CustomerDataDirectory = Drive & "/Gone"
        WriteIniFile()
        Assert.StartsWith(".ini file corrupt or missing customer data directory.", Answering(AddressOf Form.Show))
        Assert.True(Form.Visible)
        Form.Dispose()
        Form.CustomerDataDirectory = Bar()
        WriteIniFile()
        Dim started = Form
        Assert.Equal("Fixed 1 data files", Answering(AddressOf started.Show))
        Assert.True(started.IsDisposed)
    End Sub

    <Fact>
    Public Sub SetCustomerDirectoryChecksSavesAndFixes()
        LayOut()
        Answering(AddressOf Form.Show)
        Folder = Drive
        Assert.Equal("C:\Program Files\TORSATRA\Zenrebex\customers\Sample_Bar: Select Customer File Data Directory (Usually C:\Program Files\TORSATRA\Zenrebex\customers\**YOUR NAME**)" & vbLf & "No data files in that directory", Answering(AddressOf Form.SetCustomerDirectoryToolStripMenuItem.PerformClick))
        Assert.False(IO.File.Exists(Ini))
        Folder = Nothing
        Assert.EndsWith("Fixed 2 data files", Answering(AddressOf Form.SetCustomerDirectoryToolStripMenuItem.PerformClick))
        Assert.EndsWith(vbTab & "C:\Program Files\TORSATRA\Zenrebex\customers\Sample_Bar", IO.File.ReadAllLines(Ini)(1))
    End Sub

    <Fact>
    Public Sub FixDataFilesMenuFixesTheSetFolder()
        LayOut()
        Answering(AddressOf Form.Show)
        Assert.Equal("No data directory set", Answering(AddressOf Form.FixDataFilesToolStripMenuItem.PerformClick))
        Folder = Bar()
        Answering(AddressOf Form.SetCustomerDirectoryToolStripMenuItem.PerformClick)
        WriteEbd(Folder & "/B.ebd", Rec("Rum", {1, 0, 0}, {6, 0, 0}, bottle:=750))
        Assert.Equal("Fixed 1 data files", Answering(AddressOf Form.FixDataFilesToolStripMenuItem.PerformClick))
        Assert.Equal("No unfixed data files found", Answering(AddressOf Form.FixDataFilesToolStripMenuItem.PerformClick))
    End Sub

    <Fact>
    Public Sub FixWritesEachFileAsCsvAndSpreadsheetOnce()
        LayOut()
        Form.CustomerDataDirectory = Bar()
        Dim fix As Action = Sub() FixDataFiles(Form.CustomerDataDirectory, TopForm.FixedReportPath)
        Assert.Equal("Fixed 1 data files", Answering(fix))
        Assert.Equal("'Pouring Detail & Pour Cost','My Bar',,,,,,,,,
'',,,,,,,,,,
'Pour Times: 12/02/2025 06:00:00-12/09/2025 18:00:00',,,,,,,,,,
'',,,,,,,,,,
'Brand Name','Pours: PS1','Pours: PS2','Pours: PS3','Poured[oz]','Bottle Size[ml]','Units Used','Cost/oz','Retail','Cost','Return'
'Gin','6','0','2','16.23','1000','0.48','0.8872','56.00','9.00','47.00'
'Vodka','10','4','0','19.78','750','0.78','0.5915','88.00','10.80','77.20'
'Totals:','16','4','2','36.01','','1.26','','144.00','19.80','124.20'
'',,,,,,,,,,
'Brand Name','Pours: PS1','Pours: PS2','Pours: PS3','Retail','Cost','Return',,,,
'Martini','3','0','0','36.00','6.30','29.70',,,,
'Totals:','3','0','0','36.00','6.30','29.70',,,,
'',,,,,,,,,,
'','Total Cost:','26.10','Total Retail:','180.00','Total Return:','153.90','Pour Cost:','14.50%',,
".Replace("'", """"), IO.File.ReadAllText("C:/Fixed Reports/CVS/A_fixed.csv"))
        Assert.Equal("Pouring Detail & Pour Cost|My Bar
Pour Times: 12/02/2025 06:00:00-12/09/2025 18:00:00

Brand Name|Pours: PS1|Pours: PS2|Pours: PS3|Poured[oz]|Bottle Size[ml]|Units Used|Cost/oz|Retail|Cost|Return
Gin|6|0|2|16.23|1000|0.48|0.8872|56.00|9.00|47.00
Vodka|10|4|0|19.78|750|0.78|0.5915|88.00|10.80|77.20
Totals:|16|4|2|36.01||1.26||144.00|19.80|124.20

Cocktail Name|Pours: PS1|Pours: PS2|Pours: PS3|Retail|Cost|Return
Martini|3|0|0|36.00|6.30|29.70
Totals:|3|0|0|36.00|6.30|29.70

|Total Retail:|$180.00|Total Cost:|$26.10|Total Return:|$153.90|Pour Cost:|14.50%
".Replace("|", vbTab), IO.File.ReadAllText("C:/Fixed Reports/A_fixed.xls"))
        Assert.Equal("No unfixed data files found", Answering(fix))
    End Sub
End Class
