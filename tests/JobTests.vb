Imports System.IO
Imports System.Text
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip.Compression.Streams
Imports Xunit

''' <summary>
''' The three buttons of frmMain, with the Linux platform and the stand-in tools of stubs/, their
''' file dialogs answered as a user would.
''' </summary>
Public Class JobTests
    Implements IDisposable

    Private Const RadarHeading As String = "SDUS53 KOAX 151200" & vbCr & vbCr & vbLf & "N0RDMX" & vbCr & vbCr & vbLf
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New frmMain()

    Public Sub New()
        Directory.CreateDirectory(folder)
        Directory.SetCurrentDirectory(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs"))
        form.Show()
        ' The dialogs open in the folder that holds the test's files, as a user would browse to it.
        form.OpenFileDialog1.InitialDirectory = folder
        form.SaveFileDialog1.InitialDirectory = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub UncompressInflatesEveryFrame()
        Dim image As Byte() = Satellite()
        Run(form.btnUncompress, Input("sat.z", Frame(image.Take(100)).Concat(Frame(image.Skip(100)))), "sat")
        Assert.Equal(image, File.ReadAllBytes(Path.Combine(folder, "sat")))

        ' Radar products carry a heading ahead of their first frame.
        form.rbRad.Checked = True
        Dim product As Byte() = Radar().Skip(RadarHeading.Length).ToArray()
        Run(form.btnUncompress, Input("rad.z", Encoding.ASCII.GetBytes(RadarHeading).Concat(Frame(product.Take(50))).Concat(Frame(product.Skip(50)))), "rad")
        Assert.Equal(product, File.ReadAllBytes(Path.Combine(folder, "rad")))
    End Sub

    <Fact>
    Public Sub AsciiGridHoldsEachCell()
        Dim heading As String() = {"ncols 3", "nrows 2", "xllcorner 0", "yllcorner 0", "cellsize 1"}
        Run(form.btnASCII, Input("sat", Satellite()), "sat.asc")
        Assert.Equal("ASCII Grid Files (*.asc)|*.asc", form.SaveFileDialog1.Filter)
        Assert.Equal(heading.Concat({"1 2 3", "0 5 6"}), File.ReadAllLines(Path.Combine(folder, "sat.asc")))

        form.rbRad.Checked = True
        Run(form.btnASCII, Input("rad", Radar()), "rad.asc")
        heading(0) = "ncols 4"
        Assert.Equal(heading.Concat({"3 3 0 0", "5 5 5 5"}), File.ReadAllLines(Path.Combine(folder, "rad.asc")))
    End Sub

    <Fact>
    Public Sub ShapefileHoldsPointPerNonZeroCell()
        Run(form.btnShapefile, Input("sat", Satellite()), "sat.shp")
        ' Each point record in the index takes 8 bytes after its 100-byte header.
        Assert.Equal(5L, (New FileInfo(Path.Combine(folder, "sat.shx")).Length - 100) \ 8)
        Assert.True(File.Exists(Path.Combine(folder, "sat.dbf")))
    End Sub

    <Fact>
    Public Sub ToolThatCannotStartIsReportedInLog()
        ' Under stubs/ there are no Windows tools.
        form.rbWindows.Checked = True
        Click(form.btnUncompress, Input("sat.z", Frame(Satellite())), Path.Combine(folder, "sat"))
        WaitFor("Could not start")
        Assert.Contains("Error: Could not start win_gis/nbspunz.exe.", form.txtActivity.Text)
        Assert.False(File.Exists(Path.Combine(folder, "sat")))
    End Sub

    <Fact>
    Public Sub CancellingOpenDialogRunsNothing()
        For Each button As Button In {form.btnUncompress, form.btnASCII, form.btnShapefile}
            Dim log As String = form.txtActivity.Text
            Assert.Equal(1, Click(button))
            Assert.Equal(log, form.txtActivity.Text)
        Next
    End Sub

    ''' <summary>Clicks button, opens infile and saves as outfile in folder, then waits for the tool.</summary>
    Private Sub Run(ByVal button As Button, ByVal infile As String, ByVal outfile As String)
        Click(button, infile, Path.Combine(folder, outfile))
        WaitFor("Finished")
        Assert.Contains(outfile & vbNewLine, form.txtActivity.Text)
        form.txtActivity.Text = ""
    End Sub

    ''' <summary>Lets the tool run until the log holds text, for a minute at most.</summary>
    Private Sub WaitFor(ByVal text As String)
        Dim until As DateTime = Now.AddSeconds(60)
        While Not form.txtActivity.Text.Contains(text) AndAlso Now < until
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' Clicks button and answers each file dialog that it opens with the next of names, as a user
    ''' would: types the name in the file name box and presses Open or Save, or presses Cancel where
    ''' the name is Nothing or none is left. Returns how many dialogs were opened.
    ''' </summary>
    Private Function Click(ByVal button As Button, ByVal ParamArray names As String()) As Integer
        Dim answers As New Queue(Of String)(names)
        Dim opened As Integer = 0
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso Not TypeOf f Is frmMain)
                                       If dialog Is Nothing Then Return
                                       opened += 1
                                       Dim name As String = If(answers.Count > 0, answers.Dequeue(), Nothing)
                                       Dim controls As List(Of Control) = AllControls(dialog)
                                       If name IsNot Nothing Then
                                           controls.OfType(Of ComboBox)().First(Function(box) box.GetType() Is GetType(ComboBox) AndAlso box.DropDownStyle = ComboBoxStyle.DropDown).Text = name
                                       End If
                                       Dim press As String() = If(name Is Nothing, {"Cancel"}, {"Open", "Save"})
                                       controls.OfType(Of Button)().First(Function(b) press.Contains(b.Text)).PerformClick()
                                   End Sub
            timer.Start()
            button.PerformClick()
        End Using
        Return opened
    End Function

    Private Shared Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim found As New List(Of Control)
        For Each child As Control In parent.Controls
            found.Add(child)
            found.AddRange(AllControls(child))
        Next
        Return found
    End Function

    Private Function Input(ByVal name As String, ByVal data As IEnumerable(Of Byte)) As String
        Dim file As String = Path.Combine(folder, name)
        IO.File.WriteAllBytes(file, data.ToArray())
        Return file
    End Function

    Private Shared Function Frame(ByVal data As IEnumerable(Of Byte)) As Byte()
        Dim stream As New MemoryStream()
        Using zlib As New DeflaterOutputStream(stream)
            zlib.Write(data.ToArray(), 0, data.Count())
        End Using
        Return stream.ToArray()
    End Function

    ''' <summary>A 3 by 2 image: heading, product definition block with Nx and Ny, pixels.</summary>
    Private Shared Function Satellite() As Byte()
        Dim pdb(511) As Byte
        pdb(17) = 3
        pdb(19) = 2
        Return Encoding.ASCII.GetBytes("TIGE01 KNES 151200" & vbCr & vbCr & vbLf).Concat(pdb).Concat(New Byte() {1, 2, 3, 0, 5, 6}).ToArray()
    End Function

    ''' <summary>Two radials of four range bins: 2 bins at level 3 then 1 at 0, and 4 bins at level 5.</summary>
    Private Shared Function Radar() As Byte()
        Dim headerAndDescription(119) As Byte
        Return Encoding.ASCII.GetBytes(RadarHeading).Concat(headerAndDescription).Concat(New Byte() {
            &HFF, &HFF, 0, 1, 0, 0, 0, 0, 0, 1, &HFF, &HFF, 0, 0, 0, 0,
            &HAF, &H1F, 0, 0, 0, 4, 0, 0, 0, 0, 3, &HE7, 0, 2,
            0, 1, 0, 0, 0, 10, &H23, &H10,
            0, 1, 0, 10, 0, 10, &H45, 0}).ToArray()
    End Function
End Class
