' Computes a polygon's perimeter in meters and feet, its area in acres and hectares, and a fire
' size class code. UpdateFeature projects a copy of the shape with ConvertToAlbers and treats its
' units as meters. It then calls GetFireClassCode, which rounds the area into acres or hectares
' depending on the incident country. That rounded area is matched against numeric ranges parsed
' from the value names of the "FIMTFireClass" coded-value domain. The App property must be set
' before UpdateFeature.
Option Compare Text
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Geometry

Friend Class clsAutoUpdatePolygons

    Private m_dPerimeterMeters As Double
    Private m_dPerimeterFeet As Double
    Private m_dAreaAcres As Double
    Private m_dAreaHectares As Double
    Private m_sFireClass As String

    Private m_pApp As IApplication


    ''' <summary>
    ''' Both are divisors of square meters. For example, 40460 m² / 4046 = 10 acres and 40460 m² /
    ''' 10000 = 4.046 hectares. GetFireClassCode uses its own divisor of 4046.873, so the two acre
    ''' figures can differ slightly.
    ''' </summary>
    Private Const c_dSqMetersToHectares As Double = 10000
    Private Const c_dSqMetersToAcres As Double = 4046
    Private Const c_dMetersToFeet As Double = 3.2808399

    Friend WriteOnly Property App() As ESRI.ArcGIS.Framework.IApplication
        Set(ByVal value As ESRI.ArcGIS.Framework.IApplication)
            m_pApp = value
        End Set
    End Property
    Friend ReadOnly Property PerimeterMeters() As Double
        Get
            Return m_dPerimeterMeters
        End Get
    End Property

    Friend ReadOnly Property PerimeterFeet() As Double
        Get
            Return m_dPerimeterFeet
        End Get
    End Property

    Friend ReadOnly Property AreaAcres() As Double
        Get
            Return m_dAreaAcres
        End Get
    End Property

    Friend ReadOnly Property AreaHectares() As Double
        Get
            Return m_dAreaHectares
        End Get
    End Property
    Friend ReadOnly Property FireClass() As String
        Get
            Return m_sFireClass
        End Get
    End Property

    Friend Sub UpdateFeature(ByRef pFeat As IFeature)
        Try
            Dim pFeatClass As IFeatureClass
            Dim pGeoDataset As IGeoDataset
            Dim pSpatRef As ISpatialReference
            Dim pGeom As IGeometry
            Dim pPolygon As IPolygon
            Dim pArea As IArea
            'get the spatial ref
            pFeatClass = pFeat.Class
            pGeoDataset = pFeatClass
            pSpatRef = pGeoDataset.SpatialReference

            pPolygon = pFeat.ShapeCopy
            ' These initial values are replaced inside the branch below. For other coordinate
            ' systems nothing is measured: the numbers stay 0 and FireClass stays Nothing.
            pArea = pPolygon

            'check if it is latlong or projected
            If TypeOf pSpatRef Is IProjectedCoordinateSystem Or TypeOf pSpatRef Is IGeographicCoordinateSystem Then
                'project to albers
                pGeom = modAutoUpdateUtil.ConvertToAlbers(pFeat.ShapeCopy)
                pPolygon = pGeom
                pArea = pPolygon

                'perimeter in meters
                m_dPerimeterMeters = pPolygon.Length

                m_dPerimeterFeet = pPolygon.Length * c_dMetersToFeet

                'get the area in acres
                m_dAreaAcres = pArea.Area / c_dSqMetersToAcres
                m_dAreaHectares = pArea.Area / c_dSqMetersToHectares

                ' The square-meter area is passed with the unit name "Meter" so GetFireClassCode
                ' picks its metric divisors.
                m_sFireClass = GetFireClassCode(pArea.Area, "Meter")
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the matching domain value as a string. It returns "1" when
    ''' some entries mention the unit but none match, "0" when no entry mentions it, and "" on
    ''' error. The first matching entry wins, so the order of the domain's codes decides the result.
    ''' </summary>
    Private Function GetFireClassCode(ByRef dblArea As Double, ByRef sCU As String) As String
        Try
            Dim pMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
            Dim pCodeDom As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
            Dim pDom As ESRI.ArcGIS.Geodatabase.IDomain
            Dim pIncidentInfo As IIncidentInfo
            Dim pWkSp As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim pWSDoms As ESRI.ArcGIS.Geodatabase.IWorkspaceDomains

            Dim i As Short
            Dim dblRoundedArea As Double
            Dim snFireClassCode As Short
            Dim dblMinFireCode As Double
            Dim dblMaxFireCode As Double
            Dim sMeasurement As String
            Dim sTempSplit As String
            Dim vArray As Object
            Dim cnt As Short
            Dim j As Short
            Dim sCountry As String

            '1. Get the current measurement system
            'read the value in incident info to set meter, hectares, acres
            pMxApp = m_pApp

            pIncidentInfo = modCom_Extension.GetIncidentInfo

            pWkSp = modCom_Extension.GetFIMTWorkspace
            pWSDoms = pWkSp

            pDom = pWSDoms.DomainByName("FIMTFireClass")
            pCodeDom = pDom
            sCountry = pIncidentInfo.IncidentCountry
            ' Only this exact country name (case-insensitive under Option Compare Text) selects
            ' acres; every other value, including empty, selects hectares.
            If sCountry = "United States" Then
                sMeasurement = "acres"
            Else
                sMeasurement = "hectares"
            End If

            'Calculate the area value based on the specified SMS Units
            Select Case sCU
                Case "Foot"
                    If sMeasurement = "acres" Then
                        dblRoundedArea = System.Math.Round(dblArea / 43560.17, 1)
                    ElseIf sMeasurement = "hectares" Then
                        dblRoundedArea = System.Math.Round(dblArea / 107639.1, 1)
                    End If
                Case "Meter"
                    If sMeasurement = "acres" Then
                        ' For example, 250000 m² gives 250000 / 4046.873 = 61.776…, rounded to one
                        ' decimal as 61.8 acres.
                        dblRoundedArea = System.Math.Round(dblArea / 4046.873, 1)
                    ElseIf sMeasurement = "hectares" Then
                        ' The same 250000 m² in hectares is 25.0.
                        dblRoundedArea = System.Math.Round(dblArea / 10000, 1)
                    End If
            End Select

            '2 Get diff values
            'loop through the fireclass domain
            For i = 0 To (pCodeDom.CodeCount - 1)

                'modify the string to make code easier
                sTempSplit = Replace(Replace(Replace(pCodeDom.Name(i), "+", ""), ">", ""), " ", "|")

                ' InStr's nonzero position counts as True. Entries whose names lack the chosen
                ' unit word are skipped entirely and do not change snFireClassCode.
                If InStr(sTempSplit, sMeasurement) Then

                    vArray = Split(sTempSplit, "|")
                    'Initialize values
                    dblMaxFireCode = 0
                    dblMinFireCode = 0
                    cnt = 0
                    ' grab all the numeric values
                    For j = LBound(vArray) To UBound(vArray)
                        If IsNumeric(vArray(j)) Then
                            If cnt = 0 Then
                                dblMinFireCode = vArray(j)
                            End If
                            If cnt = 1 Then
                                dblMaxFireCode = vArray(j)
                            End If
                            'increment counter for handling empty elements
                            cnt = cnt + 1
                        End If
                    Next

                    'when there are 2 numeric values
                    If (cnt = 2) And (dblRoundedArea >= dblMinFireCode) And (dblRoundedArea <= dblMaxFireCode) Then
                        snFireClassCode = i + 1
                        Exit For
                    ElseIf ((cnt = 1)) And (sMeasurement = "acres") And (dblRoundedArea >= dblMinFireCode) Then
                        snFireClassCode = i + 1
                        Exit For
                    ElseIf ((cnt = 1)) And (sMeasurement = "hectares") And (dblRoundedArea > dblMinFireCode) Then
                        snFireClassCode = i + 1
                        Exit For
                    Else
                        ' A non-matching entry resets the code to 1. This is why "1" is returned
                        ' when no entry matches.
                        snFireClassCode = 1
                    End If
                End If
            Next

            pWSDoms = Nothing
            pDom = Nothing
            pCodeDom = Nothing

            ' If no entry mentioned the unit, snFireClassCode keeps its initial 0 and the result
            ' is "0".
            GetFireClassCode = CStr(snFireClassCode)

        Catch ex As Exception
            LogError(ex.ToString)
            ' An empty string is returned on failure, and UpdateFeature stores it as FireClass.
            GetFireClassCode = ""
        End Try

    End Function

End Class
