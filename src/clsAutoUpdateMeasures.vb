' Fills measurement attributes on an edited feature. FindFields branches on geometry type and runs
' the matching point, line or polygon helper class. It then copies the helper's results into
' whichever of the "Auto..." fields exist on the feature. FindField returning -1 marks an absent
' field, and a helper runs only if at least one of its fields is present. The Editor property must
' be set first, because the polygon helper needs the application reference for its fire-class
' lookup. Values are set on the feature object only; storing the feature is left to the caller.
Option Compare Text
Option Explicit On


Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.DataSourcesGDB

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.DataManagementTools
Imports ESRI.ArcGIS.Editor

Friend Class clsAutoUpdateMeasures

    Private m_pEditor As IEditor
    ''' <summary>
    ''' Taken from the editor's Parent when Editor is set; only the polygon branch uses it.
    ''' </summary>
    Private m_pApp As IApplication

    Private Const c_sXCoordFldName As String = "AutoXCoord"
    Private Const c_sYCoordFldName As String = "AutoYCoord"
    Private Const c_sLatitudeFldName As String = "AutoLatitude"
    Private Const c_sLongitudeFldName As String = "AutoLongitude"
    Private Const c_sLengthFeetFldName As String = "AutoFeet"
    Private Const c_sLengthMetersFldName As String = "AutoMeters"
    Private Const c_sAreaAcresFldName As String = "AutoAcres"
    ''' <summary>
    ''' Perimeter uses the same field names as line length, so AutoFeet and AutoMeters hold length
    ''' on polyline features and perimeter on polygon features.
    ''' </summary>
    Private Const c_sPerimFeetFldName As String = "AutoFeet"
    Private Const c_sPerimMetersFldName As String = "AutoMeters"
    Private Const c_sAreaHectaresFldName As String = "AutoHectares"

    Friend WriteOnly Property Editor() As IEditor
        Set(ByVal value As ESRI.ArcGIS.Editor.IEditor)
            m_pEditor = value
            ' The setter dereferences the new value, so assigning Nothing raises an exception
            ' here.
            m_pApp = m_pEditor.Parent
        End Set
    End Property

    ''' <summary>
    ''' Changes the passed feature's field values in place.
    ''' </summary>
    Friend Sub FindFields(ByRef pFeature As IFeature)
        Try
            ' Features with no geometry are skipped and none of their fields change.
            If pFeature.Shape Is Nothing Then Exit Sub
            Dim nFldXCoordID As Integer
            Dim nFldYCoordID As Integer
            Dim nFldLatitudeID As Integer
            Dim nFldLongitudeID As Integer
            Dim nFldFeetID As Integer
            Dim nFldMetersID As Integer
            Dim nFldAcresID As Integer
            Dim nFldHectaresID As Integer
            Dim nFldFireClassID As Integer

            'check geometry type
            Select Case pFeature.Shape.GeometryType
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPoint
                    Dim pPntAutoUpdate As clsAutoUpdatePoints
                    'are there the correct fields?
                    nFldXCoordID = pFeature.Fields.FindField(c_sXCoordFldName)
                    nFldYCoordID = pFeature.Fields.FindField(c_sYCoordFldName)
                    nFldLatitudeID = pFeature.Fields.FindField(c_sLatitudeFldName)
                    nFldLongitudeID = pFeature.Fields.FindField(c_sLongitudeFldName)
                    ' The helper, and its projection work, is only created when the feature has at
                    ' least one target field.
                    If (nFldLatitudeID <> -1 Or nFldLongitudeID <> -1 Or nFldXCoordID <> -1 Or nFldYCoordID <> -1) Then 'at least one field was found
                        pPntAutoUpdate = New clsAutoUpdatePoints
                        ' UpdateFeature must run before the properties are read; otherwise every
                        ' value reads as 0.
                        pPntAutoUpdate.UpdateFeature(pFeature)
                        With pPntAutoUpdate
                            If nFldXCoordID <> -1 Then
                                pFeature.Value(nFldXCoordID) = .ProjectedX
                            End If
                            If nFldYCoordID <> -1 Then
                                pFeature.Value(nFldYCoordID) = .ProjectedY
                            End If
                            If nFldLatitudeID <> -1 Then
                                pFeature.Value(nFldLatitudeID) = .Latitude
                            End If
                            If nFldLongitudeID <> -1 Then
                                pFeature.Value(nFldLongitudeID) = .Longitude
                            End If
                        End With
                    End If
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline
                    Dim pLineAutoUpdate As clsAutoUpdateLines
                    'are there the correct fields?
                    nFldFeetID = pFeature.Fields.FindField(c_sLengthFeetFldName)
                    nFldMetersID = pFeature.Fields.FindField(c_sLengthMetersFldName)
                    ' Same presence test as points: a helper only when AutoFeet or AutoMeters
                    ' exists.
                    If nFldFeetID <> -1 Or nFldMetersID <> -1 Then
                        pLineAutoUpdate = New clsAutoUpdateLines
                        pLineAutoUpdate.UpdateFeature(pFeature)
                        With pLineAutoUpdate
                            If nFldFeetID <> -1 Then
                                pFeature.Value(nFldFeetID) = .LengthFeet
                            End If
                            If nFldMetersID <> -1 Then
                                pFeature.Value(nFldMetersID) = .LengthMeters
                            End If
                        End With
                    End If
                Case ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon
                    Dim pPolyAutoUpdate As clsAutoUpdatePolygons
                    'are there the correct fields?
                    nFldAcresID = pFeature.Fields.FindField(c_sAreaAcresFldName)
                    nFldHectaresID = pFeature.Fields.FindField(c_sAreaHectaresFldName)
                    nFldFeetID = pFeature.Fields.FindField(c_sPerimFeetFldName)
                    nFldMetersID = pFeature.Fields.FindField(c_sPerimMetersFldName)
                    ' FireClass is looked up but does not trigger the update by itself. A polygon
                    ' with only a FireClass field gets nothing written.
                    nFldFireClassID = pFeature.Fields.FindField("FireClass")
                    If nFldAcresID <> -1 Or nFldHectaresID <> -1 Or nFldFeetID <> -1 Or nFldMetersID <> -1 Then
                        pPolyAutoUpdate = New clsAutoUpdatePolygons
                        ' The App reference must be set before UpdateFeature, because the
                        ' fire-class lookup inside it reads this reference.
                        pPolyAutoUpdate.App = m_pApp
                        pPolyAutoUpdate.UpdateFeature(pFeature)
                        With pPolyAutoUpdate
                            If nFldAcresID <> -1 Then
                                pFeature.Value(nFldAcresID) = .AreaAcres
                            End If
                            If nFldHectaresID <> -1 Then
                                pFeature.Value(nFldHectaresID) = .AreaHectares
                            End If
                            If nFldFeetID <> -1 Then
                                pFeature.Value(nFldFeetID) = .PerimeterFeet
                            End If

                            If nFldMetersID <> -1 Then
                                pFeature.Value(nFldMetersID) = .PerimeterMeters
                            End If
                            If nFldFireClassID <> -1 Then
                                pFeature.Value(nFldFireClassID) = .FireClass
                            End If
                        End With
                    End If
                ' Line segments, and any geometry type not listed, fall through without writing
                ' fields.
                Case esriGeometryType.esriGeometryLine
                    'do nothing
            End Select
        Catch ex As Exception
            ' Errors are logged and swallowed, so fields written before the failure keep their new
            ' values.
            LogError(ex.ToString)
        End Try
    End Sub

End Class
