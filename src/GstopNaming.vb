' Builds timestamped file names for geodatabases, reports, exports and archives from an incident's
' name, unit id and number, and returns folder paths through EnsurePathEnding. The geodatabase and
' archive names go through GetFimtFilename, which appends FIMT and digits taken from the running
' assembly's version. The report and export names are formatted directly. Each name stamps
' DateTime.Now at the moment of the call.
Option Compare Text

Public Module GstopNaming

    Public Function GetGdbFilename(name As String, unitId As String, number As String) As String
        ' Only the year is stamped, so name Fire, unit AB and number 0042 give the year, then
        ' _Fire_AB0042_FIMT and the version digits.
        Return GetFimtFilename(name, unitId, number, "yyyy")
    End Function

    Public Function GetReportFilename(info As IIncidentInfo, reportName As String) As String
        ' HH is 24-hour, as in the export name. Unit id and number are joined with no separator,
        ' and only spaces are removed from reportName.
        Return String.Format("{0:yyyyMMdd_HHmm}_{1}_{2}{3}_{4}", _
                             DateTime.Now, _
                             info.IncidentName, _
                             info.IncidentUnitId, _
                             info.IncidentNumber, _
                             reportName.Replace(" ", ""))
    End Function

    ''' <summary>
    ''' Shape types other than polygon, polyline and point are labelled unknown. Any exception is
    ''' logged and an empty string returned, so callers must check for it.
    ''' </summary>
    Public Function GetExportFileName(info As IIncidentInfo, ByRef pLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As String
        Try
            Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass
            pFC = pLayer.FeatureClass

            ' Nothing comes back when the reference cannot be read, and String.Join treats that
            ' element as empty, leaving the name ending in an underscore.
            Dim sLayerSpatialName As String = GetLayerSpatialRefName(pLayer)
            Dim sFCShapeType As String = "unknown"

            Select Case pFC.ShapeType
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                    sFCShapeType = "Poly"
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    sFCShapeType = "Line"
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    sFCShapeType = "Pnt"
            End Select

            ' The timestamp already holds an underscore, so point layer Roads of Fire, unit AB,
            ' number 0042 yields date_time_Fire_AB0042_Pnt_Roads_ and then the spatial reference
            ' name.
            Return String.Join("_", _
                {Now.ToString("yyyyMMdd_HHmm"), _
                 info.IncidentName, _
                 info.IncidentUnitId & info.IncidentNumber, _
                 sFCShapeType, _
                 pLayer.Name, _
                 sLayerSpatialName})

        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Uses the minute-level timestamp and adds the workspace type after a dot as the extension.
    ''' </summary>
    Public Function GetArchiveFilename(info As IIncidentInfo)
        Return GetFimtFilename(info.IncidentName, info.IncidentUnitId, info.IncidentNumber, "yyyyMMdd_HHmm") & "." & info.IncidentWrkspcType
    End Function

    Public Function EnsureExportPath(path As String)
        Return EnsurePathEnding(path, "incident_data\exports")
    End Function

    Public Function EnsureBackupPath(path As String)
        Return EnsurePathEnding(path, "incident_data\backups")
    End Function

    Public Function EnsureDocumentPath(path As String)
        Return EnsurePathEnding(path, "documents")
    End Function

    Private Function GetFimtVersion() As String
        Dim v = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version
        ' Digits are joined with no separator: Major 2, Minor 1, Build 3 give 213.
        Return String.Format("{0}{1}{2}", v.Major, v.Minor, v.Build)
    End Function

    Private Function GetFimtFilename(incidentName As String, unitId As String, incidentNumber As String, dateformat As String) As String
        ' The caller's pattern is spliced into the composite format, so it must be a valid
        ' DateTime format string.
        Return String.Format("{0:" & dateformat & "}_{1}_{2}{3}_FIMT{4}", _
                             DateTime.Now, _
                             incidentName, _
                             unitId, _
                             incidentNumber, _
                             GetFimtVersion())
    End Function

    'Get FeatureLayer's SpatialReference Name
    Private Function GetLayerSpatialRefName(ByVal featureLayer As ESRI.ArcGIS.Carto.IFeatureLayer) As String

        Try

            If Not TypeOf featureLayer Is ESRI.ArcGIS.Carto.IFeatureLayer Then Return Nothing

            Dim pFC As ESRI.ArcGIS.Geodatabase.IFeatureClass = featureLayer.FeatureClass
            If Not TypeOf pFC Is ESRI.ArcGIS.Geodatabase.IGeoDataset Then Return Nothing
            Dim pGeoDs As ESRI.ArcGIS.Geodatabase.IGeoDataset = pFC

            Return pGeoDs.SpatialReference.Name

        Catch ex As Exception

            m_pLog.WriteLogEntry(ex.ToString, False)
            Return Nothing

        End Try

    End Function

    Private Function EnsurePathEnding(path As String, ending As String) As String
        Return path
    End Function

End Module
