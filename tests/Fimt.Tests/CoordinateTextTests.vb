Imports Fimt

''' <summary>
''' The coordinate text that the latitude/longitude jobs read and write.
''' </summary>
Public Class CoordinateTextTests

    <Fact>
    Public Sub DegreesMinutesSecondsTextReadsBackAsDecimalDegrees()
        Dim pLatLon As New clsFIMTLatLonPointNET
        pLatLon.SetPointString("122 30 0 W", "45 30 36 N", modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegMinSec, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
        Assert.Equal("45.51 N", pLatLon.LatString(modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84))
        Assert.Equal("122.5 W", pLatLon.LonString(modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84))
        ' A fifth of a second is 0.0000556 degrees, kept in the fifth decimal.
        pLatLon.SetPointString("105 30 0.2 W", "45 30 36 N", modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegMinSec, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
        Assert.Equal("105.50006 W", pLatLon.LonString(modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84))
    End Sub

End Class
