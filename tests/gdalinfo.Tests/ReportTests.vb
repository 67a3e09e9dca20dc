<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ReportTests

    ''' <summary>
    ''' Answers the next modal dialog as a user would: types path into its focused file-name box
    ''' and clicks its OK button.
    ''' </summary>
    Friend Shared Sub AnswerDialog(ByVal path As String)
        ' The dialog's ShowDialog blocks the caller, but its modal loop still pumps messages, so
        ' this UI-thread timer runs during it; call this before the click that opens the dialog,
        ' since PerformClick returns only after the dialog closes.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   ' The dialog is taken to be the first open form with an
                                   ' AcceptButton, so the main form must not have one; the timer
                                   ' is stopped first so that each call answers exactly one
                                   ' dialog.
                                   If f.AcceptButton IsNot Nothing Then
                                       t.Stop()
                                       f.ActiveControl.Text = path
                                       f.AcceptButton.PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
    End Sub

    Private Shared Sub Run(ByVal dir As String, ByVal tool As String, ByVal args As String)
        ' UseShellExecute off runs the tool directly from PATH, and the working directory lets the
        ' relative names a.vrt and a.tif resolve inside the temp folder.
        Dim p = Process.Start(New ProcessStartInfo(tool, args) With {.WorkingDirectory = dir, .UseShellExecute = False})
        p.WaitForExit()
        Assert.Equal(0, p.ExitCode)
    End Sub

    <Fact>
    Public Sub ReportsPickedFileAndSavesIt()
        ' A random folder name keeps each run's files apart from earlier runs.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' 101 x 50 pixels of 30 m from (500000, 4200000), with no-data, a color table and one overview.
        File.WriteAllText(Path.Combine(dir, "a.vrt"),
            "<VRTDataset rasterXSize='101' rasterYSize='50'><SRS>LOCAL_CS[""grid"",UNIT[""metre"",1]]</SRS>" &
            "<GeoTransform>500000, 30, 0, 4200000, 0, -30</GeoTransform>" &
            "<VRTRasterBand dataType='Byte' band='1'><NoDataValue>0</NoDataValue><ColorInterp>Palette</ColorInterp>" &
            "<ColorTable><Entry c1='0' c2='0' c3='0' c4='255'/><Entry c1='255' c2='0' c3='0' c4='255'/></ColorTable>" &
            "</VRTRasterBand></VRTDataset>")
        ' The VRT is converted to a GeoTIFF, and gdaladdo level 2 then adds one overview at half
        ' size, rounded up: 101 / 2 gives 51 and 50 / 2 gives 25, as the OverView lines expect.
        Run(dir, "gdal_translate", "-q a.vrt a.tif")
        Run(dir, "gdaladdo", "-q a.tif 2")
        ' A 3 x 2 grid of 10 m cells with no metadata; GDAL works out its minimum and maximum.
        File.WriteAllText(Path.Combine(dir, "b.xyz"), "0 0 1" & vbLf & "10 0 2" & vbLf & "20 0 3" & vbLf & "0 10 4" & vbLf & "10 10 5" & vbLf & "20 10 6" & vbLf)

        Dim form As New gdalinfo.Form1
        form.Show()
        ' Save stays disabled until a report exists.
        Assert.False(form.btnSave.Enabled)
        AnswerDialog(Path.Combine(dir, "a.tif"))
        form.Button2.PerformClick()
        Dim report = form.TextBox1.Text
        Assert.StartsWith("Raster Filename: " & Path.Combine(dir, "a.tif") & vbCrLf, report)
        Assert.Contains("  Projection: LOCAL_CS[""grid"",", report)
        ' Each metadata entry is printed with its index in the domain, and each block ends with a
        ' blank line.
        Assert.Contains("  RasterCount: 1" & vbCrLf & "  RasterSize (101,50)" & vbCrLf & "Using driver GeoTIFF" & vbCrLf &
                        "  Metadata:" & vbCrLf & "    0:  AREA_OR_POINT=Area" & vbCrLf & vbCrLf &
                        "  Image Structure Metadata:" & vbCrLf & "    0:  INTERLEAVE=BAND" & vbCrLf & vbCrLf, report)
        ' Corners lie on the outer pixel edges: 101 * 30 = 3030 east, 50 * 30 = 1500 south; the
        ' centre is half of each. No minimum or maximum is stored, so neither line is written.
        Assert.EndsWith(String.Join(vbCrLf, {"Corner Coordinates:",
            "  Upper Left (500000, 4200000)", "  Lower Left (500000, 4198500)",
            "  Upper Right (503030, 4200000)", "  Lower Right (503030, 4198500)",
            "  Center (501515, 4199250)", "",
            "Band 1 :", "   DataType: Byte", "   ColorInterpretation: Palette",
            "   Band has a color table with 256 entries.", "   Description: ", "   Size (101,50)",
            "   BlockSize (101,50)", "   NoDataValue: 0",
            "      OverView 0 :", "         DataType: 1", "         Size (51,25)",
            "         PaletteInterp: GCI_PaletteIndex", ""}), report)

        ' A file GDAL cannot read gets a message; the window stays for the next pick.
        File.WriteAllText(Path.Combine(dir, "c.tif"), "not a raster")
        ' The error window is also modal, so a second timer, started before the click, finds it by
        ' its title and closes it.
        Dim message As Form = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               message = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Text = "file open error")
                               If message IsNot Nothing Then t.Stop() : message.Close()
                           End Sub
        t.Start()
        AnswerDialog(Path.Combine(dir, "c.tif"))
        form.Button2.PerformClick()
        Assert.NotNull(message)
        ' A failed open leaves the text box empty rather than keeping the previous report.
        Assert.Equal("", form.TextBox1.Text)

        AnswerDialog(Path.Combine(dir, "b.xyz"))
        form.Button2.PerformClick()
        report = form.TextBox1.Text
        ' The window title becomes the fixed prefix plus the file name without its folder.
        Assert.Equal("GDALInfo(VB版)b.xyz", form.Text)
        Assert.StartsWith("Raster Filename: " & Path.Combine(dir, "b.xyz") & vbCrLf, report)
        ' The new report replaces the old one instead of being appended to it.
        Assert.DoesNotContain("a.tif", report)
        Assert.Contains("Using driver ASCII Gridded XYZ" & vbCrLf & "Corner Coordinates:", report)
        ' The six cells hold 1 to 6 and store no statistics, so these values come from GDAL
        ' scanning the grid.
        Assert.Contains("   Minimum: 1" & vbCrLf & "   Maximum: 6" & vbCrLf, report)
        Assert.DoesNotContain("color table", report)
        Assert.DoesNotContain("OverView", report)

        ' The save dialog is answered the same way, and the saved file must equal the text box
        ' exactly.
        AnswerDialog(Path.Combine(dir, "report.txt"))
        form.btnSave.PerformClick()
        Assert.Equal(report, File.ReadAllText(Path.Combine(dir, "report.txt")))
        form.Close()
    End Sub

End Class
