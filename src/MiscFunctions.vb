' Standalone helpers with no shared state: a registry toggle for the screen saver, array editing,
' hex parsing and character checks.
Imports Microsoft.Win32
Module MiscFunctions
    Friend Sub ScreenSaverEnable(ByVal State As Boolean)
        Dim key As RegistryKey
        Dim Saver As String
        ' The key is opened writable under HKEY_CURRENT_USER, and the value is rewritten as "1" or
        ' "0" only when it differs from State.
        key = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop", True)
        Saver = key.GetValue("ScreenSaveActive")
        Dim CurrentState As Boolean = False
        If Saver = 1 Then CurrentState = True
        If CurrentState <> State Then
            Dim str As String
            str = "0"
            If State Then str = "1"
            key.SetValue("ScreenSaveActive", str)
        End If
        key.Close()
    End Sub
    ''' <summary>
    ''' The shift changes the caller's array, but ReDim Preserve makes a new array held only
    ''' locally, so use the return value. With {a, b, c, d} and cell 1, {a, c, d} is returned and
    ''' the caller keeps {a, c, d, d}.
    ''' </summary>
    Friend Function RemoveArrayCell(ByVal arr() As Array, cell As Integer) As Object
        For i As Integer = cell To arr.Length - 2
            arr(i) = arr(i + 1)
        Next
        ReDim Preserve arr(arr.Length - 2)
        Return arr
    End Function
    Friend Function ArrayInsert2D(ByVal OriginalArr(,) As Array, ByVal InsertArray(,) As Array, ByVal InsertAtX As Integer, ByVal InsertAtY As Integer) As Object
        Dim EndX As Integer = InsertArray.GetUpperBound(0) + InsertAtX
        Dim EndY As Integer = InsertArray.GetUpperBound(1) + InsertAtY
        ' The copy is clipped to OriginalArr's bounds: a 3 by 3 insert at (3, 3) into a 5 by 5
        ' array copies only a 2 by 2 block. OriginalArr is changed in place and also returned.
        If EndX > OriginalArr.GetUpperBound(0) Then EndX = OriginalArr.GetUpperBound(0)
        If EndY > OriginalArr.GetUpperBound(1) Then EndY = OriginalArr.GetUpperBound(1)
        For x As Integer = InsertAtX To EndX
            For y As Integer = InsertAtY To EndY
                OriginalArr(x, y) = InsertArray(x - InsertAtX, y - InsertAtY)
            Next
        Next
        Return OriginalArr
    End Function
    Friend Function StringToByteArray(ByVal hex As String) As Byte()
        ' Length / 2 is a Double rounded to even. Length 7 gives 4 bytes with the last left 0, and
        ' length 5 gives 2 bytes with the last digit dropped.
        Dim NumberChars As Integer = hex.Length / 2
        Dim bytes(NumberChars - 1) As Byte
        For i As Integer = 0 To hex.Length - 2 Step 2
            bytes(i / 2) = Convert.ToByte(hex.Substring(i, 2), 16)
        Next
        Return bytes
    End Function
    Friend Function IsLetter(ByVal character As Char) As Boolean
        Return ((Asc(character) >= 65) And (Asc(character) <= 90)) Or ((Asc(character) >= 97) And (Asc(character) <= 122))
    End Function
    Friend Function InRange(ByVal num As Double, ByVal Min As Double, ByVal Max As Double)
        If num >= Min And num <= Max Then
            Return True
        Else
            Return False
        End If
    End Function
    Friend Function RemoveNonStringChars(ByVal str As String)
        Dim nsc(32) As Char
        For i As Integer = 0 To 32 - 1
            nsc(i) = Chr(i)
        Next
        nsc(32) = Chr(&H7F)
        For Each illegalchar As Char In nsc
            str = Replace(str, illegalchar, "")
        Next
        Return str
    End Function
End Module
