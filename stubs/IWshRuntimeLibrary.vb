' A plain stand-in for Windows Script Host (IWshRuntimeLibrary), which this machine lacks. A
' shortcut is saved as a small text file that holds its target.
Namespace IWshRuntimeLibrary

    Public Class WshShell
        Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
            Return New WshShortcut With {.FullName = PathLink}
        End Function
    End Class

    Public Class WshShortcut
        Public Property FullName As String
        Public Property TargetPath As String
        Public Property Description As String

        Public Sub Save()
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(FullName))
            IO.File.WriteAllText(FullName, TargetPath & vbLf)
        End Sub
    End Class

End Namespace
