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
    End Sub

End Class
