' Applies an incremental update, shipped as a 7-Zip archive beside the executable, to an installed
' product folder chosen by the AllowPRG setting. On load, ImportSetting fills the class fields
' from setting.ini, then BootChk, the expiry check and the archive check run. The product folder
' is then found from the registry or a fixed path, and the matching check routine fills the
' product, version and status labels and enables Button2 only when the folder qualifies. Button3
' reruns that check for another folder. Button2 extracts with 7za.exe and, for program 4, switches
' the license mode and makes a shortcut, using Label8 and Label11 that CheckLicenseMode set during
' the check.
Imports System.IO
Imports Microsoft.Win32
Imports System.Text
Imports System.Runtime.InteropServices

Public Partial Class Form1

    '定数設定
    Dim ArchFile As String '圧縮ファイル名
    Dim Pass As String 'パスワード
    ''' <summary>
    ''' True only when setting.ini gives a non-empty Password; Button2_Click then adds the -p switch
    ''' to the 7za command line.
    ''' </summary>
    Dim PassFlg As Boolean
    ''' <summary>
    ''' When set, BootChk skips the check for a running target program, so the update can proceed
    ''' while it is open.
    ''' </summary>
    Dim AllowInUsing As Boolean
    Dim Title As String 'フォームタイトル
    Dim Comment As String 'コメント
    Dim NextMsg As String
    Dim EndMsg As String
    Dim AfterBoot As String
    Dim AllowVer As String
    Dim AllowAD1Ver As String
    Dim AllowEcoVer As String
    Dim AllowRev As String
    Dim AllowRevFlg As String
    Dim AllowPMVer As String
    Dim AllowPMVerType As String
    Dim AllowPMType As String
    Dim AllowDate As String
    ''' <summary>
    ''' Selects the target program: 1 to 3 take the cmninfo.ini route, 4 the FileVersionInfo route,
    ''' 5 the fixed-folder route.
    ''' </summary>
    Dim AllowPRG As Integer
    ''' <summary>
    ''' Set as a side effect of PMTypeChk (0 unknown, 1, 2, 3) and compared with AllowPMType in
    ''' PMVerChk.
    ''' </summary>
    Dim PMType As Integer
    ''' <summary>
    ''' Major version of program 4; values below 10 select the older folder layout in PMVerChk and
    ''' PMTypeChk.
    ''' </summary>
    Dim PM_Mver As Integer
    Dim AllowDay As Date
    ''' <summary>
    ''' Path appended directly to the product folder in FileChk, with no separator added, so it must
    ''' begin with a backslash.
    ''' </summary>
    Dim OverWriteFile As String

    Declare Function GetPrivateProfileString Lib "KERNEL32.DLL" Alias "GetPrivateProfileString" _
    (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, _
    ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, _
    ByVal lpFileName As String) As Integer

    Declare Auto Function GetPrivateProfileInt Lib "KERNEL32.DLL" Alias "GetPrivateProfileInt" _
      (ByVal lpApplicationName As String, ByVal lpKeyName As String, _
      ByVal nDefault As Integer, ByVal lpFileName As String) As Integer

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Settings must be loaded first, because BootChk reads AllowPRG and AllowInUsing.
        ImportSetting()
        BootChk()


        If Date.Today > AllowDay Then
            MsgBox("使用期限を経過したため実行できません。", vbOKOnly, "情報")
            Me.Close()
        End If

        If File.Exists(Application.StartupPath & "\" & ArchFile) = False Then
            MsgBox("ファイルが見つかりません", vbOKOnly)
            Me.Close()
        End If

        Me.Text = Title
        Label7.Text = Comment
        ' Values 1 to 5 only change the caption; any other value leaves Label1 as designed.
        If AllowPRG = 1 Then
            Label1.Text = "MADRIC･AD-1フォルダ"
        ElseIf AllowPRG = 2 Then
            Label1.Text = "Madric EcoNaviフォルダ"
        ElseIf AllowPRG = 3 Then
            Label1.Text = "MADRIC･AD-1/Madric EcoNaviフォルダ"
        ElseIf AllowPRG = 4 Then
            Label1.Text = "PRESEN MAGICフォルダ"
        ElseIf AllowPRG = 5 Then
            Label1.Text = "KING･CAD･2000フォルダ"
        End If

        ' Each branch first fills TextBox1 with a folder and then checks it, because every check
        ' routine reads TextBox1.Text.
        If AllowPRG = 4 Then

            LoadPMPath()
            PMVerChk()

        ElseIf AllowPRG = 5 Then

            TextBox1.Text = "C:\KING･CAD･2000"
            KCCheck()

        Else

            LoadADPath()
            ADVerChk()

        End If


    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        Dim f As New FolderBrowserDialog

        f.Description = "フォルダを指定してください。"
        f.RootFolder = Environment.SpecialFolder.Desktop
        f.SelectedPath = TextBox1.Text
        f.ShowNewFolderButton = False

        ' On Cancel, SelectedPath keeps the value preset from TextBox1, so the assignment below
        ' leaves the folder unchanged.
        If f.ShowDialog(Me) = DialogResult.OK Then
            Console.WriteLine(f.SelectedPath)
        End If

        TextBox1.Text = f.SelectedPath

        ' Values 1 to 3 all use the cmninfo.ini check, matching the grouping in Form1_Load.
        If AllowPRG < 4 Then
            ADVerChk()
        ElseIf AllowPRG = 4 Then
            PMVerChk()
        ElseIf AllowPRG = 5 Then
            KCCheck()
        End If

    End Sub

    Private Sub LoadADPath()

        Dim strPath As String

        Dim rkCurrentKey As RegistryKey

        Dim subKeyName As String = "Software\Microsoft\Windows\CurrentVersion\App Paths\CG2000.exe"

        rkCurrentKey = Registry.LocalMachine.OpenSubKey _
            (subKeyName, False)

        ' Stays "-" when the App Paths key is absent, which ADVerChk then reports as not a product
        ' folder.
        strPath = "-"

        If rkCurrentKey IsNot Nothing Then
            strPath = rkCurrentKey.GetValue("Path", 0)
            rkCurrentKey.Close()
        End If

        ' A three-character path such as a drive root "C:\" keeps its trailing backslash; longer
        ' paths lose it so "\exes\" can be appended cleanly.
        If Len(strPath) = 3 Then


        Else
            If strPath.EndsWith("\") = True Then
                strPath = strPath.Substring(0, Len(strPath) - 1)
            End If
        End If

        TextBox1.Text = strPath

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs)
        MakeShortcut()
    End Sub

    Private Sub LoadPMPath()

        Dim strPath As String
        Dim rkCurrentKey As RegistryKey
        Dim subKeyName As String = "Software\Microsoft\Windows\CurrentVersion\App Paths\PMAGIC_P.exe"

        rkCurrentKey = Registry.LocalMachine.OpenSubKey _
            (subKeyName, False)

        strPath = "-"

        If rkCurrentKey IsNot Nothing Then
            strPath = rkCurrentKey.GetValue("Path", 0)
            rkCurrentKey.Close()
        End If

        ' The trailing backslash is removed first so the suffix tests and the character counts
        ' below line up.
        If strPath.EndsWith("\") = True Then
            strPath = strPath.Substring(0, Len(strPath) - 1)
        End If

        ' Shorter values, including the "-" default, cannot hold a subfolder suffix, so TextBox1
        ' is left untouched.
        If Len(strPath) < 8 Then
            Exit Sub
        End If

        ' The registered path points at a subfolder of the install root: "X\Presen" loses 7
        ' characters (a backslash plus six letters) giving "X" and marks major 9; any other value
        ' loses 8 characters, matching "\Program", and marks major 10.
        If strPath.EndsWith("Presen") = True Then
            strPath = strPath.Substring(0, Len(strPath) - 7)
            PM_Mver = 9
        Else
            strPath = strPath.Substring(0, Len(strPath) - 8)
            PM_Mver = 10
        End If

        TextBox1.Text = strPath

        Console.WriteLine("PM_MVer:" & PM_Mver)

    End Sub

    ''' <summary>
    ''' Returns the value for the key, or an empty string when the key or file is missing; the
    ''' 128-character buffer truncates longer values.
    ''' </summary>
    Public Function ReadIni(ByVal secName As String, ByVal KeyName As String, ByVal fileName As String) As String

        Dim sb As New System.Text.StringBuilder()
        sb.Capacity = 128
        GetPrivateProfileString(secName, KeyName, "", sb, sb.Capacity, fileName)

        Return sb.ToString()

    End Function

    Sub ADVerChk()

        ' The product's cmninfo.ini supplies the product name and version shown in Label5 and
        ' Label3.
        Dim cmnInfoFile As String = TextBox1.Text & "\exes\" & "cmninfo.ini"

        If File.Exists(cmnInfoFile) = False Then
            Label5.Text = "-"
            Label3.Text = "-"
            Label4.Text = "対象製品のフォルダではありません"
            Button2.Enabled = False
            Exit Sub
        End If

        'stringデータ取得
        Label5.Text = ReadIni("SystemInfo", "PRODUCT_NAME", cmnInfoFile)
        Label3.Text = ReadIni("SystemInfo", "PRODUCT_VER", cmnInfoFile)

        'AD-1対象品かチェック
        If Label5.Text.IndexOf("AD-1") >= 0 Then
            If AllowPRG = 1 Or AllowPRG = 3 Then
                AllowVer = AllowAD1Ver
            Else
                Label4.Text = "対象製品ではありません"
                Button2.Enabled = False
                Exit Sub
            End If
        ElseIf Label5.Text.IndexOf("EcoNavi") >= 0 Then
            If AllowPRG = 2 Or AllowPRG = 3 Then
                AllowVer = AllowEcoVer
            Else
                Label4.Text = "対象製品ではありません"
                Button2.Enabled = False
                Exit Sub
            End If
        End If

        ' VerChk and RevChk return True when the installed value is not listed, so True means the
        ' folder is rejected.
        If VerChk(AllowVer) = True Then
            Label4.Text = "更新対象ではありません(V)"
            Button2.Enabled = False
            Exit Sub
        End If

        If RevChk(AllowRev) = True Then
            Label4.Text = "更新対象ではありません(R)"
            Button2.Enabled = False
            Exit Sub
        End If

        ' FileChk returns True when the configured file is missing, which blocks the update.
        If FileChk(OverWriteFile) = True Then
            Label4.Text = "上書き対象が見つかりません"
            Button2.Enabled = False
        Else
            Label4.Text = "更新できます"
            Button2.Enabled = True
        End If

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        Dim UpdatePath As String = TextBox1.Text
        Dim extractorExeName As String = "7za.exe"
        Dim args As String

        ' The archive and 7za.exe are looked up in the startup folder, as checked on load.
        ChDir(Application.StartupPath)
        If File.Exists(ArchFile) = False Then
            MsgBox("圧縮ファイルが見つかりません")
            Exit Sub
        End If

        If File.Exists(extractorExeName) = False Then
            MsgBox("解凍プログラムが見つかりません")
            Exit Sub
        End If


        'argsにコマンドライン引数を用意する
        If PassFlg = True Then

            ' 7za switches: x extracts with stored paths, -y answers yes to every overwrite
            ' prompt, -o sets the output folder and -p the password; each value is wrapped in
            ' quotes so paths with spaces survive.
            args = "x -y -o""" & UpdatePath & """ -p""" & Pass & """ """ & ArchFile & """"

        Else

            args = "x -y -o""" & UpdatePath & """ """ & ArchFile & """"

        End If

        'コマンドラインを作成する
        Dim psi As New System.Diagnostics.ProcessStartInfo()
        psi.FileName = extractorExeName
        psi.Arguments = args
        psi.WindowStyle = ProcessWindowStyle.Hidden

        '起動する
        Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)

        '終了するまで待機する
        p.WaitForExit()

        ' 7-Zip returns 0 only when the extraction succeeded.
        If p.ExitCode <> 0 Then
            MsgBox("解凍に失敗しました")
            Exit Sub
        End If

        ' The license mode and its tool's shortcut belong to PRESEN MAGIC alone.
        If AllowPRG = 4 Then
            ChangeLicenseMode()
            ' MakeShortcut points the shortcut at the product's Program subfolder, so it follows
            ' the extraction.
            MakeShortcut()
        End If

        ' A "|" in EndMsg becomes a line break, e.g. "Done|Restart" shows on two lines.
        MsgBox(Replace(EndMsg, "|", vbCrLf))

        p.Close()
        p.Dispose()

        If AfterBoot = "" Then
            Me.Close()
        Else
            ' "{path}" in AfterBoot is replaced by the updated folder, so the command can start a
            ' program inside it.
            System.Diagnostics.Process.Start(Replace(AfterBoot, "{path}", UpdatePath))
            Me.Close()
        End If


    End Sub

    Private Sub AfterProcess(strCmd As String)

        Dim psi As New System.Diagnostics.ProcessStartInfo()

        psi.FileName = strCmd

        Dim p As System.Diagnostics.Process = System.Diagnostics.Process.Start(psi)

        p.WaitForExit()

        p.Close()
        p.Dispose()

        Me.Close()

    End Sub

    Private Sub BootChk()

        ' The process list includes this instance, so more than one entry means another copy is
        ' already running.
        If System.Diagnostics.Process.GetProcessesByName(
            System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            MsgBox("２重起動はできません。")
            Me.Close()
        End If

        If AllowInUsing = True Then
            Console.WriteLine("動作中起動：OK")
            Exit Sub
        End If

        Dim vProcess As String
        Dim vMsg As String

        ' The running-program check looks for a process by name; program 4 has its own process
        ' name and all other values share one.
        If AllowPRG = 4 Then
            vProcess = "PMAGIC_P"
            vMsg = "PRESEN MAGICの起動中は実行できません"
        Else
            vProcess = "DATAMAN"
            vMsg = "AD-1/EcoNaviの起動中は実行できません"
        End If


        Dim ps As System.Diagnostics.Process()

        ps = System.Diagnostics.Process.GetProcessesByName(
            vProcess)


        If ps.Length <> 0 Then
            MsgBox(vMsg)
            Me.Close()
        End If


    End Sub

    Private Sub ImportSetting()

        PassFlg = False
        Dim ret As String
        Dim settingIniFile As String = Application.StartupPath & "\setting.ini"

        If File.Exists(settingIniFile) = False Then
            MsgBox("設定ファイルが見つかりません")
            Me.Close()
        End If

        'stringデータ取得
        Title = ReadIni("SETTING", "Title", settingIniFile)
        Comment = ReadIni("SETTING", "Comment", settingIniFile)
        ArchFile = ReadIni("SETTING", "ArchiveFile", settingIniFile)
        Pass = ReadIni("SETTING", "Password", settingIniFile)
        ' Any non-empty Password enables the -p switch, including the special value replaced
        ' below.
        If Len(Pass) > 0 Then
            PassFlg = True
        End If
        ' The keyword "common" in setting.ini stands for a fixed password built into this program.
        If Pass = "common" Then
            Pass = "ARCHIVE_PASSWORD_PLACEHOLDER"
        End If
        'AD-1
        AllowAD1Ver = ReadIni("SETTING", "AllowAD1Ver", settingIniFile)
        'EcoNavi
        AllowEcoVer = ReadIni("SETTING", "AllowEcoVer", settingIniFile)
        'PM
        AllowPMVer = ReadIni("SETTING", "AllowPMVer", settingIniFile)
        ' Val turns the text into a number (0 when empty or non-numeric) before it is stored.
        AllowPMVerType = Val(ReadIni("SETTING", "AllowPMVerType", settingIniFile))
        AllowPMType = Val(ReadIni("SETTING", "AllowPMType", settingIniFile))
        'RevもしくはPMタイプチェック
        AllowRev = ReadIni("SETTING", "AllowRev", settingIniFile)
        AllowRevFlg = ReadIni("SETTING", "AllowRevFlg", settingIniFile)
        '対象プログラムか（AD，EcoNavi，PM）
        AllowPRG = Val(ReadIni("SETTING", "AllowPRG", settingIniFile))
        '有効期限
        AllowDate = ReadIni("SETTING", "AllowDate", settingIniFile)
        '実行後チェック
        AfterBoot = ReadIni("SETTING", "AfterBoot", settingIniFile)
        'エンドメッセージ
        EndMsg = ReadIni("SETTING", "EndMsg", settingIniFile)
        '動作中実行
        ret = ReadIni("SETTING", "AllowInUsing", settingIniFile)
        ' Only the exact text "TRUE" enables this; any other value, including "true", leaves it
        ' off.
        If ret = "TRUE" Then
            AllowInUsing = True
        Else
            AllowInUsing = False
        End If
        OverWriteFile = ReadIni("SETTING", "OverWriteFile", settingIniFile)

        'エンドメッセージ
        If EndMsg = "" Then
            EndMsg = "完了しました"
        End If

        '有効期限
        If AllowDate = "" Then
            ' Without AllowDate a fixed built-in expiry applies; a value CDate cannot parse raises
            ' an error here.
            AllowDay = CDate("2020/12/31")
        Else
            AllowDay = CDate(AllowDate)
        End If


        Console.WriteLine("タイトル:" & Title)
        Console.WriteLine("コメント:" & Comment)
        Console.WriteLine("圧縮ファイル名:" & ArchFile)
        ' The password itself is masked; only whether one is set is written.
        Console.WriteLine("パスワード:" & "****" & " " & PassFlg)
        Console.WriteLine("圧縮ファイル名:" & ArchFile)
        Console.WriteLine("対象プログラム:" & Me.AllowPRG)
        Console.WriteLine("対象バージョンAD1:" & AllowAD1Ver)
        Console.WriteLine("対象バージョンEco:" & AllowEcoVer)
        Console.WriteLine("対象バージョンPM:" & AllowPMVer)
        Console.WriteLine("対象PMVerタイプ:" & AllowPMVerType)
        Console.WriteLine("対象PMタイプ:" & AllowPMType)
        Console.WriteLine("対象リビジョン:" & AllowRev)
        Console.WriteLine("対象Revフラグ:" & AllowRevFlg)
        Console.WriteLine("使用期限日:" & AllowDay)
        Console.WriteLine("終了後実行:" & AfterBoot)
        Console.WriteLine("使用中実行可:" & AllowInUsing)
        Console.WriteLine("対象ファイル:" & OverWriteFile)

    End Sub

    ''' <summary>
    ''' Returns True when the first four characters of Label3, wrapped as "&lt;xxxx&gt;", are absent
    ''' from CompareVer; e.g. version "V120R3" gives "&lt;V120&gt;", and CompareVer
    ''' "&lt;V110&gt;&lt;V120&gt;" contains it, so the result is False and the folder passes.
    ''' </summary>
    Private Function VerChk(CompareVer As String) As Boolean

        Dim DestVer As String
        DestVer = "<" & Mid(Label3.Text, 1, 4) & ">"
        Console.WriteLine("バージョン:" & DestVer)
        VerChk = False
        If IsNothing(CompareVer) = True Then
            VerChk = False
        Else
            Console.WriteLine(CompareVer.IndexOf(DestVer))
            If CompareVer.IndexOf(DestVer) < 0 Then
                VerChk = True
            End If
        End If

    End Function

    Private Function RevChk(CompareRev As String) As Boolean

        Dim DestRev As String
        ' Everything from the fifth character on is the revision; with "V120R3" this gives "<R3>",
        ' which must appear in AllowRev.
        DestRev = "<" & Mid(Label3.Text, 5) & ">"
        Console.WriteLine("リビジョン:" & DestRev)
        RevChk = False

        ' Only the exact text "FALSE" disables the revision check; any other AllowRevFlg value
        ' applies it.
        If AllowRevFlg = "FALSE" Then
            Exit Function
        End If

        Console.WriteLine(CompareRev.IndexOf(DestRev))
        If CompareRev.IndexOf(DestRev) < 0 Then
            RevChk = True
        End If

    End Function

    Private Function FileChk(fileName As String) As Boolean

        FileChk = False

        ' An empty OverWriteFile means no file is required, so the check always passes.
        If OverWriteFile = "" Then
            Exit Function
        End If

        If File.Exists(TextBox1.Text & OverWriteFile) = True Then
            Exit Function
        Else
            FileChk = True
        End If

    End Function

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        MsgBox("この差分更新プログラムでは「7-zip」の一部である" & vbCrLf &
            "「7za」を利用しています。" & vbCrLf &
            "「7-zip」のライセンスは「GNU LGPL」に準拠します。" & vbCrLf &
            vbCrLf &
            "以下のサイトより取得しました。" & vbCrLf &
            "　　　http://sevenzip.sourceforge.jp/")

    End Sub

    Private Sub PMVerChk()

        Dim productExe As String = TextBox1.Text & "\Program\" & "PMAGIC_P.exe"

        ' PM_Mver here still holds the value from LoadPMPath; major versions below 10 keep the
        ' executable under "Presen" instead of "Program".
        If PM_Mver < 10 Then
            productExe = TextBox1.Text & "\Presen\" & "PMAGIC_P.exe"
        End If

        If File.Exists(productExe) = False Then
            Label5.Text = "-"
            Label3.Text = "-"
            Label4.Text = "対象製品のフォルダではありません"
            Button2.Enabled = False
            Exit Sub
        End If

        Dim Fvi As FileVersionInfo = FileVersionInfo.GetVersionInfo(productExe)

        'stringデータ取得
        PM_Mver = Fvi.ProductMajorPart
        Console.WriteLine(Fvi.ProductMajorPart)
        Label5.Text = Fvi.ProductName
        ' PMTypeChk also sets PMType, which the product type check below depends on.
        Label3.Text = Fvi.ProductVersion & "  " & PMTypeChk(TextBox1.Text & "\Program")

        'バージョンチェック
        Console.WriteLine(Fvi.ProductVersion.IndexOf(AllowPMVer))
        ' AllowPMVerType 1 matches AllowPMVer as a substring of the full version; otherwise
        ' AllowPMVer lists majors in brackets, e.g. "<9><10>" accepts major 10.
        If AllowPMVerType = 1 Then
            If Fvi.ProductVersion.IndexOf(AllowPMVer) = -1 Then
                Label4.Text = "更新対象ではありません(V)"
                Button2.Enabled = False
                Exit Sub
            End If
        Else
            '10.xの場合
            If AllowPMVer.IndexOf("<" & PM_Mver & ">") < 0 Then
                Label4.Text = "更新対象ではありません(V)"
                Button2.Enabled = False
                Exit Sub
            End If
        End If

        '製品タイプチェック
        If AllowPMType = 4 Then
            'All

        ElseIf PMType <> AllowPMType Then

            Console.WriteLine(PMType)

            Label4.Text = "更新対象ではありません(T)"
            Button2.Enabled = False
            Exit Sub
        End If

        ' CheckLicenseMode fills Label8 and Label11; Button2_Click later reads Label11 through
        ' ChangeLicenseMode, so this call must precede the update.
        CheckLicenseMode()
        If Label8.Text = "-" Then
            Label4.Text = "更新対象を識別できません"
            Button2.Enabled = False
        ElseIf Label8.Text = "WEB" Then
            Label4.Text = "既にWebライセンス認証方式です"
            Button2.Enabled = False
        Else
            Label4.Text = "更新できます"
            Button2.Enabled = True
        End If

    End Sub

    Private Function PMTypeChk(ByVal TargetPath As String) As String


        ' Older major versions keep these DLLs in "Bin" rather than "Program", e.g. "X\Program"
        ' becomes "X\Bin".
        If PM_Mver < 10 Then
            TargetPath = Replace(TargetPath, "Program", "Bin")
        End If

        ' The first DLL found wins, so when several are present the order of these tests decides
        ' the type.
        If File.Exists(TargetPath & "\" & "RUSP95cd.dll") = True Then
            PMTypeChk = "デモ版"
            PMType = 2
        ElseIf File.Exists(TargetPath & "\" & "RUSP95cp.dll") = True Then
            PMTypeChk = "製品版"
            PMType = 1
        ElseIf File.Exists(TargetPath & "\" & "RUSP95cs.dll") = True Then
            PMTypeChk = "スクール版"
            PMType = 3
        Else
            PMTypeChk = "不明"
            PMType = 0
        End If

    End Function

    Private Sub KCCheck()

        Dim productExe As String = TextBox1.Text & "\EXES\kc2000.exe"
        If File.Exists(productExe) = False Then
            Label5.Text = "-"
            Label3.Text = "-"
            Label4.Text = "対象製品のフォルダではありません"
            Button2.Enabled = False
            Exit Sub
        End If

        Label5.Text = "KING･CAD･2000"
        Dim LastModDate As Date
        LastModDate = File.GetLastWriteTime(productExe)
        ' The version is inferred only from the executable's last-write time falling inside a
        ' fixed window; inside it the folder is labelled 4.0 and accepted.
        If LastModDate > "2013/8/1" And LastModDate < "2014/12/1" Then
            Label3.Text = "4.0"
            Label4.Text = "更新できます"
            Button2.Enabled = True
        Else
            Label3.Text = "-"
            Label4.Text = "更新対象ではありません"
            Button2.Enabled = False
        End If

    End Sub

    Private Sub FolderDelete(ByVal strPath As String)
        If System.IO.Directory.Exists(strPath) Then
            System.IO.Directory.Delete(strPath, True)
        End If
    End Sub

    Private Sub CheckLicenseMode()

        Dim Mode As String
        Dim BitNum As String = "-"
        Dim rkCurrentKey As RegistryKey
        Dim subKeyName As String = "SOFTWARE\WOW6432Node\ralvatra\PRESEN MAGIC"

        rkCurrentKey = Registry.LocalMachine.OpenSubKey _
            (subKeyName, False)

        Mode = "-"

        ' The 32-bit view under WOW6432Node is tried first, then the native key; if neither exists
        ' Mode stays "-", which PMVerChk reports as unidentifiable.
        If rkCurrentKey IsNot Nothing Then
            Mode = rkCurrentKey.GetValue("ActivationType", "-")
            rkCurrentKey.Close()
        Else
            subKeyName = "SOFTWARE\ralvatra\PRESEN MAGIC"

            rkCurrentKey = Registry.LocalMachine.OpenSubKey _
                (subKeyName, False)
            If rkCurrentKey IsNot Nothing Then
                Mode = rkCurrentKey.GetValue("ActivationType", "-")
                rkCurrentKey.Close()
            Else


            End If
        End If

        ' The first three characters of the system folder give the system drive root, e.g. "C:\".
        Dim strSYSPath As String = System.Environment.GetFolderPath(
Environment.SpecialFolder.System).Substring(0, 3)

        ' A "Program Files (x86)" folder on that drive is taken to mean a 64-bit OS.
        If IO.Directory.Exists(strSYSPath & "Program Files (x86)") Then
            BitNum = "64bit"
        Else
            BitNum = "32bit"
        End If
        Label8.Text = Mode
        Label11.Text = BitNum

    End Sub

    Private Sub ChangeLicenseMode()

        Dim subKeyName As String

        ' The registry path is chosen from the label text CheckLicenseMode set, matching the key
        ' it read from.
        If Label11.Text = "64bit" Then
            subKeyName = "SOFTWARE\WOW6432Node\ralvatra\PRESEN MAGIC"
        ElseIf Label11.Text = "32bit" Then
            subKeyName = "SOFTWARE\ralvatra\PRESEN MAGIC"
        Else
            subKeyName = ""
        End If

        If subKeyName = "" Then
            MsgBox("OSの種別を確認できないため続行できません。中止します。", , "確認")
        Else
            Dim rkCurrentKey As RegistryKey

            ' CreateSubKey opens the key if it exists or creates it, and needs write access to
            ' HKEY_LOCAL_MACHINE.
            rkCurrentKey = Registry.LocalMachine.CreateSubKey(subKeyName)
            rkCurrentKey.SetValue("ActivationType", "WEB")
            rkCurrentKey.Close()
        End If


    End Sub

    Private Sub MakeShortcut()

        ' Any error in creating the shortcut jumps to the end, so failures are silent and the
        ' update still counts as finished.
        On Error GoTo ERREND

        MsgBox("「ライセンス管理ツール」の" & vbCrLf & "ショートカットを作成します。")

        Dim ShellObject
        Dim LinkObject
        Dim LinkFolder As String

        ShellObject = CreateObject("WScript.Shell")
        LinkFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu)

        ' The common Start Menu path differs by OS layout; a path containing "ProgramData" gets
        ' the "Programs" subfolder, one containing "Documents" a localized subfolder name.
        If InStr(LinkFolder, "Documents") > 0 Then
            LinkFolder = LinkFolder & "\プログラム\PRESEN MAGIC"
        Else
            If InStr(LinkFolder, "ProgramData") > 0 Then
                LinkFolder = LinkFolder & "\Programs\PRESEN MAGIC"
            End If
        End If

        ' If the product's Start Menu folder does not exist, the shortcut goes to the common
        ' desktop instead.
        If Not System.IO.Directory.Exists(LinkFolder) Then

            MsgBox("対象フォルダが見つからないため、" & vbCrLf & "デスクトップに作成します。")
            LinkFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonDesktopDirectory)

        End If

        LinkObject = ShellObject.CreateShortcut(LinkFolder & "\PMﾗｲｾﾝｽ管理ﾂｰﾙ.lnk")
        With LinkObject
            .targetpath = TextBox1.Text & "\Program" & "\ExWebLiMan.exe"
            .description = ""
            ' The icon and working directory are derived from the target, so they follow whatever
            ' folder TextBox1 holds.
            .iconlocation = .targetpath
            .workingdirectory = System.IO.Path.GetDirectoryName(.targetpath)
            .save()
        End With

ERREND:

    End Sub

End Class
