Imports System.Reflection
Imports WindowsApplication1
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program's code in a new folder of its own, answers every dialog that it opens and
''' keeps their text, and makes .ebd data files in the layout that DBRead_Report reads.
''' </summary>
Public MustInherit Class ProgramTest
    Implements IDisposable

    Protected ReadOnly Drive As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
    Protected ReadOnly Ini As String = Application.StartupPath & "/data.ini"
    ''' <summary>The folder that the folder dialog answers with; Nothing keeps the one it preselects.</summary>
    Protected Folder As String

    Sub New()
        IO.Directory.CreateDirectory(Drive)
        Environment.CurrentDirectory = Drive
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.InvariantCulture
        IO.File.Delete(Ini)
    End Sub

    ''' <summary>The C: stand-in that the start command lays out.</summary>
    Protected Sub LayOut()
        Bash("""" & AppDomain.CurrentDomain.BaseDirectory & "/../../../../stubs/layout.sh""")
    End Sub

    Private Sub Bash(ByVal command As String)
        Process.Start(New ProcessStartInfo("bash", "-c '" & command & "'") With {.UseShellExecute = False}).WaitForExit()
    End Sub

    Protected ReadOnly Property Form As TopForm
        Get
            Return WindowsApplication1.My.MyProject.Forms.TopForm
        End Get
    End Property

    ''' <summary>
    ''' Runs the action, answering each message box with OK and the folder dialog with Folder, and
    ''' gives their texts, one line each.
    ''' </summary>
    Protected Function Answering(ByVal action As Action) As String
        Dim texts As New List(Of String)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        Using answerer As New Timer With {.Interval = 20}
            AddHandler answerer.Tick,
                Sub()
                    For Each f In Application.OpenForms.OfType(Of Form).ToArray()
                        Dim text = f.GetType().GetField("msgbox_text", flags), owner = f.GetType().GetField("owner", flags)
                        If text IsNot Nothing Then
                            texts.Add(text.GetValue(f))
                            f.Close()
                        ElseIf owner IsNot Nothing Then
                            Dim fbd As FolderBrowserDialog = owner.GetValue(f)
                            texts.Add(fbd.SelectedPath & ": " & fbd.Description)
                            If Folder IsNot Nothing Then fbd.SelectedPath = Folder
                            f.DialogResult = DialogResult.OK
                        End If
                    Next
                End Sub
            answerer.Start()
            action()
        End Using
        Return String.Join(vbLf, texts).Replace(vbCrLf, " ")
    End Function

    ''' <summary>
    ''' One 187-byte record: the name, 43 bytes that are not read, 3 pour counts, 3 retail prices,
    ''' 5 ingredient slots, 5 x 3 ingredient amounts, the cocktail flag, cost per ml, bottle size.
    ''' </summary>
    Protected Shared Function Rec(ByVal name As String, ByVal pours As Integer(), ByVal retail As Single(), Optional ByVal amounts As Single() = Nothing, Optional ByVal ingredients As Integer() = Nothing, Optional ByVal flag As Byte = 2, Optional ByVal costPerML As Single = 0, Optional ByVal bottle As Single = 0) As Byte()
        Dim b As New List(Of Byte)(Text.Encoding.ASCII.GetBytes(name.PadRight(74, ChrW(0))))
        Dim a(14) As Single
        If amounts IsNot Nothing Then amounts.CopyTo(a, 0)
        For Each n In pours
            b.AddRange(BitConverter.GetBytes(n))
        Next
        For Each x In retail
            b.AddRange(BitConverter.GetBytes(x))
        Next
        For Each n In If(ingredients, New Integer(4) {})
            b.AddRange(BitConverter.GetBytes(n))
        Next
        For Each x In a
            b.AddRange(BitConverter.GetBytes(x))
        Next
        b.Add(flag)
        b.AddRange(BitConverter.GetBytes(costPerML))
        b.AddRange(BitConverter.GetBytes(bottle))
        Return b.ToArray()
    End Function

    ''' <summary>
    ''' A data file of pours from 2025-12-02 06:00 (the day count at byte 2195) to 2025-12-09 18:00
    ''' (at byte 0), its records from byte 2628.
    ''' </summary>
    Protected Shared Sub WriteEbd(ByVal path As String, ParamArray records As Byte()())
        Dim header(2627) As Byte
        BitConverter.GetBytes(46000.75).CopyTo(header, 0)
        BitConverter.GetBytes(45993.25).CopyTo(header, 2195)
        IO.File.WriteAllBytes(path, header.Concat(records.SelectMany(Function(r) r)).ToArray())
    End Sub

    ''' <summary>
    ''' The customer folder My_Bar with A.ebd: two brands, a cocktail of both, and the first brand's
    ''' name again.
    ''' </summary>
    Protected Function Bar() As String
        Dim path = IO.Directory.CreateDirectory(Drive & "/My_Bar").FullName
        WriteEbd(path & "/A.ebd",
                 Rec("Vodka", {10, 4, 0}, {5, 7, 9}, {30, 45, 60}, costPerML:=0.02, bottle:=750),
                 Rec("Gin", {6, 0, 2}, {6, 8, 10}, {30, 45, 60}, costPerML:=0.03, bottle:=1000),
                 Rec("Martini", {3, 0, 0}, {12, 0, 0}, {60, 0, 0, 15, 0, 0}, {2, 1, 0, 0, 0}, flag:=1),
                 Rec("Vodka", {2, 0, 0}, {5, 0, 0}, {30, 0, 0}, costPerML:=0.02, bottle:=750))
        Return path
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
        IO.File.Delete(Ini)
        Environment.CurrentDirectory = IO.Path.GetTempPath()
        Bash("rm -r " & Drive)
    End Sub
End Class
