' Stand-in for the Windows Script Host's WScript.Shell COM object, which Mono does not have:
' CreateObject("WScript.Shell") makes this class through its ProgId. Only the members that
' MakeShortcut calls are here; Save writes a Windows shortcut (.lnk) file.

<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    Public Function CreateShortcut(ByVal PathLink As String) As WshShortcut
        Return New WshShortcut(PathLink)
    End Function

End Class

Public Class WshShortcut

    Private ReadOnly FullName As String
    Public TargetPath As String = ""
    Public Description As String = ""
    Public IconLocation As String = ""
    Public WorkingDirectory As String = ""

    Public Sub New(ByVal PathLink As String)
        FullName = PathLink
    End Sub

    Public Sub Save()

        ' Link flags: HasName, HasRelativePath, HasWorkingDir, HasIconLocation, IsUnicode.
        Dim Flags As UInteger = &H8 Or &H10 Or &H40 Or &H80
        If Description <> "" Then
            Flags = Flags Or &H4
        End If

        Using w As New IO.BinaryWriter(IO.File.Create(FullName))
            ' ShellLinkHeader: size, class id, flags, attributes, three times, file size, icon
            ' index, show command (normal), hot key and reserved fields.
            w.Write(&H4CUI)
            w.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            w.Write(Flags)
            w.Write(New Byte(35) {})
            w.Write(1UI)
            w.Write(New Byte(11) {})

            ' StringData in the order of the flags, then the terminal block.
            If Description <> "" Then
                WriteString(w, Description)
            End If
            WriteString(w, TargetPath)
            WriteString(w, WorkingDirectory)
            WriteString(w, IconLocation)
            w.Write(0UI)
        End Using

    End Sub

    Private Shared Sub WriteString(ByVal w As IO.BinaryWriter, ByVal Value As String)
        w.Write(CUShort(Value.Length))
        w.Write(Text.Encoding.Unicode.GetBytes(Value))
    End Sub

End Class
