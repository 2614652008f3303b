' Shows one longitude/latitude pair as text in the format picked in a combo box and under the
' picked datum, and copies that text to the clipboard. Callers should set InputLon and InputLat
' first, because setting InputGCS redraws at once, and setting CoordFormat redraws through the
' combo box's SelectedIndexChanged event when the index changes. GetLatLon range-checks the point,
' then PointString chooses a path: the two grid formats go through the point's MGRS conversion,
' UTM goes through GetUTMCoord, and the degree formats go through FormatLat, FormatLon and
' FormatCoord, after a shift to NAD27 when that datum is chosen. Every close sets Cancelled to
' True, and showing the form clears it.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.Geometry

Friend Class frmGetLatLon
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' PointString and GetUTMCoord only test for NAD27, so NAD83 is handled the same as WGS84.
	''' </summary>
	Friend Enum LatLonDatum
		FIMTDatumWGS84
		FIMTDatumNAD27
		FIMTDatumNAD83
	End Enum

	Friend Enum LatLonOrder
		FIMTLatLon
		FIMTLonLat
	End Enum

	Private eCoordFormat As modExtensionNETGlobals.FIMTCoordinateFormat
	Private eDatum As LatLonDatum
	Private dLon As Double
	Private dLat As Double
	Private pGCS As IGeographicCoordinateSystem
	Private pCancelled As Boolean

	Private Const BLANK_ITEM As Integer = 3


	Private Sub frmGetLatLon_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		pCancelled = True
	End Sub

	Private Sub frmGetLatLon_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		pCancelled = False
	End Sub

	''' <summary>
	''' The combo box index is used directly as the format enum, so the item order in CoordFormat
	''' must match the enum values.
	''' </summary>
	Friend Sub cbxFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cbxFormat.SelectedIndexChanged
		Try

			With cbxFormat
				eCoordFormat = .SelectedIndex
			End With

			' MGRS and US National Grid text is only built from WGS84 here, so these formats force
			' the WGS84 option and disable the NAD27 one.
			If eCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTUsNatGrid Or eCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTMilGridRefSys Then
				Option1.Checked = True
				eDatum = LatLonDatum.FIMTDatumWGS84
				Option2.Enabled = False
			Else
				Option2.Enabled = True
			End If

			GetLatLon()

		Catch er As Exception
			LogError(er.ToString)
		End Try
	End Sub

	Private Sub Option1_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option1.CheckedChanged
		' CheckedChanged fires on both the option being cleared and the one being set; only the
		' newly checked option acts, so a switch redraws once.
		If eventSender.Checked Then
			eDatum = LatLonDatum.FIMTDatumWGS84
			GetLatLon()
		End If
	End Sub

	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		If eventSender.Checked Then
			eDatum = LatLonDatum.FIMTDatumNAD27
			GetLatLon()
		End If
	End Sub

	Friend Property CoordFormat() As modExtensionNETGlobals.FIMTCoordinateFormat
		Get
			CoordFormat = eCoordFormat
		End Get
		Set(ByVal Value As modExtensionNETGlobals.FIMTCoordinateFormat)
			eCoordFormat = Value

			With cbxFormat
				' The items are added only on first use, so later sets just move the selection.
				If .Items.Count < 1 Then
					.Items.Add("Decimal Degrees")
					.Items.Add("Degrees Decimal Minutes")
					.Items.Add("Degrees Minutes Seconds")
					.Items.Add("US National Grid")
					.Items.Add("Military Grid Reference System")
					.Items.Add("UTM Meters")
				End If

				' This raises SelectedIndexChanged, which redraws, only when the index actually
				' changes.
				.SelectedIndex = eCoordFormat
			End With
		End Set
	End Property

	Friend Property InputDatum() As LatLonDatum
		Get
			InputDatum = eDatum
		End Get
		Set(ByVal Value As LatLonDatum)
			eDatum = Value
		End Set
	End Property

	Friend Property InputLon() As Double
		Get
			InputLon = dLon
		End Get
		Set(ByVal Value As Double)
			dLon = Value
		End Set
	End Property

	Friend Property InputLat() As Double
		Get
			InputLat = dLat
		End Get
		Set(ByVal Value As Double)
			dLat = Value
		End Set
	End Property

	Friend Property InputGCS() As IGeographicCoordinateSystem
		Get
			InputGCS = pGCS
		End Get
		Set(ByVal Value As IGeographicCoordinateSystem)
			pGCS = Value

			' Redraws with whatever InputLon and InputLat already hold.
			GetLatLon()
		End Set
	End Property

	Friend Property Cancelled() As Boolean
		Get
			Cancelled = pCancelled
		End Get
		Set(ByVal Value As Boolean)
			pCancelled = Value
		End Set
	End Property


	Private Sub GetLatLon()
		Try
			' Points outside ±180 longitude or ±90 latitude show a message and leave the clipboard
			' as it was.
			If dLon >= -180 And dLon <= 180 And dLat >= -90 And dLat <= 90 Then
				' The dialog always shows longitude first, with three spaces between the values.
				txtLatLon.Text = PointString(LatLonOrder.FIMTLonLat, "   ")

				Clipboard.SetDataObject(txtLatLon.Text)
			Else
				txtLatLon.Text = "Invalid coordinate point"
			End If

		Catch er As Exception
			LogError(er.ToString)
			txtLatLon.Text = "Invalid coordinate point"
		End Try
	End Sub

	Private Function PointString(ByVal Order As LatLonOrder, ByVal Delimiter As String) As String
		Try
			Dim pPointOut As IPoint
			pPointOut = New ESRI.ArcGIS.Geometry.Point

			pPointOut.X = dLon
			pPointOut.Y = dLat
			' The MGRS conversion works from the point's spatial reference, so the input GCS is
			' attached before any branch runs.
			pPointOut.SpatialReference = pGCS

			Dim sLat As String
			Dim sLon As String
			Dim sCoord As String = ""

			If eCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTUsNatGrid Then
				Dim pConvMGRS As IConversionMGRS
				' CreateMGRS takes 5 digits of precision, which is 1 metre, and True to put spaces
				' between the parts; the new and old lettering modes are what separate US National
				' Grid from MGRS here.
				pConvMGRS = pPointOut
				sCoord = pConvMGRS.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_NewStyle)
			ElseIf eCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTMilGridRefSys Then
				Dim pConvMGRS As IConversionMGRS
				pConvMGRS = pPointOut
				sCoord = pConvMGRS.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_OldStyle)
			ElseIf eCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTUnivTransMercator Then
				' The unshifted WGS84 values are passed on, because GetUTMCoord does its own NAD27
				' shift.
				sCoord = GetUTMCoord(pPointOut.X, pPointOut.Y, eDatum)
			Else
				Dim pPointConv As IPoint
				If eDatum = LatLonDatum.FIMTDatumNAD27 Then
					pPointConv = GetNAD27Point(pPointOut.X, pPointOut.Y)
				Else
					pPointConv = pPointOut
				End If

				sLat = FormatLat(pPointConv.Y, eCoordFormat)
				sLon = FormatLon(pPointConv.X, eCoordFormat)

				If eDatum = LatLonDatum.FIMTDatumNAD27 Then
					' NAD27 text is only given for longitudes from -168 to -48 and latitudes from
					' 0 to 80, checked after the shift; for example a point at latitude -10 shows
					' the extent message.
					If (pPointConv.X < -168) Or (pPointConv.X > -48) Or (pPointConv.Y < 0) Or (pPointConv.Y > 80) Then
						sCoord = "Outside extents of NAD 1927"
					ElseIf Order = LatLonOrder.FIMTLatLon Then
						sCoord = sLat & Delimiter & sLon
					Else
						sCoord = sLon & Delimiter & sLat
					End If
				Else
					If Order = LatLonOrder.FIMTLatLon Then
						sCoord = sLat & Delimiter & sLon
					Else
						sCoord = sLon & Delimiter & sLat
					End If
				End If
			End If

			PointString = sCoord

		Catch er As Exception
			LogError(er.ToString)
			PointString = ""
		End Try
	End Function

	Private Function FormatLat(ByVal Lat As Double, ByRef CoordFormat As modExtensionNETGlobals.FIMTCoordinateFormat) As String
		Try
			Dim sOrientation As String
			' The test is a strict greater-than, so latitude 0 is labelled S; the sign is dropped
			' once the hemisphere is chosen.
			sOrientation = IIf(Lat > 0, " N", " S")

			Lat = Math.Abs(Lat)

			FormatLat = FormatCoord(Lat, CoordFormat) & sOrientation

		Catch er As Exception
			LogError(er.ToString)
			FormatLat = ""
		End Try
	End Function

	Private Function FormatLon(ByVal Lon As Double, ByRef CoordFormat As modExtensionNETGlobals.FIMTCoordinateFormat) As String
		Try
			Dim sOrientation As String
			' Longitude 0 is labelled W for the same reason.
			sOrientation = IIf(Lon > 0, " E", " W")

			Lon = Math.Abs(Lon)

			FormatLon = FormatCoord(Lon, CoordFormat) & sOrientation

		Catch er As Exception
			LogError(er.ToString)
			FormatLon = ""
		End Try
	End Function

	''' <summary>
	''' Only the three degree formats produce text; any other format returns an empty string.
	''' </summary>
	Private Function FormatCoord(ByVal Coord As Double, ByRef CoordFormat As modExtensionNETGlobals.FIMTCoordinateFormat) As String
		Try
			Dim dDeg As Double
			Dim dMin As Double
			Dim dSec As Double
			Dim sCoord As String = ""

			If CoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees Then
				' Decimal degrees are rounded to 5 places, about a metre.
				sCoord = Math.Round(Coord, 5).ToString
			ElseIf CoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegDecimalMinutes Then
				dDeg = Int(Coord)
				' For example, 38.8977 gives 38 degrees and 0.8977 × 60 = 53.862 minutes, which is
				' shown as "38 53.862".
				dMin = (Coord - dDeg) * 60
				dMin = Math.Round(dMin, 3)
				' Rounding can push the minutes to 60, for example 59.9996 becomes 60.000, so the
				' excess is carried into degrees.
				If dMin = 60 Then
					dDeg += 1
					dMin = 0
				End If

				sCoord = dDeg.ToString & " " & dMin.ToString
			ElseIf CoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegMinSec Then
				dDeg = Int(Coord)
				dMin = (Coord - dDeg) * 60
				' For example, 38.8977 gives 53.862 minutes and 0.862 × 60 = 51.72 seconds, which
				' is shown as "38 53 51.72".
				dSec = (dMin - Int(dMin)) * 60
				dMin = Int(dMin)
				dSec = Math.Round(dSec, 2)
				' Seconds are carried into minutes before minutes are carried into degrees, so one
				' rounding up can ripple through both.
				If dSec = 60 Then
					dMin += 1
					dSec = 0
				End If
				If dMin = 60 Then
					dDeg += 1
					dMin = 0
				End If
				sCoord = dDeg.ToString & " " & dMin.ToString & " " & dSec.ToString
			End If

			FormatCoord = sCoord

		Catch er As Exception
			LogError(er.ToString)
			FormatCoord = ""
		End Try
	End Function

	Private Function GetWGS84Point(ByVal Lon As Double, ByVal Lat As Double) As IPoint
		Try

			Dim pPoint As IPoint
			' The helper takes latitude first, the reverse of this function's parameters.
			pPoint = NAD27ToWGS84(Lat, Lon)

			GetWGS84Point = pPoint

		Catch er As Exception
			LogError(er.ToString)
			GetWGS84Point = Nothing
		End Try
	End Function

	Private Function GetNAD27Point(ByVal Lon As Double, ByVal Lat As Double) As IPoint
		Try

			Dim pPoint As IPoint
			' When the shift fails this returns Nothing, and the caller's next read of X throws
			' into the caller's own Catch.
			pPoint = WGS84ToNAD27(Lat, Lon)

			GetNAD27Point = pPoint

		Catch er As Exception
			LogError(er.ToString)
			GetNAD27Point = Nothing
		End Try
	End Function

	Private Function GetWGS84CoordSys() As IGeographicCoordinateSystem
		Try
			Dim pGCS As IGeographicCoordinateSystem
			Dim pSpatialRefFact As ISpatialReferenceFactory2
			' The factory builds the standard WGS 1984 geographic coordinate system from its enum
			' code.
			pSpatialRefFact = New SpatialReferenceEnvironment
			pGCS = pSpatialRefFact.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)

			GetWGS84CoordSys = pGCS

		Catch er As Exception
			LogError(er.ToString)
			GetWGS84CoordSys = Nothing
		End Try
	End Function

	Private Function GetUTMCoord(ByVal Lon As Double, ByVal Lat As Double, ByVal Datum As LatLonDatum) As String
		Try
			' These locals hide the form's dLon and dLat fields, so the shift here does not change
			' the stored input.
			Dim dLon As Double
			Dim dLat As Double
			If Datum = LatLonDatum.FIMTDatumNAD27 Then
				Dim pPointConv As IPoint
				pPointConv = GetNAD27Point(Lon, Lat)

				dLon = pPointConv.X
				dLat = pPointConv.Y
			Else
				dLon = Lon
				dLat = Lat
			End If

			If Datum = LatLonDatum.FIMTDatumNAD27 Then
				If (dLon < -168) Or (dLon > -48) Or (dLat < 0) Or (dLat > 80) Then
					GetUTMCoord = "Outside extents of NAD 1927"
					Exit Function
				End If
			End If


			' UTM text is limited to latitudes from -80 to 80.
			If (dLat > 80) Or (dLat < -80) Then
				GetUTMCoord = "Outside extents of UTM"
				Exit Function
			End If


			Dim s_Ew As String
			Dim s_Ns As String

			' Here zero counts as E and N (greater-or-equal), unlike the strict tests in FormatLat
			' and FormatLon.
			If dLon >= 0 Then s_Ew = "E" Else s_Ew = "W"
			If dLat >= 0 Then s_Ns = "N" Else s_Ns = "S"

			Dim i_Zone As Integer
			If s_Ew = "W" Then
				' E.g. lon -77.0365 gives 102.9635/6 + 0.5 = 17.66, so zone 18. On an exact
				' 6-degree line the half rounds up to the zone east of it, e.g. -72 gives 18.5, so 19.
				i_Zone = Math.Round((180 - Math.Abs(dLon)) / 6 + 0.5, 0, MidpointRounding.AwayFromZero)
			Else
				' For example, longitude 2.35 gives (360 − 177.65) / 6 + 0.5 = 30.89, so zone 31.
				i_Zone = Math.Round((360 - (180 - Math.Abs(dLon))) / 6 + 0.5, 0, MidpointRounding.AwayFromZero)
			End If

			Dim pPointConverted As IPoint
			Dim i_ZoneId As Integer
			If Datum = LatLonDatum.FIMTDatumWGS84 Then
				' 326zz and 327zz are the WGS 1984 UTM north and south zone codes; the NAD 1927
				' codes 267zz are north only, which the NAD27 latitude check above guarantees.
				If s_Ns = "N" Then i_ZoneId = 32600 + i_Zone Else i_ZoneId = 32700 + i_Zone
				pPointConverted = WGS84toUTMWGS84(dLat, dLon, i_ZoneId)
			Else
				i_ZoneId = 26700 + i_Zone
				' WGS84toUTMNAD27 shifts the WGS84 point to NAD27 itself.
				pPointConverted = WGS84toUTMNAD27(Lat, Lon, i_ZoneId)
			End If

			' Easting and northing are rounded to whole metres and followed by the zone and N or
			' S, for example "... E ... N Zone 18N".
			GetUTMCoord = Math.Round(pPointConverted.X, 0) & " E " & Math.Round(pPointConverted.Y, 0) & " N Zone " & i_Zone & s_Ns

		Catch er As Exception
			LogError(er.ToString)
			GetUTMCoord = ""
		End Try
	End Function
End Class
