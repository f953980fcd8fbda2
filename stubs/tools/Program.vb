' Stand-in for the outside command-line tools nbspunz, nbspsatgis and nbspradgis, which can't be
' had here. The launcher scripts in ../nix_gis/ start it with the tool's name ahead of the command
' line that frmMain builds. Numbers in the products are big-endian.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip.Compression
Imports NetTopologySuite.Features
Imports NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri

Module Program
    Function Main(ByVal args As String()) As Integer
        Try
            Dim n As Integer = args.Length
            Select Case args(0)
                Case "nbspunz" ' [-C] -o OUT IN
                    Uncompress(args.Contains("-C"), args(n - 2), args(n - 1))
                Case "nbspsatgis" ' -a|-p OUT IN
                    WriteGrid(args(1), args(2), SatelliteGrid(File.ReadAllBytes(args(3))))
                Case "nbspradgis"
                    WriteGrid(args(1), args(2), RadarGrid(File.ReadAllBytes(args(3))))
                Case Else
                    Throw New ArgumentException("unknown tool " + args(0))
            End Select
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Inflates each zlib frame of infile, in order, into outfile. With skipHeading, whatever
    ''' stands before the first frame (a radar product's heading) is skipped.
    ''' </summary>
    Sub Uncompress(ByVal skipHeading As Boolean, ByVal outfile As String, ByVal infile As String)
        Dim data As Byte() = File.ReadAllBytes(infile)
        Dim pos As Integer = 0
        If skipHeading Then
            ' A frame starts with 0x78 and a flag byte that makes the pair a multiple of 31.
            While pos + 1 < data.Length AndAlso Not (data(pos) = &H78 AndAlso (data(pos) * 256 + data(pos + 1)) Mod 31 = 0)
                pos += 1
            End While
        End If
        Dim buffer(4095) As Byte
        Using output As FileStream = File.Create(outfile)
            While pos < data.Length
                Dim frame As New Inflater()
                frame.SetInput(data, pos, data.Length - pos)
                While Not frame.IsFinished
                    Dim count As Integer = frame.Inflate(buffer)
                    If count = 0 AndAlso Not frame.IsFinished Then
                        Throw New InvalidDataException("damaged or truncated frame at byte " & pos)
                    End If
                    output.Write(buffer, 0, count)
                End While
                pos = data.Length - frame.RemainingInput
            End While
        End Using
    End Sub

    ''' <summary>
    ''' A satellite image: heading line, 512-byte product definition block with Nx and Ny at its
    ''' bytes 17-18 and 19-20, then Ny lines of Nx one-byte pixels.
    ''' </summary>
    Function SatelliteGrid(ByVal data As Byte()) As Integer(,)
        Dim pdb As Integer = HeadingEnd(data, 0)
        Dim nx As Integer = Word(data, pdb + 16)
        Dim ny As Integer = Word(data, pdb + 18)
        If data.Length < pdb + 512 + nx * ny Then
            Throw New InvalidDataException("the image is shorter than " & nx & " by " & ny & " pixels")
        End If
        Dim grid(ny - 1, nx - 1) As Integer
        For row As Integer = 0 To ny - 1
            For col As Integer = 0 To nx - 1
                grid(row, col) = data(pdb + 512 + row * nx + col)
            Next
        Next
        Return grid
    End Function

    ''' <summary>
    ''' A Level III radar product: heading and product id lines, message header (18 bytes),
    ''' product description block (102), symbology block and layer headers (16), then a radial
    ''' packet whose radials are runs of levels: one row per radial, one column per range bin.
    ''' </summary>
    Function RadarGrid(ByVal data As Byte()) As Integer(,)
        Dim pos As Integer = HeadingEnd(data, HeadingEnd(data, 0)) + 18 + 102 + 16
        If Word(data, pos) <> &HAF1F Then
            Throw New InvalidDataException("no radial packet where the symbology block starts")
        End If
        Dim bins As Integer = Word(data, pos + 4)
        Dim radials As Integer = Word(data, pos + 12)
        pos += 14
        Dim grid(radials - 1, bins - 1) As Integer
        For row As Integer = 0 To radials - 1
            Dim runBytes As Integer = 2 * Word(data, pos)
            Dim col As Integer = 0
            For Each run As Byte In data.Skip(pos + 6).Take(runBytes)
                For i As Integer = 1 To run >> 4
                    If col < bins Then grid(row, col) = run And 15
                    col += 1
                Next
            Next
            pos += 6 + runBytes
        Next
        Return grid
    End Function

    ''' <summary>-a writes an ESRI ASCII grid, -p a point shapefile of the cells that are not 0.</summary>
    Sub WriteGrid(ByVal format As String, ByVal outfile As String, ByVal grid As Integer(,))
        Dim rows As Integer = grid.GetLength(0)
        Dim cols As Integer = grid.GetLength(1)
        If format = "-a" Then
            Using writer As New StreamWriter(outfile)
                writer.WriteLine("ncols " & cols)
                writer.WriteLine("nrows " & rows)
                writer.WriteLine("xllcorner 0")
                writer.WriteLine("yllcorner 0")
                writer.WriteLine("cellsize 1")
                For row As Integer = 0 To rows - 1
                    Dim line As Integer = row
                    writer.WriteLine(String.Join(" ", Enumerable.Range(0, cols).Select(Function(col) grid(line, col))))
                Next
            End Using
        ElseIf format = "-p" Then
            Dim points As New List(Of IFeature)
            For row As Integer = 0 To rows - 1
                For col As Integer = 0 To cols - 1
                    If grid(row, col) <> 0 Then
                        points.Add(New Feature(New Point(col, row), New AttributesTable From {{"value", grid(row, col)}}))
                    End If
                Next
            Next
            Shapefile.WriteAllFeatures(points, outfile)
        Else
            Throw New ArgumentException("unknown option " + format)
        End If
    End Sub

    ''' <summary>Where the line that starts at pos ends, after its CR CR LF.</summary>
    Function HeadingEnd(ByVal data As Byte(), ByVal pos As Integer) As Integer
        For i As Integer = pos To data.Length - 3
            If data(i) = 13 AndAlso data(i + 1) = 13 AndAlso data(i + 2) = 10 Then Return i + 3
        Next
        Throw New InvalidDataException("no line ended by CR CR LF at byte " & pos)
    End Function

    Function Word(ByVal data As Byte(), ByVal pos As Integer) As Integer
        If pos + 1 >= data.Length Then Throw New InvalidDataException("the product ends at byte " & data.Length)
        Return data(pos) * 256 + data(pos + 1)
    End Function
End Module
