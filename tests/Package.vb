' A package as the program finds it under dotnet test: Application.StartupPath is the test host's
' folder, so setting.ini and the archive are written there and removed after. A timer reads and
' closes Form1's message boxes and answers its Browse dialog.
Public Class Package
    Implements IDisposable

    Public Shared ReadOnly Folder As String = Application.StartupPath
    Public Shared ReadOnly Archive As String = Path.Combine(Folder, "update.7z")
    Const AppPaths As String = "Software\Microsoft\Windows\CurrentVersion\App Paths"
    ' The expiry refusal that every start shows, as no package here sets an AllowDate ahead.
    Public Const Expired As String = "使用期限を経過したため実行できません。"

    Public ReadOnly Temp As String = Path.Combine(Path.GetTempPath(), "updatecab-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    ' The folder that the Browse dialog is accepted with; Nothing cancels it.
    Public BrowseTo As String
    Public Form As update_cab.Form1
    Private WithEvents Answer As New Timer With {.Interval = 50}

    Shared Sub New()
        ' Mono takes the registry's folder from this at its first registry call.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Path.GetTempPath(), "updatecab-registry"))
    End Sub

    Public Sub New(ParamArray settings As String())
        Directory.CreateDirectory(Temp)
        File.WriteAllText(Path.Combine(Folder, "setting.ini"),
            "[SETTING]" & vbCrLf & "ArchiveFile=update.7z" & vbCrLf & String.Join(vbCrLf, settings) & vbCrLf)
        File.WriteAllText(Archive, "")
        Answer.Start()
    End Sub

    ' Shown modally, so the window that the expiry refusal closes is hidden, not disposed, and its
    ' handlers (Browse among them, which owns a dialog) can still be run on it.
    Public Function Show() As update_cab.Form1
        Form = New update_cab.Form1()
        Form.ShowDialog()
        Return Form
    End Function

    ' Runs one of Form1's private event handlers, as its button does.
    Public Sub Click(handler As String)
        GetType(update_cab.Form1).GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance) _
            .Invoke(Form, New Object() {Form, EventArgs.Empty})
    End Sub

    ' Writes a file under Temp, with its folders, and returns its full path.
    Public Function MakeFile(name As String, Optional text As String = "") As String
        Dim full As String = Path.Combine(Temp, name)
        Directory.CreateDirectory(Path.GetDirectoryName(full))
        File.WriteAllText(full, text)
        Return full
    End Function

    ' An AD-1/EcoNavi install under Temp: exes\cmninfo.ini, registered as CG2000.exe's folder.
    Public Function Product(name As String, version As String) As String
        Dim folder As String = Path.Combine(Temp, "product")
        MakeFile("product/exes/cmninfo.ini", "[SystemInfo]" & vbCrLf & "PRODUCT_NAME=" & name & vbCrLf & "PRODUCT_VER=" & version)
        AppPath("CG2000.exe", folder & "\")
        Return folder
    End Function

    ' The install folder that the program reads from HKLM's App Paths key of the exe.
    Public Shared Sub AppPath(exe As String, value As String)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey(AppPaths & "\" & exe)
            key.SetValue("Path", value)
        End Using
    End Sub

    Private Sub Answer_Tick(sender As Object, e As EventArgs) Handles Answer.Tick
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim owner As FieldInfo = open.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
            If text IsNot Nothing Then
                Messages.Add(text.GetValue(open))
                open.Close()
            ElseIf owner IsNot Nothing AndAlso open.Visible Then
                If BrowseTo Is Nothing Then
                    open.DialogResult = DialogResult.Cancel
                Else
                    CType(owner.GetValue(open), FolderBrowserDialog).SelectedPath = BrowseTo
                    open.DialogResult = DialogResult.OK
                End If
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Answer.Stop()
        Form?.Dispose()
        File.Delete(Path.Combine(Folder, "setting.ini"))
        File.Delete(Archive)
        File.Delete(Path.Combine(Folder, "7za.exe"))
        Directory.Delete(Temp, True)
        Registry.LocalMachine.DeleteSubKeyTree(AppPaths, False)
    End Sub

End Class
