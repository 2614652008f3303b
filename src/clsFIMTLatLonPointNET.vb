Option Compare Text
Imports Microsoft.VisualBasic
Imports System
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Holds one geographic point, always kept in WGS84 decimal degrees, and converts it to NAD27 only
''' when it is read out. Text is read and written as decimal degrees, degrees and decimal minutes,
''' or degrees, minutes and seconds, with fields separated by single spaces. Until a point is set,
''' every getter below fails inside its Try and returns "ERROR" or Nothing.
''' </summary>
Public Class clsFIMTLatLonPointNET
    Public Enum FIMTLatLonDatum
        FIMTDatumWGS84 = 0
        FIMTDatumNAD27 = 1
    End Enum

    Public Enum FIMTLatLonOrder
        FIMTLatLon = 0
        FIMTLonLat = 1
    End Enum

    ' cache current point (always stored as WGS84)


    Private mPoint As IPoint


    Public Sub SetPoint(ByRef Point As IPoint, ByRef Datum As FIMTLatLonDatum)
        '-----------------------------------------------------------------------------
        ' Set point method, handles different Datums.  Note that all points
        ' received will get put in WGS84 coordinate system regardless of how
        ' they are stored
        '-----------------------------------------------------------------------------
        Try
            If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then
                ' This stores the caller's object, not a copy. The spatial reference set below
                ' also lands on the caller's point, and later edits to either object show through.
                mPoint = Point
            Else
                mPoint = GetWGS84Point(Point)
            End If
            ' If the NAD27 conversion returned Nothing, this line throws, the error is logged, and
            ' mPoint is left as Nothing.
            mPoint.SpatialReference = GetWGS84CoordSys
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Both strings must use the same CoordFormat. CastCoordinateToDD returns -999 for text it
    ''' cannot parse instead of raising.
    ''' </summary>
    Public Sub SetPointString(ByRef LonStr As String, ByRef LatStr As String, ByRef CoordFormat As FIMTCoordinateFormat, ByRef Datum As FIMTLatLonDatum)
        '-----------------------------------------------------------------------------
        ' Set point method, handles different Datums.
        '-----------------------------------------------------------------------------
        Try
            Dim dLat As Double
            Dim dLon As Double
            dLon = CastCoordinateToDD(LonStr, CoordFormat)
            dLat = CastCoordinateToDD(LatStr, CoordFormat)

            'set the point geometry
            Dim pPoint As IPoint
            pPoint = New Point
            pPoint.SetEmpty()
            ' PutCoords takes X first, so longitude goes in X and latitude in Y. This matches how
            ' the getters read Pt.X and Pt.Y.
            pPoint.PutCoords(dLon, dLat)
            If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then

                'We always internally store points as WGS84
                mPoint = pPoint
            Else

                'Because the source coordinates are not WGS84, transform them to WGS84
                mPoint = GetWGS84Point(pPoint)
            End If
            mPoint.SpatialReference = GetWGS84CoordSys
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Function GetPoint(ByRef Datum As FIMTLatLonDatum) As IPoint
        '-----------------------------------------------------------------------------
        ' Get point method.  Data sources can be WGS84 or NAD27
        ' Everything is stored internally as WGS84.  We use a standard conversion kernel
        ' for NAD27 <==> WGS84 conversion.  If you wish to convert to/from a different
        ' datum you should do it here.
        '-----------------------------------------------------------------------------
        Try
            If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then
                ' Returns the cached object itself, so changing it changes this instance's stored
                ' point.
                GetPoint = mPoint
            Else
                GetPoint = GetNAD27Point(mPoint)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            GetPoint = Nothing
        End Try
    End Function

    ''' <summary>
    ''' This is the default property, so instance(format, datum, order, ", ") reads like an indexer.
    ''' Example: stored 45.51, -122.5 with decimal degrees, WGS84, FIMTLatLon and ", " gives "45.51
    ''' N, 122.5 W". Any failure returns "ERROR" instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property PointString(ByVal PointFormat As FIMTCoordinateFormat, ByVal Datum As FIMTLatLonDatum, ByVal Order As FIMTLatLonOrder, ByVal Delimiter As String) As String
        '-----------------------------------------------------------------------------
        ' Public PointString (Get) converts coordinates to the specified Datum
        ' It then passes them to FormatLat, and FormatLon to turn them into strings
        ' according to the specified PointFormat.  The order of the strings depends
        ' upon the specified Order, with a Delimiter in between.
        '
        ' Note: Coordinates are ALWAYS stored internally as WGS84 Decimal Degrees
        '-----------------------------------------------------------------------------
        Get
            Try
                Dim Pt As IPoint
                If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then
                    Pt = mPoint
                Else
                    Pt = GetNAD27Point(mPoint)
                End If

                'Get string representation of coordinates
                Dim Lat As Double
                Dim Lon As Double
                ' Lat and Lon are locals because FormatLat and FormatLon take them ByRef and
                ' overwrite them with their absolute values. Passing Pt.Y directly would let VB
                ' write that value back into the point.
                Lat = Pt.Y
                Lon = Pt.X
                Dim Lat_str As String
                Dim Lon_str As String
                Lat_str = FormatLat(Lat, PointFormat)
                Lon_str = FormatLon(Lon, PointFormat)

                'Put string representation in proper order
                If Order = FIMTLatLonOrder.FIMTLatLon Then
                    PointString = Lat_str & Delimiter & Lon_str
                Else
                    PointString = Lon_str & Delimiter & Lat_str
                End If
            Catch ex As Exception
                LogError(ex.ToString)
                PointString = "ERROR"
            End Try
        End Get
    End Property

    Public ReadOnly Property LatString(ByVal LatFormat As FIMTCoordinateFormat, ByVal Datum As FIMTLatLonDatum) As String
        '-----------------------------------------------------------------------------
        ' Same as above but just get string representation of latitude.
        '-----------------------------------------------------------------------------
        Get
            Try
                'Make sure we have the appropriate geodetic data
                Dim Pt As IPoint
                If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then
                    Pt = mPoint
                Else
                    Pt = GetNAD27Point(mPoint)
                End If
                Dim Lat As Double
                ' Copied to a local for the same ByRef reason as in PointString.
                Lat = Pt.Y

                'Return a string representation of the latitude in the specified Datum
                'Note: Coordinates are ALWAYS stored internally as WGS84 Decimal Degrees
                LatString = FormatLat(Lat, LatFormat)
            Catch ex As Exception
                LogError(ex.ToString)
                LatString = "ERROR"
            End Try
        End Get
    End Property
    Public ReadOnly Property LonString(ByVal CoordFormat As FIMTCoordinateFormat, ByVal Datum As FIMTLatLonDatum) As String
        '-----------------------------------------------------------------------------
        ' Same as above but just get string representation of longitude.
        '-----------------------------------------------------------------------------
        Get
            Try
                'Make sure we have the appropriate geodetic data
                Dim Pt As IPoint
                If Datum = FIMTLatLonDatum.FIMTDatumWGS84 Then
                    Pt = mPoint
                Else
                    Pt = GetNAD27Point(mPoint)
                End If

                Dim Lon As Double
                Lon = Pt.X

                'Return a string representation of the longitude in the specified Datum
                'Note: Coordinates are ALWAYS stored internally as WGS84 Decimal Degrees
                LonString = FormatLon(Lon, CoordFormat)

            Catch ex As Exception
                LogError(ex.ToString)
                LonString = "ERROR"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The hemisphere is taken from the sign and the number is written unsigned, e.g. -33.5 becomes
    ''' "33.5 S" in decimal degrees.
    ''' </summary>
    Private Function FormatLat(ByRef Lat As Double, ByRef CoordFormat As FIMTCoordinateFormat) As String
        '-----------------------------------------------------------------------------
        'Format Latitude (call format Coord, then determine direction for the units)
        '-----------------------------------------------------------------------------
        Try
            Dim LatDirection As String
            LatDirection = CStr(IIf((Lat > 0), " N", " S"))
            ' Lat is ByRef, so the caller's variable now holds the absolute value.
            Lat = Math.Abs(Lat)
            FormatLat = FormatCoord(Lat, CoordFormat) & LatDirection
        Catch ex As Exception
            LogError(ex.ToString)
            FormatLat = "ERROR"
        End Try
    End Function

    ''' <summary>
    ''' Same rule for longitude, e.g. -122.5 becomes "122.5 W".
    ''' </summary>
    Private Function FormatLon(ByRef Lon As Double, ByRef CoordFormat As FIMTCoordinateFormat) As String
        '-----------------------------------------------------------------------------
        ' Format Longitude (call FormatCoord, then determine direction for the units)
        '-----------------------------------------------------------------------------
        Try
            Dim LonDirection As String
            LonDirection = CStr(IIf((Lon > 0), " E", " W"))
            Lon = Math.Abs(Lon)
            FormatLon = FormatCoord(Lon, CoordFormat) & LonDirection
        Catch ex As Exception
            LogError(ex.ToString)
            FormatLon = "ERROR"
        End Try
    End Function
    ''' <summary>
    ''' Coord is never negative here because FormatLat and FormatLon pass absolute values, so Int()
    ''' acts as truncation. A CoordFormat matching none of the branches returns an empty string.
    ''' </summary>
    Private Function FormatCoord(ByRef Coord As Double, ByRef CoordFormat As FIMTCoordinateFormat) As String
        '-----------------------------------------------------------------------------
        ' Format the coordinate based upon the specified format.
        ' Special note on rounding: The decimal seconds are rounded to an appropriate
        ' precision and the resulting remainder is examined.  If 60 seconds it will be
        ' converted and added to the number of minutes.  IF 60 minutes, will be
        ' converted and added to degrees.
        '-----------------------------------------------------------------------------
        Try
            Dim Deg As Double 'Whole part of coordinate
            Dim DecMin As Double 'Decimal part of coordinate in minutes
            Dim DecSec As Double 'Decimal part of coordinate in seconds
            FormatCoord = ""

            If CoordFormat = FIMTCoordinateFormat.FIMTDecimalDegrees Then
                ' Five decimal places, e.g. 45.123456789 becomes "45.12346".
                FormatCoord = CStr(Math.Round(Coord, 5))

            ElseIf CoordFormat = FIMTCoordinateFormat.FIMTDegDecimalMinutes Then
                'Round and convert decimal minutes
                Deg = Int(Coord)
                ' Example: 45.51 gives Deg 45 and DecMin 30.6, written "45 30.6".
                DecMin = (Coord - Deg) * 60
                DecMin = Math.Round(DecMin, 3)
                ' Rounding to three places can reach 60. For example, 45.9999999 gives 59.999994
                ' minutes, which rounds to 60 and is written "46 0".
                If DecMin = 60 Then
                    Deg = Deg + 1
                    DecMin = 0
                End If
                FormatCoord = Deg & " " & DecMin

            ElseIf CoordFormat = FIMTCoordinateFormat.FIMTDegMinSec Then
                'Calculate degrees, decimal minutes, and decimal seconds
                Deg = Int(Coord)
                DecMin = (Coord - Deg) * 60
                ' Example: 45.51 gives 30.6 minutes, then 36 seconds once the minutes are
                ' truncated to 30, written "45 30 36". Rounding to two places absorbs
                ' floating-point error such as 35.9999999.
                DecSec = (DecMin - Int(DecMin)) * 60
                DecMin = Int(DecMin)
                'Round and convert decimal seconds
                DecSec = Math.Round(DecSec, 2)
                ' Seconds must carry before minutes are checked, because this carry can itself
                ' push minutes to 60. For example, 59 minutes 59.999 seconds becomes 60 minutes,
                ' then one more degree.
                If DecSec = 60 Then
                    DecMin = DecMin + 1
                    DecSec = 0
                End If
                'Convert decimal minutes if necessary
                If DecMin = 60 Then
                    Deg = Deg + 1
                    DecMin = 0
                End If
                FormatCoord = Deg & " " & DecMin & " " & DecSec
            End If
        Catch ex As Exception
            LogError(ex.ToString)
            FormatCoord = "ERROR"
        End Try
    End Function


    ''' <summary>
    ''' Accepts an optional trailing N, S, E or W in any case and an optional leading + or -. S, W
    ''' or - make the result negative, and a minus together with S or W stays negative rather than
    ''' cancelling. Returns -999 when the token count does not fit the format or a token fails to
    ''' convert. sCoord is ByRef, so the stripped text is written back to the caller's string.
    ''' </summary>
    Private Function CastCoordinateToDD(ByRef sCoord As String, ByRef CoordFormat As FIMTCoordinateFormat) As Double
        '-----------------------------------------------------------------------------
        ' Returns a decimal degree representation of a coordinate from a locational string
        ' Accepts an input string, a DMS and DDM coordinate style
        ' returns the DD as a double
        '
        ' NOTE: Not very robust error handling added to verify format,
        ' assuming format is correct especially for the file validator
        '-----------------------------------------------------------------------------
        Try
            Dim DMS_Array() As String
            Dim dcValue As Double
            dcValue = -999
            Dim iSign As Double
            iSign = 1
            Dim Deg As Double
            Dim DecMin As Double
            Dim DecSec As Double
            Dim sRef As String

            'First remove the reference and set the sign
            sRef = UCase(Right(sCoord, 1))
            If sRef = "W" Or sRef = "E" Or sRef = "N" Or sRef = "S" Then
                sCoord = Trim(Left(sCoord, Len(sCoord) - 1))
            End If
            If sRef = "S" Or sRef = "W" Then
                iSign = -1
            End If
            'Account for any minor functions in case decimal coordinates were entered incorrectly 
            sRef = Left(sCoord, 1)
            If sRef = "-" Or sRef = "+" Then
                sCoord = Trim(Right(sCoord, Len(sCoord) - 1))
            End If
            If sRef = "-" Then
                iSign = -1
            End If

            If CoordFormat = FIMTCoordinateFormat.FIMTDecimalDegrees Then
                dcValue = CDbl(sCoord) * iSign
            ElseIf CoordFormat = FIMTCoordinateFormat.FIMTDegDecimalMinutes Then
                ' Fields must be separated by exactly one space. "45  30" splits into three tokens
                ' and yields -999.
                DMS_Array = Split(sCoord, " ")
                'Verify that each token in the array has data
                If UBound(DMS_Array) = 1 Then
                    Deg = CDbl(DMS_Array(0))
                    DecMin = CDbl(DMS_Array(1))
                    ' Example: "45 30.6 N" gives 45 + 30.6 / 60 = 45.51.
                    dcValue = (Deg + DecMin / 60) * iSign
                End If
            ElseIf CoordFormat = FIMTCoordinateFormat.FIMTDegMinSec Then
                DMS_Array = Split(sCoord, " ")
                'Verify that each token in the array has data
                If UBound(DMS_Array) = 2 Then
                    Deg = CDbl(DMS_Array(0))
                    DecMin = CDbl(DMS_Array(1))
                    DecSec = CDbl(DMS_Array(2))
                    DecMin = DecMin + DecSec / 60
                    dcValue = (Deg + DecMin / 60) * iSign
                End If
            End If
            CastCoordinateToDD = dcValue
        Catch ex As Exception
            LogError(ex.ToString)
            CastCoordinateToDD = -999
        End Try
    End Function

    ''' <summary>
    ''' Returns the ellipsoidal result from NAD27ToWGS84, or Nothing if the conversion throws.
    ''' </summary>
    Private Function GetWGS84Point(ByRef pPoint As IPoint) As IPoint
        '-----------------------------------------------------------------------------
        ' Transform coordinates in a NAD27 spatial reference space to WGS84.
        ' Currently two methods are used.  The AveragePoint is based upon a linear
        ' transformation and the unaltered point is based upon an ellipsoidal
        ' transformation.  The ellipsoidal point is returned.
        '-----------------------------------------------------------------------------
        Try
            Dim oEllipsoidalPoint As IPoint
            Dim oAveragePoint As IPoint

            Dim dLat As Double
            Dim dLong As Double

            ' Transfrom using the kernel (note have to re-get Lat and Long
            ' has they are being passed ByRef so they may have changed during
            ' the first transformation.
            dLat = pPoint.Y
            dLong = pPoint.X
            ' Latitude (Y) goes first and longitude (X) second.
            oEllipsoidalPoint = NAD27ToWGS84(dLat, dLong)
            dLong = pPoint.Y
            dLat = pPoint.X
            oAveragePoint = NAD27toWGS84_2(dLong, dLat)

            ' Use the ellipsoidal transformation for boundaries, stream centerlines etc.
            GetWGS84Point = oEllipsoidalPoint
        Catch ex As Exception
            LogError(ex.ToString)
            GetWGS84Point = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing on failure. The string getters then fail on Pt.Y and report "ERROR".
    ''' </summary>
    Private Function GetNAD27Point(ByRef pPoint As IPoint) As IPoint
        '-----------------------------------------------------------------------------
        ' Transform coordinates in a WGS84 spatial reference space to an approximate
        ' NAD27 position.  Should only transform from WGS84 to NAD27 using the
        ' Ellipsoidal transformation (since that is how all coordinates are stored
        ' in the database and NAD27 points in the database are not consistent.
        '-----------------------------------------------------------------------------
        Try
            Dim oEllipsoidalPoint As IPoint
            Dim dLat As Double
            Dim dLong As Double

            ' Transfrom using the kernel (note have to re-get Lat and Long
            ' has they are being passed ByRef so they may have changed during
            ' the first transformation.
            dLat = pPoint.Y
            dLong = pPoint.X
            ' Same argument order as the forward conversion: latitude, then longitude.
            oEllipsoidalPoint = WGS84ToNAD27(dLat, dLong)
            GetNAD27Point = oEllipsoidalPoint
        Catch ex As Exception
            LogError(ex.ToString)
            GetNAD27Point = Nothing
        End Try
    End Function

    Private Function GetWGS84CoordSys() As IGeographicCoordinateSystem
        ' This function uses an ESRI SpatialReferenceFactory to create
        ' the WGS84 CoordSys
        Try
            Dim WGS84CoordSys As IGeographicCoordinateSystem

            Dim pSRefFact As ISpatialReferenceFactory2

            ' New instance of SpatialReferenceEnvironment is cheap so not ThreadSafe
            ' This imples that the transformation kernel isn't ThreadSafe either
            pSRefFact = New SpatialReferenceEnvironment
            ' 4326 is the EPSG code for WGS 84 geographic coordinates in degrees. A new factory
            ' and coordinate system are created on every call.
            WGS84CoordSys = pSRefFact.CreateGeographicCoordinateSystem(4326)
            GetWGS84CoordSys = WGS84CoordSys
        Catch ex As Exception
            LogError(ex.ToString)
            GetWGS84CoordSys = Nothing
        End Try
    End Function
End Class
