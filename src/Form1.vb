' Reads a raster file chosen by the user through the GDAL library and writes a plain-text report
' of its properties into TextBox1. This report can then be saved as a text file. When the form
' loads, SetupGDALOGR points the process environment and GDAL options at a GDAL install folder and
' registers the drivers. Every Gdal.Open later depends on that. Button2_Click builds the report
' one line at a time through infoTextLineOut, and GDALInfoGetPosition turns pixel corners into map
' coordinates. btnSave_Click writes whatever the text box holds.
Imports System.IO
Imports OSGeo.GDAL
Imports System.Text

Public Class Form1

    ''' <summary>
    ''' Setup has to finish before any file is opened, so a failure ends the process with exit code
    ''' -1 and the user never reaches the form.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not SetupGDALOGR() Then
            Environment.Exit(-1)
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim fileDlg1 As New OpenFileDialog
        
        fileDlg1.Filter = "Supported Raster Formats|*.tif;*.bmp;*img;*.mem;*.jpg;*.png;*.dem;*.xyz|Tiff (*.tif)|*.tif|Bitmap (*.bmp)|*.bmp|Erdas Imagine (*.img)|*.img|Japanese DEM (*.mem)|*.mem|JPEG JFIF format (*.jpg)|*.jpg|PNG (*.png)|*.png|USGS ASCII DEM (*.dem)|*.dem|ASCII gridded XYZ (*.xyz)|*.xyz"

        ' Names that do not exist are refused by the dialog, so a Nothing from Gdal.Open below
        ' points to an unreadable file rather than a missing one.
        fileDlg1.CheckFileExists = True
        
        If fileDlg1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' Each run starts from an empty box because every report line is appended.
            TextBox1.Text = ""
            ' The report lets the form handle events as it goes, so picking again waits for it.
            Button2.Enabled = False
            
            Try
                Dim ds As Dataset
                ds = Gdal.Open(fileDlg1.FileName, Access.GA_ReadOnly)
                ' The title is set before the Nothing check, so it shows the file name even when
                ' opening fails.
                Me.Text = "GDALInfo(VB版)" + System.IO.Path.GetFileName(fileDlg1.FileName)

                If ds Is Nothing Then
                    MsgBox("Can't open " & fileDlg1.FileName, vbExclamation + vbOKOnly, "file open error")
                    ' Leaving from inside Try still runs the Finally block, so Button2 is enabled
                    ' again.
                    Exit Sub
                End If

                infoTextLineOut("Raster Filename: " + fileDlg1.FileName)   
                infoTextLineOut("Raster dataset parameters: ")
                infoTextLineOut("  Projection: " + ds.GetProjectionRef())
                infoTextLineOut("  RasterCount: " + CStr(ds.RasterCount))
                infoTextLineOut("  RasterSize (" + CStr(ds.RasterXSize) + "," + CStr(ds.RasterYSize) + ")")

                Dim drv As Driver
                drv = ds.GetDriver()

                If drv Is Nothing Then
                    MsgBox("Can't get driver." & fileDlg1.FileName, vbExclamation + vbOKOnly, "driver error")
                    ' A missing driver ends the whole process, not just this report.
                    Environment.Exit(-1)
                End If

                infoTextLineOut("Using driver " + drv.LongName)

                Dim papszMetadata As String()
                ' The empty domain name asks for the default metadata domain, returned as an array
                ' of strings. An empty array prints no section, and the entries are numbered from
                ' 0.
                papszMetadata = ds.GetMetadata("")
                If (papszMetadata.Length > 0) Then
                    infoTextLineOut("  Metadata:")
                    For iMeta As Integer = 0 To papszMetadata.Length - 1
                        infoTextLineOut("    " + CStr(iMeta) + ":  " + papszMetadata(iMeta))
                    Next
                    infoTextLineOut("")
                End If

                ' ---- List image structure metadata.

                papszMetadata = ds.GetMetadata("IMAGE_STRUCTURE")
                If (papszMetadata.Length > 0) Then
                    infoTextLineOut("  Image Structure Metadata:")
                    For iStruct As Integer = 0 To papszMetadata.Length - 1
                        infoTextLineOut("    " + CStr(iStruct) + ":  " + papszMetadata(iStruct))
                    Next
                    infoTextLineOut("")
                End If

                ' ---- List subdatasets.

                papszMetadata = ds.GetMetadata("SUBDATASETS")
                If (papszMetadata.Length > 0) Then
                    infoTextLineOut("  Subdatasets:")
                    For iSub As Integer = 0 To papszMetadata.Length - 1
                        infoTextLineOut("    " + CStr(iSub) + ":  " + papszMetadata(iSub))
                    Next
                    infoTextLineOut("")
                End If

                ' ---- List geolocation.

                papszMetadata = ds.GetMetadata("GEOLOCATION")
                If (papszMetadata.Length > 0) Then
                    infoTextLineOut("  Geolocation:")
                    For iGeo As Integer = 0 To papszMetadata.Length - 1
                        infoTextLineOut("    " + CStr(iGeo) + ":  " + papszMetadata(iGeo))
                    Next
                    infoTextLineOut("")
                End If

                ' ---- Report corners.

                infoTextLineOut("Corner Coordinates:")
                ' Corners are given as pixel edges. For a 100 x 50 raster, lower right is (100,
                ' 50), the outer edge of the last pixel rather than its centre.
                infoTextLineOut("  Upper Left (" + GDALInfoGetPosition(ds, 0.0, 0.0) + ")")
                infoTextLineOut("  Lower Left (" + GDALInfoGetPosition(ds, 0.0, ds.RasterYSize) + ")")
                infoTextLineOut("  Upper Right (" + GDALInfoGetPosition(ds, ds.RasterXSize, 0.0) + ")")
                infoTextLineOut("  Lower Right (" + GDALInfoGetPosition(ds, ds.RasterXSize, ds.RasterYSize) + ")")
                ' Division by 2.0 keeps the fraction, so an odd width of 101 gives a centre column
                ' of 50.5.
                infoTextLineOut("  Center (" + GDALInfoGetPosition(ds, ds.RasterXSize / 2.0, ds.RasterYSize / 2.0) + ")")

                infoTextLineOut("")

                ' ---- Loop over bands.

                Dim iBand As Integer
                ' GDAL numbers bands from 1, so the loop runs 1 through RasterCount. A dataset
                ' with no bands skips it.
                For iBand = 1 To ds.RasterCount
                    Dim iOverview As Integer

                    Dim band As Band
                    band = ds.GetRasterBand(iBand)

                    infoTextLineOut("Band " + CStr(iBand) + " :")
                    infoTextLineOut("   DataType: " + Gdal.GetDataTypeName(band.DataType))
                    infoTextLineOut("   ColorInterpretation: " + Gdal.GetColorInterpretationName(band.GetRasterColorInterpretation()))

                    Dim ctable As ColorTable
                    ctable = band.GetRasterColorTable()
                    ' Only bands that carry a palette return a table, so the line appears only for
                    ' those.
                    If Not (ctable Is Nothing) Then
                        infoTextLineOut("   Band has a color table with " + CStr(ctable.GetCount()) + " entries.")
                    End If

                    infoTextLineOut("   Description: " + band.GetDescription())
                    infoTextLineOut("   Size (" + CStr(band.XSize) + "," + CStr(band.YSize) + ")")

                    Dim nBlockXSize As Integer, nBlockYSize As Integer

                    ' The two block dimensions come back through ByRef arguments.
                    band.GetBlockSize(nBlockXSize, nBlockYSize)
                    infoTextLineOut("   BlockSize (" + CStr(nBlockXSize) + "," + CStr(nBlockYSize) + ")")

                    Dim min As Double, max As Double
                    Dim bval As Integer
                    ' bval is a flag that the call sets to nonzero when the band actually has the
                    ' value. Each of these calls overwrites the same bval, and unset values print
                    ' no line.
                    band.GetMinimum(min, bval)
                    If bval <> 0 Then
                        infoTextLineOut("   Minimum: " + min.ToString())
                    End If
                    band.GetMaximum(max, bval)
                    If bval <> 0 Then
                        infoTextLineOut("   Maximum: " + max.ToString())
                    End If

                    Dim nodataval As Double
                    band.GetNoDataValue(nodataval, bval)
                    If bval <> 0 Then
                        infoTextLineOut("   NoDataValue: " + nodataval.ToString())
                    End If

                    Dim Offset As Double, Scale As Double
                    band.GetOffset(Offset, bval)
                    If bval <> 0 Then
                        infoTextLineOut("   Offset: " + Offset.ToString())
                    End If

                    band.GetScale(Scale, bval)
                    If bval <> 0 Then
                        infoTextLineOut("   Scale: " + Scale.ToString())
                    End If

                    ' Overviews are indexed from 0. With a count of 0 the upper bound is -1, so
                    ' the body never runs.
                    For iOverview = 0 To band.GetOverviewCount() - 1
                        Dim over As Band
                        over = band.GetOverview(iOverview)

                        infoTextLineOut("      OverView " + CStr(iOverview) + " :")
                        ' Here CStr prints the numeric value of the data type, while the band line
                        ' above prints its name through Gdal.GetDataTypeName. PaletteInterp prints
                        ' the enum member name.
                        infoTextLineOut("         DataType: " + CStr(over.DataType))
                        infoTextLineOut("         Size (" + CStr(over.XSize) + "," + CStr(over.YSize) + ")")
                        infoTextLineOut("         PaletteInterp: " + over.GetRasterColorInterpretation().ToString())

                    Next

                Next
                ' The dataset is released only after every band and overview has been read from
                ' it.
                ds.Dispose()

                ' The report is complete, so it can be saved.
                btnSave.Enabled = True

            Catch ex As Exception
                ' Lines already written stay in the box, and the save button is not enabled on
                ' this path.
                MsgBox(ex.Message, vbExclamation + vbOKOnly, "Application error")
                Exit Sub
            Finally
                ' Runs on every way out of the Try, including both Exit Sub statements.
                Button2.Enabled = True
            End Try

        End If

    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim fileDlg1 As New SaveFileDialog

        fileDlg1.Filter = "Text (*.txt)|*.txt|All files (*.*)|*.*"

        ' Cancel writes nothing.
        If fileDlg1.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
            ' WriteAllText replaces any existing file. Encoding.UTF8 writes a byte-order mark at
            ' the start.
            File.WriteAllText(fileDlg1.FileName, TextBox1.Text, Encoding.UTF8)
        End If

    End Sub

#Region "functions"

    ''' <summary>
    ''' Applies the six-coefficient geotransform. With (1000, 30, 0, 2000, 0, -30), pixel (10, 20)
    ''' gives X = 1000 + 30*10 = 1300 and Y = 2000 - 30*20 = 1400. The result is formatted as "X, Y"
    ''' text.
    ''' </summary>
    Private Function GDALInfoGetPosition(ByVal ds As Dataset, ByVal x As Double, ByVal y As Double) As String
        ' Dim with an upper bound of 5 yields six elements, indexes 0 to 5, one per coefficient.
        Dim adfGeoTransform(5) As Double
        ds.GetGeoTransform(adfGeoTransform)

        Dim dfGeoX As Double
        Dim dfGeoY As Double
        dfGeoX = adfGeoTransform(0) + adfGeoTransform(1) * x + adfGeoTransform(2) * y
        dfGeoY = adfGeoTransform(3) + adfGeoTransform(4) * x + adfGeoTransform(5) * y

        Return dfGeoX.ToString() + ", " + dfGeoY.ToString()

    End Function


    Private Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
        target = value
        Return value
    End Function


    ''' <summary>
    ''' Appends one line ending in CR LF. DoEvents then lets the window repaint and take input while
    ''' the report is being built, which is why Button2 is disabled during a report. A string
    ''' expression passed ByRef goes through a temporary, so callers' variables are not changed.
    ''' </summary>
    Private Sub infoTextLineOut(ByRef strInfo As String)

        TextBox1.AppendText(strInfo + Microsoft.VisualBasic.vbCrLf)
        Application.DoEvents()

    End Sub

    Private Sub infoTextOut(ByRef strInfo As String)

        TextBox1.AppendText(strInfo)
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Returns True only when the install root has the directory attribute. Only in that case are
    ''' PATH, the GDAL-related variables and the GDAL options set and the drivers registered.
    ''' </summary>
    Private Function SetupGDALOGR() As Boolean
        Dim bRes As Boolean = False
        Dim strOSGEO4W_ROOT As String = "C:\Program Files"
        Dim strCPL_TMPDIR As String = "c:\tmp"
        Dim strGDAL_CACHEMAX As String = "100000"
        Dim dirInfo As New FileInfo(strOSGEO4W_ROOT)
        If (dirInfo.Attributes And FileAttributes.Directory) > 0 Then
            Dim strPATH As String
            strPATH = System.Environment.GetEnvironmentVariable("PATH")
            Dim strAdd As String
            strAdd = strOSGEO4W_ROOT + "\GDAL;" + strOSGEO4W_ROOT + "\GDAL\python;" + strOSGEO4W_ROOT + "\GDAL\python\osgeo;" + strOSGEO4W_ROOT + "\GDAL\plugins;" + strOSGEO4W_ROOT + "\GDAL\csharp;"

            ' The GDAL folders are placed ahead of the existing PATH, so native libraries there
            ' are found first. The Contains test keeps them from being added twice within the same
            ' process, and the change affects only this process and any children it starts.
            If Not strPATH.Contains(strAdd) Then
                strPATH = strAdd + ";" + strPATH
                System.Environment.SetEnvironmentVariable("PATH", strPATH)
            End If

            ' GDAL_DATA
            Dim strGDAL_DATA As String
            strGDAL_DATA = strOSGEO4W_ROOT + "\GDAL\gdal-data"
            System.Environment.SetEnvironmentVariable("GDAL_DATA", strGDAL_DATA)
            ' Each location is set both as a process environment variable and as a GDAL
            ' configuration option, so it is visible either way.
            Gdal.SetConfigOption("GDAL_DATA", strGDAL_DATA)

            ' GDAL_DRIVER_PATH
            Dim strGDAL_DRIVER_PATH As String
            strGDAL_DRIVER_PATH = strOSGEO4W_ROOT + "\GDAL\gdalplugins"
            System.Environment.SetEnvironmentVariable("GDAL_DRIVER_PATH", strGDAL_DRIVER_PATH)
            Gdal.SetConfigOption("GDAL_DRIVER_PATH", strGDAL_DRIVER_PATH)

            ' PYTHONPATH
            Dim strPYTHONPATH As String
            strPYTHONPATH = strOSGEO4W_ROOT + "\GDAL\python\osgeo"
            System.Environment.SetEnvironmentVariable("PYTHONPATH", strPYTHONPATH)
            Gdal.SetConfigOption("PYTHONPATH", strPYTHONPATH)

            ' PROJ_LIB
            Dim strPROJ_LIB As String
            strPROJ_LIB = strOSGEO4W_ROOT + "\GDAL\proj"
            System.Environment.SetEnvironmentVariable("PROJ_LIB", strPROJ_LIB)
            Gdal.SetConfigOption("PROJ_LIB", strPROJ_LIB)

            ' GDAL_CACHEMAX
            ' CPL_TMPDIR
            Gdal.SetConfigOption("GDAL_CACHEMAX", strGDAL_CACHEMAX)
            Gdal.SetConfigOption("CPL_TMPDIR", strCPL_TMPDIR)

            ' Vector and raster drivers are registered only after the options above are set.
            ' AllRegister can then look in GDAL_DRIVER_PATH for plugin drivers.
            OSGeo.OGR.Ogr.RegisterAll()

            Gdal.AllRegister()

            bRes = True
        End If

        ' A False result makes Form1_Load end the process.
        Return bRes

    End Function

#End Region 'function

End Class
