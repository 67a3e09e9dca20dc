' Stand-in for GDAL's .NET binding (OSGeo.GDAL and OSGeo.OGR), which no package registry here
' serves. It holds only the members that Form1 calls; each hands on to GDAL's C API in
' libgdal.so.32, so every value comes from GDAL reading the file.

Namespace OSGeo.GDAL

    Public Enum Access
        GA_ReadOnly = 0
    End Enum

    ' GDAL's own numbers, since the report prints an overview's DataType as its number.
    Public Enum DataType
        GDT_Unknown = 0
        GDT_Byte = 1
        GDT_UInt16 = 2
        GDT_Int16 = 3
        GDT_UInt32 = 4
        GDT_Int32 = 5
        GDT_Float32 = 6
        GDT_Float64 = 7
        GDT_CInt16 = 8
        GDT_CInt32 = 9
        GDT_CFloat32 = 10
        GDT_CFloat64 = 11
        GDT_UInt64 = 12
        GDT_Int64 = 13
    End Enum

    ' The report prints an overview's ColorInterp by its name.
    Public Enum ColorInterp
        GCI_Undefined = 0
        GCI_GrayIndex = 1
        GCI_PaletteIndex = 2
        GCI_RedBand = 3
        GCI_GreenBand = 4
        GCI_BlueBand = 5
        GCI_AlphaBand = 6
        GCI_HueBand = 7
        GCI_SaturationBand = 8
        GCI_LightnessBand = 9
        GCI_CyanBand = 10
        GCI_MagentaBand = 11
        GCI_YellowBand = 12
        GCI_BlackBand = 13
        GCI_YCbCr_YBand = 14
        GCI_YCbCr_CbBand = 15
        GCI_YCbCr_CrBand = 16
    End Enum

    ''' <summary>
    ''' GDAL's C API. Strings that GDAL returns belong to GDAL, so they come back as IntPtr and
    ''' are copied by Str.
    ''' </summary>
    Friend Module Native
        Declare Sub CPLSetConfigOption Lib "libgdal.so.32" (ByVal key As String, ByVal value As String)
        Declare Sub GDALAllRegister Lib "libgdal.so.32" ()
        Declare Sub GDALClose Lib "libgdal.so.32" (ByVal ds As IntPtr)
        Declare Function GDALOpen Lib "libgdal.so.32" (ByVal path As String, ByVal eAccess As Access) As IntPtr
        Declare Function GDALGetDataTypeName Lib "libgdal.so.32" (ByVal eType As DataType) As IntPtr
        Declare Function GDALGetColorInterpretationName Lib "libgdal.so.32" (ByVal eInterp As ColorInterp) As IntPtr
        Declare Function GDALGetProjectionRef Lib "libgdal.so.32" (ByVal ds As IntPtr) As IntPtr
        Declare Function GDALGetRasterCount Lib "libgdal.so.32" (ByVal ds As IntPtr) As Integer
        Declare Function GDALGetRasterXSize Lib "libgdal.so.32" (ByVal ds As IntPtr) As Integer
        Declare Function GDALGetRasterYSize Lib "libgdal.so.32" (ByVal ds As IntPtr) As Integer
        Declare Function GDALGetDatasetDriver Lib "libgdal.so.32" (ByVal ds As IntPtr) As IntPtr
        Declare Function GDALGetDriverLongName Lib "libgdal.so.32" (ByVal drv As IntPtr) As IntPtr
        Declare Function GDALGetMetadata Lib "libgdal.so.32" (ByVal obj As IntPtr, ByVal domain As String) As IntPtr
        Declare Function GDALGetGeoTransform Lib "libgdal.so.32" (ByVal ds As IntPtr, <Out> ByVal transform As Double()) As Integer
        Declare Function GDALGetRasterBand Lib "libgdal.so.32" (ByVal ds As IntPtr, ByVal n As Integer) As IntPtr
        Declare Function GDALGetRasterDataType Lib "libgdal.so.32" (ByVal band As IntPtr) As DataType
        Declare Function GDALGetRasterColorInterpretation Lib "libgdal.so.32" (ByVal band As IntPtr) As ColorInterp
        Declare Function GDALGetRasterColorTable Lib "libgdal.so.32" (ByVal band As IntPtr) As IntPtr
        Declare Function GDALGetColorEntryCount Lib "libgdal.so.32" (ByVal table As IntPtr) As Integer
        Declare Function GDALGetDescription Lib "libgdal.so.32" (ByVal obj As IntPtr) As IntPtr
        Declare Function GDALGetRasterBandXSize Lib "libgdal.so.32" (ByVal band As IntPtr) As Integer
        Declare Function GDALGetRasterBandYSize Lib "libgdal.so.32" (ByVal band As IntPtr) As Integer
        Declare Sub GDALGetBlockSize Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef x As Integer, ByRef y As Integer)
        Declare Function GDALGetRasterMinimum Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef success As Integer) As Double
        Declare Function GDALGetRasterMaximum Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef success As Integer) As Double
        Declare Function GDALGetRasterNoDataValue Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef success As Integer) As Double
        Declare Function GDALGetRasterOffset Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef success As Integer) As Double
        Declare Function GDALGetRasterScale Lib "libgdal.so.32" (ByVal band As IntPtr, ByRef success As Integer) As Double
        Declare Function GDALGetOverviewCount Lib "libgdal.so.32" (ByVal band As IntPtr) As Integer
        Declare Function GDALGetOverview Lib "libgdal.so.32" (ByVal band As IntPtr, ByVal i As Integer) As IntPtr
        Declare Sub OGRRegisterAll Lib "libgdal.so.32" ()

        Function Str(ByVal p As IntPtr) As String
            Return Marshal.PtrToStringAnsi(p)
        End Function
    End Module

    Public Class Gdal
        Public Shared Sub SetConfigOption(ByVal key As String, ByVal value As String)
            CPLSetConfigOption(key, value)
        End Sub

        Public Shared Sub AllRegister()
            GDALAllRegister()
        End Sub

        ''' <summary>
        ''' Nothing when GDAL cannot open the file.
        ''' </summary>
        Public Shared Function Open(ByVal path As String, ByVal eAccess As Access) As Dataset
            Dim h As IntPtr = GDALOpen(path, eAccess)
            Return If(h = IntPtr.Zero, Nothing, New Dataset(h))
        End Function

        Public Shared Function GetDataTypeName(ByVal eType As DataType) As String
            Return Str(GDALGetDataTypeName(eType))
        End Function

        Public Shared Function GetColorInterpretationName(ByVal eInterp As ColorInterp) As String
            Return Str(GDALGetColorInterpretationName(eInterp))
        End Function
    End Class

    Public Class Dataset
        Private ReadOnly h As IntPtr

        Friend Sub New(ByVal handle As IntPtr)
            h = handle
        End Sub

        Public ReadOnly Property RasterCount As Integer
            Get
                Return GDALGetRasterCount(h)
            End Get
        End Property

        Public ReadOnly Property RasterXSize As Integer
            Get
                Return GDALGetRasterXSize(h)
            End Get
        End Property

        Public ReadOnly Property RasterYSize As Integer
            Get
                Return GDALGetRasterYSize(h)
            End Get
        End Property

        Public Function GetProjectionRef() As String
            Return Str(GDALGetProjectionRef(h))
        End Function

        Public Function GetDriver() As Driver
            Dim drv As IntPtr = GDALGetDatasetDriver(h)
            Return If(drv = IntPtr.Zero, Nothing, New Driver With {.LongName = Str(GDALGetDriverLongName(drv))})
        End Function

        ''' <summary>
        ''' The domain's "KEY=VALUE" entries; an empty array when the domain is empty.
        ''' </summary>
        Public Function GetMetadata(ByVal domain As String) As String()
            Dim list As IntPtr = GDALGetMetadata(h, domain)
            Dim items As New List(Of String)
            Do While list <> IntPtr.Zero
                Dim entry As IntPtr = Marshal.ReadIntPtr(list, items.Count * IntPtr.Size)
                If entry = IntPtr.Zero Then Exit Do
                items.Add(Str(entry))
            Loop
            Return items.ToArray()
        End Function

        Public Sub GetGeoTransform(ByVal argout As Double())
            GDALGetGeoTransform(h, argout)
        End Sub

        Public Function GetRasterBand(ByVal n As Integer) As Band
            ' Unlike GDAL's SWIG binding, which gives null when the C call returns no band, this
            ' stub wraps even a zero handle in a Band.
            Return New Band(GDALGetRasterBand(h, n))
        End Function

        ''' <summary>
        ''' Closes the file; the dataset and its bands are not used after this.
        ''' </summary>
        Public Sub Dispose()
            ' Each call closes the handle again in this stub, whereas the binding's Dispose clears
            ' its handle so that a second call does nothing.
            GDALClose(h)
        End Sub
    End Class

    Public Class Driver
        Public LongName As String
    End Class

    Public Class Band
        Private ReadOnly h As IntPtr

        Friend Sub New(ByVal handle As IntPtr)
            h = handle
        End Sub

        Public ReadOnly Property DataType As DataType
            Get
                Return GDALGetRasterDataType(h)
            End Get
        End Property

        Public ReadOnly Property XSize As Integer
            Get
                Return GDALGetRasterBandXSize(h)
            End Get
        End Property

        Public ReadOnly Property YSize As Integer
            Get
                Return GDALGetRasterBandYSize(h)
            End Get
        End Property

        Public Function GetRasterColorInterpretation() As ColorInterp
            Return GDALGetRasterColorInterpretation(h)
        End Function

        ''' <summary>
        ''' Nothing when the band has no color table.
        ''' </summary>
        Public Function GetRasterColorTable() As ColorTable
            Dim table As IntPtr = GDALGetRasterColorTable(h)
            Return If(table = IntPtr.Zero, Nothing, New ColorTable With {.Count = GDALGetColorEntryCount(table)})
        End Function

        Public Function GetDescription() As String
            Return Str(GDALGetDescription(h))
        End Function

        Public Sub GetBlockSize(ByRef x As Integer, ByRef y As Integer)
            GDALGetBlockSize(h, x, y)
        End Sub

        ' Each gives the value, and in hasval whether the band has one.
        Public Sub GetMinimum(ByRef val As Double, ByRef hasval As Integer)
            val = GDALGetRasterMinimum(h, hasval)
        End Sub

        Public Sub GetMaximum(ByRef val As Double, ByRef hasval As Integer)
            val = GDALGetRasterMaximum(h, hasval)
        End Sub

        Public Sub GetNoDataValue(ByRef val As Double, ByRef hasval As Integer)
            val = GDALGetRasterNoDataValue(h, hasval)
        End Sub

        Public Sub GetOffset(ByRef val As Double, ByRef hasval As Integer)
            val = GDALGetRasterOffset(h, hasval)
        End Sub

        Public Sub GetScale(ByRef val As Double, ByRef hasval As Integer)
            val = GDALGetRasterScale(h, hasval)
        End Sub

        Public Function GetOverviewCount() As Integer
            Return GDALGetOverviewCount(h)
        End Function

        Public Function GetOverview(ByVal i As Integer) As Band
            ' As with GetRasterBand, a zero handle from GDAL still becomes a Band here, where the
            ' binding would give null.
            Return New Band(GDALGetOverview(h, i))
        End Function
    End Class

    Public Class ColorTable
        Friend Count As Integer

        Public Function GetCount() As Integer
            Return Count
        End Function
    End Class

End Namespace

Namespace OSGeo.OGR

    Public Class Ogr
        Public Shared Sub RegisterAll()
            GDAL.Native.OGRRegisterAll()
        End Sub
    End Class

End Namespace
