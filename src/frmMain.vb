' Lets the user pick a platform and then input and output files, and runs one of three external
' command-line tools to uncompress a file or convert it to an ASCII grid or a shapefile. The
' platform radio buttons set three shared path fields, and each action button reads them. Each
' button builds a quoted command line and hands it to RunProcess, which runs the tool on a
' background thread and posts a finish line to the activity log through appendStatus. On load, the
' "platform" app setting picks which platform button to check, and that button's handler sets the
' paths.
Imports System.Threading
Imports System.Configuration

Public Class frmMain
    ''' <summary>
    ''' Tool paths are relative, so they resolve against the process's current directory. These
    ''' defaults match the Windows branch, so they hold until a platform handler runs.
    ''' </summary>
    Public sat_gis As String = "win_gis/nbspsatgis.exe"
    Public rad_gis As String = "win_gis/nbspradgis.exe"
    Public unz_gis As String = "win_gis/nbspunz.exe"

    ''' <summary>
    ''' The handler runs for both checking and unchecking, so the Checked test limits the path
    ''' change to the newly selected button.
    ''' </summary>
    Private Sub rbWindows_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbWindows.CheckedChanged
        If rbWindows.Checked = True Then
            sat_gis = "win_gis/nbspsatgis.exe"
            rad_gis = "win_gis/nbspradgis.exe"
            unz_gis = "win_gis/nbspunz.exe"
            appendStatus("Platform Selected: Windows")
            ' A missing tool only logs a warning. The paths are still switched, and a later run
            ' fails inside RunProcess instead.
            If Not System.IO.File.Exists("win_gis/nbspunz.exe") Or Not System.IO.File.Exists("win_gis/nbspradgis.exe") Or Not System.IO.File.Exists("win_gis/nbspsatgis.exe") Then
                appendStatus("Error: The tools for this platform have not been detected in the win_gis directory in the program root.")
            End If
            Return
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the Windows handler but uses extensionless binaries under nix_gis.
    ''' </summary>
    Private Sub rbLinux_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbLinux.CheckedChanged
        If rbLinux.Checked = True Then
            sat_gis = "nix_gis/nbspsatgis"
            rad_gis = "nix_gis/nbspradgis"
            unz_gis = "nix_gis/nbspunz"
            appendStatus("Platform Selected: Linux/Mac/*nix")
            If Not System.IO.File.Exists("nix_gis/nbspunz") Or Not System.IO.File.Exists("nix_gis/nbspradgis") Or Not System.IO.File.Exists("nix_gis/nbspsatgis") Then
                appendStatus("Error: The tools for this platform have not been detected in the nix_gis directory in the program root.")
            End If
            Return
        End If
    End Sub

    Private Sub btnUncompress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUncompress.Click
        Dim res As DialogResult = OpenFileDialog1.ShowDialog
        Dim infile = OpenFileDialog1.FileName
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If

        ' Clearing the filter undoes any filter left on the shared dialog by the ASCII or
        ' shapefile buttons.
        SaveFileDialog1.Filter = ""
        res = SaveFileDialog1.ShowDialog
        Dim outfile As String = SaveFileDialog1.FileName
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim z_option As String = ""
        ' "-C" is passed only when the radar product type is selected; otherwise the tool gets no
        ' type flag.
        If rbRad.Checked = True Then
            z_option = "-C "
        End If
        ' Both paths are quoted so spaces survive. With radar selected, output out.dat and input
        ' in.gz, the arguments become -C, then -o "out.dat" "in.gz".
        RunProcess(unz_gis, z_option + " -o """ + outfile + """ """ + infile + """", "Finished Uncompressing " + outfile)
        Return
    End Sub
    ''' <summary>
    ''' Starts the tool on a background thread and returns "S" at once, before the tool has run.
    ''' Completion, or the error that kept the tool from starting, shows only in the activity log.
    ''' </summary>
    Public Function RunProcess(ByVal strApp As String, ByVal strArguments As String, ByVal strFinish As String) As String
        Dim t As New Threading.Thread(New ThreadStart(Sub()
                                                          Dim proc As New Process
                                                          proc.StartInfo.FileName = strApp
                                                          proc.StartInfo.Arguments = strArguments
                                                          proc.StartInfo.RedirectStandardOutput = True
                                                          proc.StartInfo.UseShellExecute = False
                                                          proc.StartInfo.CreateNoWindow = True
                                                          Try
                                                              proc.Start()
                                                              ' Reading the output to its end keeps the tool
                                                              ' from blocking on a full pipe.
                                                              proc.StandardOutput.ReadToEnd()
                                                              proc.WaitForExit()
                                                          Catch ex As Exception
                                                              ' A start failure replaces the finish message, so
                                                              ' the log shows the error instead of a false
                                                              ' success.
                                                              strFinish = "Error: Could not start " + strApp + ". " + ex.Message
                                                          End Try
                                                          proc.Dispose()
                                                          Try
                                                              ' The worker thread cannot touch the text box, so
                                                              ' the log update is marshalled onto the UI thread.
                                                              Me.Invoke(New MethodInvoker(Sub()
                                                                                              appendStatus(strFinish)
                                                                                          End Sub))
                                                          Catch ex As InvalidOperationException
                                                              ' The form was closed while the tool ran.
                                                          End Try
                                                      End Sub))
        t.Start()
        Return "S"
    End Function

    Private Sub appendStatus(ByVal status As String)
        ' When the log has more than 30 lines it is wiped before the new line is added, so it
        ' never grows without limit.
        If txtActivity.Lines.Count > 30 Then
            txtActivity.Text = ""
        End If
        txtActivity.Text = txtActivity.Text + status + vbNewLine
    End Sub

    Private Sub btnASCII_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnASCII.Click
        Dim res As DialogResult = OpenFileDialog1.ShowDialog
        Dim infile = OpenFileDialog1.FileName
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        SaveFileDialog1.Filter = "ASCII Grid Files (*.asc)|*.asc"
        res = SaveFileDialog1.ShowDialog
        Dim outfile As String = SaveFileDialog1.FileName
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If


        ' The -a flag selects ASCII grid output. If neither the satellite nor the radar button is
        ' checked, no tool runs and nothing is logged.
        Dim commandLine As String = "-a """ + outfile + """ """ + infile + """"
        If rbSat.Checked Then
            RunProcess(sat_gis, commandLine, "Finished converting " + infile + " to " + outfile)
        ElseIf rbRad.Checked Then
            RunProcess(rad_gis, commandLine, "Finished converting " + infile + " to " + outfile)
        End If
    End Sub

    Private Sub btnShapefile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShapefile.Click
        Dim res As DialogResult = OpenFileDialog1.ShowDialog
        ' This handler checks for Cancel before reading the file name, unlike the other two
        ' buttons, but the outcome is the same.
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim infile = OpenFileDialog1.FileName
        SaveFileDialog1.Filter = "Shapefiles (*.shp)|*.shp"
        res = SaveFileDialog1.ShowDialog
        If res = Windows.Forms.DialogResult.Cancel Then
            Return
        End If
        Dim outfile As String = SaveFileDialog1.FileName

        ' The -p flag selects shapefile output, passed to the same satellite or radar tool as the
        ' ASCII conversion.
        Dim commandLine As String = "-p """ + outfile + """ """ + infile + """"
        If rbSat.Checked Then
            RunProcess(sat_gis, commandLine, "Finished converting " + infile + " to " + outfile)
        ElseIf rbRad.Checked Then
            RunProcess(rad_gis, commandLine, "Finished converting " + infile + " to " + outfile)
        End If
    End Sub
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim pf As String = "win"
        appendStatus("Welcome to Noaaport GIS Tools")
        appendStatus("By Alex Sample, Sam Example, NBSP/Weather Example")
        Try
            ' If the setting is absent, AppSettings returns Nothing, and ToLower throws. The Catch
            ' then falls back to "win".
            pf = ConfigurationManager.AppSettings("platform")
            pf = pf.ToLower
        Catch ex As Exception
            pf = "win"
        End Try
        ' Setting Checked raises the CheckedChanged handler, which sets the tool paths and checks
        ' for the files. Any value other than "nix" selects Windows.
        If pf = "win" Then
            Me.rbWindows.Checked = True
        ElseIf pf = "nix" Then
            Me.rbLinux.Checked = True
        Else
            Me.rbWindows.Checked = True
        End If
    End Sub
End Class
