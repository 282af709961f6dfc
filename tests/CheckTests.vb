''' <summary>
''' Drives Form1's product check from start to finish. Each case writes setting.ini through Package,
''' plants an install under the temp folder and shows the form. The install is a cmninfo.ini
''' registered as CG2000.exe's App Paths folder, a PMAGIC_P.exe with an edition DLL, or a kc2000.exe
''' reached through Browse. Each case then reads the folder, product, version and verdict labels.
''' Browse is run by invoking Button3_Click, with Package's timer answering the folder dialog from
''' BrowseTo.
''' </summary>
Public Class CheckTests

    ' A built assembly with a version resource, standing for PMAGIC_P.exe.
    Shared ReadOnly BuiltExe As String = GetType(update_cab.Form1).Assembly.Location

    <Fact>
    Public Sub ADFindsTheProductInTheRegistryAndAllowsTheUpdate()
        ' Per the refusals below, the year part of 2015A is matched against AllowAD1Ver's
        ' bracketed list and its letter against AllowRev.
        Using p As New Package("AllowPRG=1", "AllowAD1Ver=<2014><2015>", "AllowRev=<A>", "OverWriteFile=\exes\cmninfo.ini")
            Dim product As String = p.Product("MADRIC AD-1", "2015A")
            ' Show returns once the expiry message has closed the modal window, so these labels
            ' hold what the load-time check set.
            Dim f As update_cab.Form1 = p.Show()
            Assert.Equal(product, f.TextBox1.Text)
            Assert.Equal("MADRIC AD-1", f.Label5.Text)
            Assert.Equal("2015A", f.Label3.Text)
            Assert.Equal("更新できます", f.Label4.Text)
            Assert.True(f.Button2.Enabled)
        End Using
    End Sub

    ' The check's result for an installed product of that name and version; Nothing: no product.
    Private Shared Function ADCheck(name As String, version As String, ParamArray settings As String()) As String
        Using p As New Package(settings)
            ' A Nothing name registers no CG2000.exe folder at all, which gives the folder
            ' refusal.
            If name IsNot Nothing Then p.Product(name, version)
            Dim f As update_cab.Form1 = p.Show()
            ' Ties Button2, the update button, to the allowing text on every call, whatever the
            ' verdict.
            Assert.Equal(f.Label4.Text = "更新できます", f.Button2.Enabled)
            Return f.Label4.Text
        End Using
    End Function

    <Fact>
    Public Sub ADRefusesOtherVersionsRevisionsProductsAndFolders()
        ' 2014 is not in <2015>, so the version refusal (V) comes first.
        Assert.Equal("更新対象ではありません(V)", ADCheck("MADRIC AD-1", "2014A", "AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>"))
        ' The letter B is not in <A>, giving the revision refusal (R).
        Assert.Equal("更新対象ではありません(R)", ADCheck("MADRIC AD-1", "2015B", "AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>"))
        ' AllowRevFlg=FALSE drops the revision check, so the same 2015B passes.
        Assert.Equal("更新できます", ADCheck("MADRIC AD-1", "2015B", "AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>", "AllowRevFlg=FALSE"))
        Assert.Equal("更新できます", ADCheck("Madric EcoNavi", "2015A", "AllowPRG=3", "AllowEcoVer=<2015>", "AllowRev=<A>"))
        ' AllowPRG=1 does not take this product name, while AllowPRG=3 above does.
        Assert.Equal("対象製品ではありません", ADCheck("Madric EcoNavi", "2015A", "AllowPRG=1", "AllowEcoVer=<2015>", "AllowRev=<A>"))
        ' The OverWriteFile entry must exist under the install; only cmninfo.ini is there.
        Assert.Equal("上書き対象が見つかりません", ADCheck("MADRIC AD-1", "2015A", "AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>", "OverWriteFile=\exes\CG2000.exe"))
        Assert.Equal("対象製品のフォルダではありません", ADCheck(Nothing, Nothing, "AllowPRG=1"))
    End Sub

    ' A PRESEN MAGIC install under Temp\pm, registered as PMAGIC_P.exe's folder, with the exe in
    ' Presen\ and the edition's DLL in Bin\.
    Private Shared Function PMCheck(p As Package, registered As String, edition As String) As update_cab.Form1
        Dim exe As String = p.MakeFile("pm/Presen/PMAGIC_P.exe")
        ' The copy gives PMAGIC_P.exe a real version resource, which supplies the product name and
        ' version.
        File.Copy(BuiltExe, exe, True)
        p.MakeFile("pm/Bin/" & edition)
        ' The registered suffix is appended to Temp\pm, so \Presen\, \Presen or \Program decides
        ' which layout the check looks for.
        Package.AppPath("PMAGIC_P.exe", Path.Combine(p.Temp, "pm") & registered)
        Return p.Show()
    End Function

    <Fact>
    Public Sub PMReadsTheVersionAndEditionOfTheInstalledExe()
        Dim version As FileVersionInfo = FileVersionInfo.GetVersionInfo(BuiltExe)
        ' AllowPMVerType=1 compares the exact ProductVersion, so the version passes and the
        ' edition check decides.
        Using p As New Package("AllowPRG=4", "AllowPMVerType=1", "AllowPMVer=" & version.ProductVersion, "AllowPMType=3")
            Dim f As update_cab.Form1 = PMCheck(p, "\Presen\", "RUSP95cp.dll")
            Assert.Equal(Path.Combine(p.Temp, "pm"), f.TextBox1.Text)
            Assert.Equal(version.ProductName, f.Label5.Text)
            ' RUSP95cp.dll names the edition shown after two spaces.
            Assert.Equal(version.ProductVersion & "  製品版", f.Label3.Text)
            Assert.Equal("更新対象ではありません(T)", f.Label4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PMRefusesOtherVersionsAndFolders()
        Dim major As Integer = FileVersionInfo.GetVersionInfo(BuiltExe).ProductMajorPart
        ' 99.9 is not the built exe's version, giving (V); the cd DLL names another edition.
        Using p As New Package("AllowPRG=4", "AllowPMVerType=1", "AllowPMVer=99.9", "AllowPMType=4")
            Dim f As update_cab.Form1 = PMCheck(p, "\Presen", "RUSP95cd.dll")
            Assert.EndsWith("  デモ版", f.Label3.Text)
            Assert.Equal("更新対象ではありません(V)", f.Label4.Text)
        End Using
        ' Without AllowPMVerType, AllowPMVer is a list.
        Using p As New Package("AllowPRG=4", "AllowPMVer=<9><10>", "AllowPMType=4")
            Assert.Equal("更新対象ではありません(V)", PMCheck(p, "\Presen", "RUSP95cs.dll").Label4.Text)
        End Using
        ' Without AllowPMType, no edition is allowed.
        Using p As New Package("AllowPRG=4", "AllowPMVerType=2", "AllowPMVer=<" & major & ">")
            Dim f As update_cab.Form1 = PMCheck(p, "\Presen", "RUSP95cs.dll")
            Assert.EndsWith("  スクール版", f.Label3.Text)
            Assert.Equal("更新対象ではありません(T)", f.Label4.Text)
        End Using
        ' "\Program" means version 10, whose exe is in Program\, not Presen\.
        Using p As New Package("AllowPRG=4", "AllowPMVerType=2", "AllowPMVer=<" & major & ">", "AllowPMType=4")
            Assert.Equal("対象製品のフォルダではありません", PMCheck(p, "\Program", "RUSP95cp.dll").Label4.Text)
        End Using
    End Sub

    <Fact>
    Public Sub KCIsFoundThroughBrowseAndCheckedByTheExesTime()
        Using p As New Package("AllowPRG=5")
            Dim f As update_cab.Form1 = p.Show()
            ' AllowPRG=5 sets the folder label; nothing is registered, so the load-time check
            ' finds no folder.
            Assert.Equal("KING･CAD･2000フォルダ", f.Label1.Text)
            Assert.Equal("対象製品のフォルダではありません", f.Label4.Text)

            Dim exe As String = p.MakeFile("kc/EXES/kc2000.exe")
            ' The verdict turns on kc2000.exe's last-write time: 2014/11/30 is accepted, and
            ' 2014/12/1 is refused below.
            File.SetLastWriteTime(exe, #2014/11/30#)
            ' Package's timer accepts the Browse dialog with this folder.
            p.BrowseTo = Path.Combine(p.Temp, "kc")
            p.Click("Button3_Click")
            Assert.Equal(p.BrowseTo, f.TextBox1.Text)
            Assert.Equal("4.0", f.Label3.Text)
            Assert.Equal("更新できます", f.Label4.Text)
            Assert.True(f.Button2.Enabled)

            File.SetLastWriteTime(exe, #2014/12/1#)
            p.Click("Button3_Click")
            Assert.Equal("更新対象ではありません", f.Label4.Text)
            Assert.False(f.Button2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BrowseChecksTheChosenFolderAndCancelKeepsIt()
        Using p As New Package("AllowPRG=1", "AllowAD1Ver=<2015>", "AllowRev=<A>")
            p.Product("MADRIC AD-1", "2015A")
            Dim f As update_cab.Form1 = p.Show()
            Assert.True(f.Button2.Enabled)
            ' Temp holds no install directly, so choosing it refuses.
            p.BrowseTo = p.Temp
            p.Click("Button3_Click")
            Assert.Equal("対象製品のフォルダではありません", f.Label4.Text)
            ' Nothing cancels the dialog: TextBox1 keeps the last chosen folder and Button2 stays
            ' disabled.
            p.BrowseTo = Nothing
            p.Click("Button3_Click")
            Assert.Equal(p.Temp, f.TextBox1.Text)
            Assert.False(f.Button2.Enabled)
        End Using
    End Sub

End Class
