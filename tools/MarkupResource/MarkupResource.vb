''' <summary>
''' Build step: writes the page's string resource as a .res file for the compiler. Usage:
''' MarkupResource OUTPUT.res FILE SIZE [FILE SIZE ...]. Each file is padded with spaces to exactly
''' its size, and the files, one after another, become one Win32 resource of type RT_RCDATA with
''' name id 101, which is where the precompiled page reads its literal markup from.
''' </summary>
Module MarkupResource

    Function Main(ByVal args() As String) As Integer
        Dim data As New List(Of Byte)
        For i As Integer = 1 To args.Length - 2 Step 2
            Dim bytes As Byte() = File.ReadAllBytes(args(i))
            Dim size As Integer = CInt(args(i + 1))
            If bytes.Length > size Then
                Console.Error.WriteLine(args(i) & " : error : " & bytes.Length & " bytes, more than the " & size & " that the page reads.")
                Return 1
            End If
            data.AddRange(bytes)
            data.AddRange(Enumerable.Repeat(CByte(32), size - bytes.Length))
        Next
        Using w As New BinaryWriter(File.Create(args(0)))
            ' The empty entry that opens every .res file.
            w.Write(0UI) : w.Write(32UI) : w.Write(&HFFFFUI) : w.Write(&HFFFFUI) : w.Write(New Byte(15) {})
            w.Write(CUInt(data.Count)) : w.Write(32UI)
            w.Write(&HFFFFUS) : w.Write(CUShort(10)) ' type RT_RCDATA
            w.Write(&HFFFFUS) : w.Write(CUShort(101)) ' name id 101
            w.Write(0UI) : w.Write(CUShort(&H30)) : w.Write(CUShort(0)) : w.Write(0UI) : w.Write(0UI)
            w.Write(data.ToArray())
            w.Write(New Byte((4 - data.Count Mod 4) Mod 4 - 1) {})
        End Using
        Return 0
    End Function

End Module
