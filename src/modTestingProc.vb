''' <summary>
''' Fills a new-incident form with fixed test values, but only when the marker file checked below
''' exists, so incident creation can be tried without typing; otherwise the form is left untouched.
''' </summary>
Module modTestingProc

  'set FIMT name for testing
  Friend Sub NewIncidentTestData(ByRef incForm As frmFIMTInfo)
    Try
      'Testing condition: IF FILE C:\XXFimtIncident.txt
      'use FIMT TEST INCIDENT, INC NO. 999, UNIT NO. Z, RM217/M103 COORD SYS
      If System.IO.File.Exists("C:\XXFIMTIncident.txt") Then
        With incForm
          .IncName = "FIMT TEST INCIDENT"
          .IncNumber = "999"
          .IncUnitId = "Z"
          .IncAgency = "XX"
          .IncContact = "XX Test Contact"
          .IncEmail = "test@fimt-test.example"
          .IncPhone = "555-555-0100"
          .IncComments = "This is a test of FIMT New Incident Command. Rename/Delete to disable C:\XXFIMTIncident.txt"
          .IncMagDec = "13"
          .IncCoordFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
          'SPATIAL REFERENCE
          Dim pSpRefFact As ESRI.ArcGIS.Geometry.ISpatialReferenceFactory = New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironmentClass
          ' Builds the projected coordinate system from the factory code as written, then switches
          ' it to high precision before the resolution and tolerance defaults below are computed
          ' for that precision.
          Dim pSpRef As ESRI.ArcGIS.Geometry.ISpatialReference2 = pSpRefFact.CreateProjectedCoordinateSystem(26913)
          Dim pCPr As ESRI.ArcGIS.Geometry.IControlPrecision2 = pSpRef
          pCPr.IsHighPrecision = True
          Dim pSRRes As ESRI.ArcGIS.Geometry.ISpatialReferenceResolution = pSpRef
          ' Derives the XY domain from the system's horizon, then the default XY, Z and M
          ' resolutions; tolerances are set afterwards because their defaults are based on the
          ' resolution.
          pSRRes.ConstructFromHorizon()
          pSRRes.SetDefaultXYResolution()
          pSRRes.SetDefaultZResolution()
          pSRRes.SetDefaultMResolution()

          Dim pSRTol As ESRI.ArcGIS.Geometry.ISpatialReferenceTolerance = pSpRef
          pSRTol.SetDefaultXYTolerance()
          pSRTol.SetDefaultZTolerance()
          pSRTol.SetDefaultMTolerance()
          .IncSpatRef = pSpRef
        End With

      End If


    Catch ex As Exception
      ' Any failure, such as a bad spatial reference, is only logged; the form keeps whatever
      ' fields were set before the error.
      LogError(ex.ToString)

    End Try
  End Sub

End Module
