Imports System.IO
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The start, the platform choice and the activity log of frmMain.</summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New frmMain()

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The tool paths are relative, so this empty folder as current directory means no tools
        ' are found until a test creates them; the directory is process-wide, which is why the
        ' assembly turns off parallel tests.
        Directory.SetCurrentDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub StartOpensMainFormWithWelcomeAndPlatformFromSetting()
        Dim log As String = Nothing
        ' Run blocks in its message loop until the main form closes, so the check is queued first;
        ' closing the form ends Run.
        Later(Sub()
                  Dim main As frmMain = Application.OpenForms.OfType(Of frmMain)().Single()
                  log = main.txtActivity.Text
                  main.Close()
              End Sub)
        ' With no arguments the startup form comes up and picks its platform from the saved
        ' setting, which these asserts expect to be Linux.
        Call New Global.NbspGis.My.MyApplication().Run(New String() {})

        Assert.Contains("Welcome to Noaaport GIS Tools" & vbNewLine, log)
        Assert.EndsWith("Platform Selected: Linux/Mac/*nix" & vbNewLine &
                        "Error: The tools for this platform have not been detected in the nix_gis directory in the program root." & vbNewLine, log)
    End Sub

    <Fact>
    Public Sub ChoosingPlatformSetsItsToolsAndLooksForThem()
        form.Show()
        form.rbWindows.Checked = True
        Assert.EndsWith("Platform Selected: Windows" & vbNewLine &
                        "Error: The tools for this platform have not been detected in the win_gis directory in the program root." & vbNewLine, form.txtActivity.Text)
        Assert.Equal({"win_gis/nbspunz.exe", "win_gis/nbspsatgis.exe", "win_gis/nbspradgis.exe"}, {form.unz_gis, form.sat_gis, form.rad_gis})

        ' Empty files at these six paths are enough for both platforms' tools to be detected, so
        ' later choices log no error line.
        For Each tool As String In {"win_gis/nbspunz.exe", "win_gis/nbspsatgis.exe", "win_gis/nbspradgis.exe", "nix_gis/nbspunz", "nix_gis/nbspsatgis", "nix_gis/nbspradgis"}
            Directory.CreateDirectory(Path.GetDirectoryName(tool))
            File.WriteAllText(tool, "")
        Next
        form.rbLinux.Checked = True
        ' The earlier Windows choice still ends with its error line, just before the new one.
        Assert.EndsWith("directory in the program root." & vbNewLine & "Platform Selected: Linux/Mac/*nix" & vbNewLine, form.txtActivity.Text)
        Assert.Equal({"nix_gis/nbspunz", "nix_gis/nbspsatgis", "nix_gis/nbspradgis"}, {form.unz_gis, form.sat_gis, form.rad_gis})
        form.rbWindows.Checked = True
        Assert.EndsWith("Linux/Mac/*nix" & vbNewLine & "Platform Selected: Windows" & vbNewLine, form.txtActivity.Text)
    End Sub

    <Fact>
    Public Sub LogIsWipedOnceItHoldsMoreThanThirtyLines()
        form.Show()
        ' Each change logs a platform line and an error line, far beyond thirty, so the log must
        ' have been wiped.
        For i As Integer = 1 To 15
            form.rbWindows.Checked = True
            form.rbLinux.Checked = True
        Next
        Dim lines As String() = form.txtActivity.Lines
        Assert.DoesNotContain("Welcome to Noaaport GIS Tools", lines)
        Assert.InRange(lines.Length, 2, 32)
        ' Lines ends with an empty string after the final newline, so the last choice sits third
        ' from the end, ahead of its error line.
        Assert.Equal("Platform Selected: Linux/Mac/*nix", lines(lines.Length - 3))
    End Sub

    ''' <summary>Runs answer on this thread's message loop once it is idle, as in a dialog.</summary>
    Private Shared Sub Later(ByVal answer As Action)
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   ' Stopping before the answer keeps a later tick from running it
                                   ' again.
                                   timer.Stop()
                                   answer()
                               End Sub
        timer.Start()
    End Sub
End Class
