Public Class UpdateTests

    Const Shortcut As String = "/PMﾗｲｾﾝｽ管理ﾂｰﾙ.lnk"

    ' Presses 更新, with 7za.exe put into the package folder first.
    Private Shared Sub Update(p As Package, Optional with7za As Boolean = True)
        If with7za Then
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "7za.exe"), Path.Combine(Package.Folder, "7za.exe"))
        End If
        p.Click("Button2_Click")
    End Sub

    ' Runs 7za, from Debian's p7zip-full, in the given folder.
    Private Shared Sub SevenZip(folder As String, args As String)
        Dim psi As New ProcessStartInfo("7za", args) With {.WorkingDirectory = folder, .UseShellExecute = False, .RedirectStandardOutput = True}
        Using run As Process = Process.Start(psi)
            run.StandardOutput.ReadToEnd()
            run.WaitForExit()
            Assert.Equal(0, run.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub ExtractsTheArchiveAndStartsAfterBoot()
        Using p As New Package("AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>", "Password=common",
                               "EndMsg=更新しました|再起動してください", "AfterBoot={path}\after.sh")
            Dim product As String = p.Product("MADRIC AD-1", "2015A")
            p.Show()
            Assert.True(p.Form.Button2.Enabled)

            ' The archive, made with the program's built-in password.
            Dim pass As String = GetType(update_cab.Form1).GetField("Pass", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p.Form)
            p.MakeFile("stage/exes/new.txt", "new")
            File.WriteAllText(p.MakeFile("stage/after.sh"), "#!/bin/sh" & vbLf & "echo ""$0"" > """ & product & "/booted""" & vbLf)
            Process.Start("chmod", "+x """ & Path.Combine(p.Temp, "stage/after.sh") & """").WaitForExit()
            File.Delete(Package.Archive)
            SevenZip(Path.Combine(p.Temp, "stage"), "a -p" & pass & " """ & Package.Archive & """ exes after.sh")

            Update(p)

            Assert.Equal("new", File.ReadAllText(Path.Combine(product, "exes/new.txt")))
            ' The license mode and its tool's shortcut are PRESEN MAGIC's alone.
            Assert.Equal({Package.Expired, "更新しました" & vbCrLf & "再起動してください"}, p.Messages)
            Assert.False(File.Exists(Shortcut))

            Dim booted As String = Path.Combine(product, "booted")
            For wait As Integer = 1 To 100
                If File.Exists(booted) Then Exit For
                Threading.Thread.Sleep(50)
            Next
            Assert.Equal(product & "/after.sh", File.ReadAllText(booted).Trim())
        End Using
    End Sub

    ' PRESEN MAGIC's update makes its license tool's shortcut; its check needs a Windows system
    ' folder, so Button5's handler makes it here.
    <Fact>
    Public Sub MakesTheLicenseToolsShortcut()
        Using p As New Package("AllowPRG=4")
            Package.AppPath("PMAGIC_P.exe", p.Temp & "\Program")
            p.Show()
            p.Click("Button5_Click")
            Assert.Equal({Package.Expired,
                          "「ライセンス管理ツール」の" & vbCrLf & "ショートカットを作成します。",
                          "対象フォルダが見つからないため、" & vbCrLf & "デスクトップに作成します。"}, p.Messages)

            ' The shortcut: the header, then the target, working folder and icon as UTF-16 strings.
            Dim link As Byte() = File.ReadAllBytes(Shortcut)
            File.Delete(Shortcut)
            Assert.Equal(&H4C, BitConverter.ToInt32(link, 0))
            Dim target As String = p.Temp & "\Program\ExWebLiMan.exe"
            Dim folder As String = Path.GetDirectoryName(target)
            Assert.EndsWith(ChrW(target.Length) & target & ChrW(folder.Length) & folder & ChrW(target.Length) & target & ChrW(0) & ChrW(0),
                            Encoding.Unicode.GetString(link))
        End Using
    End Sub

    <Fact>
    Public Sub StopsWithoutTheArchiveOr7zaOrWhenExtractionFails()
        Using p As New Package("AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>")
            Dim product As String = p.Product("MADRIC AD-1", "2015A")
            p.Show()
            Update(p, with7za:=False)
            File.Delete(Package.Archive)
            Update(p)
            ' 7za is there now; the archive is empty, so it is no 7-Zip archive.
            File.WriteAllText(Package.Archive, "")
            Update(p, with7za:=False)
            Assert.Equal({Package.Expired, "解凍プログラムが見つかりません", "圧縮ファイルが見つかりません", "解凍に失敗しました"}, p.Messages)
            Assert.Equal({"cmninfo.ini"}, Directory.GetFiles(Path.Combine(product, "exes")).Select(AddressOf Path.GetFileName))
        End Using
    End Sub

End Class
