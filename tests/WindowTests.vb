''' <summary>
''' Checks Form1's start-up: the title, comment and folder label taken from setting.ini, and the
''' refusals that failed preconditions raise. Package's timer collects the message boxes in the
''' order they appear. The expiry refusal shows on every start, so each expected list includes it,
''' before or after the precondition's own message.
''' </summary>
Public Class WindowTests

    <Fact>
    Public Sub ShowsTheSettingsAndRefusesAfterTheExpiryDay()
        Using p As New Package("Title=差分更新テスト", "Comment=コメントです", "AllowPRG=2")
            Dim f As update_cab.Form1 = p.Show()
            Assert.Equal("差分更新テスト", f.Text)
            Assert.Equal("コメントです", f.Label7.Text)
            Assert.Equal("Madric EcoNaviフォルダ", f.Label1.Text)
            Assert.Equal({Package.Expired}, p.Messages)
        End Using
    End Sub

    ' Starts a copy of sleep under the given name, standing for a running program.
    Private Shared Function Running(p As Package, name As String) As Process
        Dim exe As String = Path.Combine(p.Temp, name)
        ' A copy of sleep runs as a process named after the file, which the form's running-program
        ' check sees.
        File.Copy("/bin/sleep", exe)
        Return Process.Start(exe, "30")
    End Function

    ' The messages that Form1 shows on a start of the package, after setup has prepared it.
    Private Shared Function Refusals(setup As Action(Of Package), ParamArray settings As String()) As List(Of String)
        Using p As New Package(settings)
            setup(p)
            p.Show()
            Return p.Messages
        End Using
    End Function

    <Fact>
    Public Sub RefusesWithItsMessage()
        ' Without setting.ini, the settings message comes first, then the expiry refusal, then the
        ' missing-file one.
        Assert.Equal({"設定ファイルが見つかりません", Package.Expired, "ファイルが見つかりません"},
            Refusals(Sub(p) File.Delete(Path.Combine(Package.Folder, "setting.ini"))))

        Assert.Equal({Package.Expired, "ファイルが見つかりません"}, Refusals(Sub(p) File.Delete(Package.Archive), "AllowPRG=1"))
        ' A past AllowDate leaves only the expiry refusal.
        Assert.Equal({Package.Expired}, Refusals(Sub(p) Return, "AllowPRG=1", "AllowDate=" & Date.Today.AddDays(-1).ToString("yyyy/MM/dd")))

        Dim target As Process = Nothing
        Assert.Equal({"AD-1/EcoNaviの起動中は実行できません", Package.Expired},
            Refusals(Sub(p) target = Running(p, "DATAMAN"), "AllowPRG=5"))
        target.Kill()
        ' AllowInUsing=TRUE lets the start go on while DATAMAN runs.
        Assert.Equal({Package.Expired}, Refusals(Sub(p) target = Running(p, "DATAMAN"), "AllowPRG=5", "AllowInUsing=TRUE"))
        target.Kill()
        ' A process with the test host's own name counts as a second instance.
        Assert.Equal({"２重起動はできません。", Package.Expired},
            Refusals(Sub(p) target = Running(p, Process.GetCurrentProcess().ProcessName), "AllowPRG=4"))
        target.Kill()
    End Sub

    <Fact>
    Public Sub InfoShowsThe7ZipLicence()
        Using p As New Package("AllowPRG=1")
            p.Show()
            p.Click("Button4_Click")
            Assert.Contains("「7-zip」のライセンスは「GNU LGPL」に準拠します。", p.Messages.Last())
        End Using
    End Sub

    <Fact>
    Public Sub CancelClosesTheWindow()
        Using p As New Package()
            ' The form is created but never shown; Cancel must still dispose it.
            p.Form = New update_cab.Form1()
            p.Click("Button1_Click")
            Assert.True(p.Form.IsDisposed)
        End Using
    End Sub

End Class
