Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' The editing tools run from the host's toolbar inside an edit session on a new incident (UTM
''' zone 13N): copies, joins, splits, sector merges, measures and the perimeter sync.
''' </summary>
Public Class EditingToolsTests

    ' ---------------------------------------------------------------- measures and perimeter sync

    <Fact>
    Public Sub MeasuresAreFilledWhenFeaturesAreCreatedAndChanged()
        Using guard = Editing()
            Dim perim = Add("FirePerimeter", Square(500000, 4427000, 1000))
            ' 1000 m x 1000 m in UTM is 1000.8 m2 x 1000 on the ground: 100.08 ha, 247.36 acres
            ' (4046 m2 an acre), fire class D (100 to 300 acres).
            Assert.Equal(247.36, CDbl(Value(perim, "AutoAcres")), 2)
            Assert.Equal(100.08, CDbl(Value(perim, "AutoHectares")), 2)
            Assert.Equal(4, CInt(Value(perim, "FireClass")))
            Dim pt = Add("FirePoint", XY(500000, 4427757.22))
            Assert.Equal(40.0, CDbl(Value(pt, "AutoLatitude")), 6)
            Assert.Equal(-105.0, CDbl(Value(pt, "AutoLongitude")), 6)
            Dim fl = Add("FireLine", Path(XY(500000, 4427000), XY(500000, 4428000)))
            Assert.Equal(1000.4, CDbl(Value(fl, "AutoMeters")), 2)
            Change(fl, Path(XY(500000, 4427000), XY(500000, 4427500)))
            Assert.Equal(500.2, CDbl(Value(fl, "AutoMeters")), 2)
        End Using
    End Sub

    ' ---------------------------------------------------------------- helpers

    ''' <summary>
    ''' A new incident with an edit session started by Edit Incident; disposing the session stops
    ''' editing and fails the test when a message box opened that no answer awaited.
    ''' </summary>
    Private Shared Function Editing() As Session
        StopEditing()
        NewIncident()
        Click("cmdEditIncident")
        Assert.Equal(ESRI.ArcGIS.Editor.esriEditState.esriStateEditing, App.Editor.EditState)
        ' One map unit a pixel over the incident's area, for the tools' clicks.
        Dim t = CType(App.Display.DisplayTransformation, ESRI.ArcGIS.Display.DisplayTransformation)
        t.BoundsXMin = 499600 : t.BoundsXMax = 499600 + t.DeviceWidth
        t.BoundsYMin = 4426700 : t.BoundsYMax = 4426700 + t.DeviceHeight
        Return New Session()
    End Function

    Private NotInheritable Class Session
        Implements IDisposable
        Public ReadOnly Guard As New Dialogs()
        Public Sub Dispose() Implements IDisposable.Dispose
            Application.DoEvents()
            Guard.Dispose()
            StopEditing()
            Assert.Empty(Guard.Unexpected)
        End Sub
    End Class

    Private Shared Sub StopEditing()
        App.Editor.StopEditing(True)
        App.CurrentTool = Nothing
    End Sub

    ''' <summary>The incident's layer of this key.</summary>
    Private Shared Function Layer(ByVal key As String) As IFeatureLayer
        Return Fimt.modCom_Mx.GetFIMTLayerInfo(App, key).CurrentLayer
    End Function

    ''' <summary>Stores a new feature of the incident layer in an edit operation.</summary>
    Private Shared Function Add(ByVal key As String, ByVal shape As IGeometry, ParamArray values() As Object) As IFeature
        Dim fc = Layer(key).FeatureClass
        shape.SpatialReference = CType(fc, IGeoDataset).SpatialReference
        App.Editor.StartOperation()
        Dim f = fc.CreateFeature()
        f.Shape = shape
        For i = 0 To values.Length - 1 Step 2
            f.Value(f.Fields.FindField(CStr(values(i)))) = values(i + 1)
        Next
        f.Store()
        App.Editor.StopOperation("Add")
        Return f
    End Function

    ''' <summary>Gives the feature a new shape and stores it in an edit operation.</summary>
    Private Shared Sub Change(ByVal f As IFeature, ByVal shape As IGeometry)
        shape.SpatialReference = f.Shape.SpatialReference
        App.Editor.StartOperation()
        f.Shape = shape
        f.Store()
        App.Editor.StopOperation("Change")
    End Sub

    Private Shared Function Value(ByVal f As IFeature, ByVal field As String) As Object
        Return f.Value(f.Fields.FindField(field))
    End Function

    ''' <summary>The features of the incident layer, in OID order.</summary>
    Private Shared Function Features(ByVal key As String) As List(Of IFeature)
        Dim result As New List(Of IFeature)
        Dim cursor = Layer(key).FeatureClass.Search(Nothing, False)
        Dim f = cursor.NextFeature()
        While f IsNot Nothing
            result.Add(f)
            f = cursor.NextFeature()
        End While
        Return result
    End Function

    ''' <summary>Selects the features as the host's Select Features tool does.</summary>
    Private Shared Sub SelectFeatures(ByVal layer As IFeatureLayer, ParamArray features() As IFeature)
        Dim map = App.MxDocument.FocusMap
        For Each fl In ArcMap.MapView.FeatureLayers(map)
            CType(fl, IFeatureSelection).Clear()
        Next
        Dim sel = CType(layer, IFeatureSelection)
        For Each f In features
            sel.Add(f)
        Next
        sel.SelectionChanged()
        CType(map, ISelectionEvents).SelectionChanged()
        App.Editor.SelectionChanged()
    End Sub

    Private Shared Function XY(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New PointClass()
        p.PutCoords(x, y)
        Return p
    End Function

    ''' <summary>A polyline through the points.</summary>
    Private Shared Function Path(ParamArray points() As IPoint) As IPolyline
        Return CType(Segments(New PolylineClass(), points), IPolyline)
    End Function

    ''' <summary>A square, clockwise from its lower left corner.</summary>
    Private Shared Function Square(ByVal x As Double, ByVal y As Double, ByVal side As Double) As IPolygon
        Return CType(Segments(New PolygonClass(), {XY(x, y), XY(x, y + side), XY(x + side, y + side), XY(x + side, y), XY(x, y)}), IPolygon)
    End Function

    Private Shared Function Segments(ByVal g As ISegmentCollection, ByVal points() As IPoint) As ISegmentCollection
        For i = 1 To points.Length - 1
            Dim l As ILine = New LineClass()
            l.PutCoords(points(i - 1), points(i))
            g.AddSegment(l)
        Next
        Return g
    End Function

    ''' <summary>Clicks at a map point with the current tool, as the map view passes it a click.</summary>
    Private Shared Sub ClickMap(ByVal p As IPoint)
        Dim x, y As Integer
        CType(App.Display.DisplayTransformation, ESRI.ArcGIS.Display.DisplayTransformation).FromMapPoint(p, x, y)
        Dim tool = CType(App.CurrentTool, ArcMap.CommandItem).Tool
        tool.OnMouseDown(1, 0, x, y)
        tool.OnMouseUp(1, 0, x, y)
    End Sub

End Class
