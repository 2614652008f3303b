' Stand-in for the host's object library: ESRI.ArcGIS.Display (symbols, colours and colour ramps,
' the style gallery, the screen display and its transformation, new line/polygon feedbacks,
' symbol collections), as the add-in calls it. Drawing itself is not rebuilt.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Display

    Public Enum esriSimpleLineStyle
        esriSLSSolid = 0
        esriSLSDash = 1
        esriSLSDot = 2
    End Enum

    ' ---- symbols ----

    Public Interface ISymbol
    End Interface

    Public Interface ITextSymbol
        Inherits ISymbol
        Property Font() As stdole.IFontDisp
        Property Size() As Double
        Property Color() As IColor
        Property Angle() As Double
        Property RightToLeft() As Boolean
        Property HorizontalAlignment() As ESRI.ArcGIS.Carto.esriTextHorizontalAlignment
        Property VerticalAlignment() As ESRI.ArcGIS.Carto.esriTextVerticalAlignment
    End Interface

    Public Interface ISimpleTextSymbol
        Inherits ITextSymbol
    End Interface

    Public Interface IFormattedTextSymbol
        Inherits ITextSymbol
    End Interface

    Public Interface ILineSymbol
        Inherits ISymbol
        Property Color() As IColor
        Property Width() As Double
    End Interface

    Public Interface ISimpleLineSymbol
        Inherits ILineSymbol
        Property Style() As esriSimpleLineStyle
    End Interface

    Public Interface IFillSymbol
        Inherits ISymbol
        Property Color() As IColor
    End Interface

    Public Interface ISimpleFillSymbol
        Inherits IFillSymbol
    End Interface

    Public Interface IMarkerSymbol
        Inherits ISymbol
        Property Size() As Double
        Property Color() As IColor
    End Interface

    Public Interface ILineProperties
        ReadOnly Property Template() As ITemplate
    End Interface

    Public Interface ITemplate
        Property Interval() As Double
    End Interface

    Public Class TextSymbol
        Implements ISimpleTextSymbol, IFormattedTextSymbol

        Public Property Font As stdole.IFontDisp Implements ITextSymbol.Font
        Public Property Size As Double = 8 Implements ITextSymbol.Size
        Public Property Color As IColor = New RgbColor Implements ITextSymbol.Color
        Public Property Angle As Double Implements ITextSymbol.Angle
        Public Property RightToLeft As Boolean Implements ITextSymbol.RightToLeft
        Public Property HorizontalAlignment As ESRI.ArcGIS.Carto.esriTextHorizontalAlignment = ESRI.ArcGIS.Carto.esriTextHorizontalAlignment.esriTHACenter Implements ITextSymbol.HorizontalAlignment
        Public Property VerticalAlignment As ESRI.ArcGIS.Carto.esriTextVerticalAlignment = ESRI.ArcGIS.Carto.esriTextVerticalAlignment.esriTVACenter Implements ITextSymbol.VerticalAlignment
    End Class

    Public Class SimpleLineSymbol
        Implements ISimpleLineSymbol

        Public Property Color As IColor = New RgbColor Implements ILineSymbol.Color
        Public Property Width As Double = 1 Implements ILineSymbol.Width
        Public Property Style As esriSimpleLineStyle = esriSimpleLineStyle.esriSLSSolid Implements ISimpleLineSymbol.Style
    End Class

    Public Class SimpleFillSymbol
        Implements ISimpleFillSymbol, ESRI.ArcGIS.Carto.IMapLevel

        Public Property Color As IColor = New RgbColor Implements IFillSymbol.Color
        Public Property MapLevel As Integer Implements ESRI.ArcGIS.Carto.IMapLevel.MapLevel
    End Class

    ' ---- colours and colour ramps ----

    Public Interface IColor
    End Interface

    Public Interface IRgbColor
        Inherits IColor
        Property Red() As Integer
        Property Green() As Integer
        Property Blue() As Integer
    End Interface

    Public Interface IEnumColors
        Function [Next]() As IColor
        Sub Reset()
    End Interface

    Public Interface IColorRamp
        Property Size() As Integer
        Sub CreateRamp(ByRef ok As Boolean)
        ReadOnly Property Colors() As IEnumColors
    End Interface

    Public Interface IMultiPartColorRamp
        Inherits IColorRamp
    End Interface

    Public Class RgbColor
        Implements IRgbColor

        Private mRed, mGreen, mBlue As Integer

        Public Property Red() As Integer Implements IRgbColor.Red
            Get
                Return mRed
            End Get
            Set(ByVal value As Integer)
                mRed = value
            End Set
        End Property

        Public Property Green() As Integer Implements IRgbColor.Green
            Get
                Return mGreen
            End Get
            Set(ByVal value As Integer)
                mGreen = value
            End Set
        End Property

        Public Property Blue() As Integer Implements IRgbColor.Blue
            Get
                Return mBlue
            End Get
            Set(ByVal value As Integer)
                mBlue = value
            End Set
        End Property
    End Class

    Public Class EnumColors
        Implements IEnumColors

        Private ReadOnly mColors As List(Of IColor)
        Private mIndex As Integer

        Public Sub New(ByVal colors As IEnumerable(Of IColor))
            mColors = New List(Of IColor)(colors)
        End Sub

        Public Function [Next]() As IColor Implements IEnumColors.Next
            If mIndex >= mColors.Count Then Return Nothing
            mIndex += 1
            Return mColors(mIndex - 1)
        End Function

        Public Sub Reset() Implements IEnumColors.Reset
            mIndex = 0
        End Sub
    End Class

    ''' <summary>A ramp through its key colours (Stops, filled by the style reader), cut into Size colours.</summary>
    Public Class MultiPartColorRamp
        Implements IMultiPartColorRamp

        Friend ReadOnly Stops As New List(Of IRgbColor)
        Private mColors As New List(Of IColor)

        Public Property Size As Integer Implements IColorRamp.Size

        Public Sub CreateRamp(ByRef ok As Boolean) Implements IColorRamp.CreateRamp
            mColors = New List(Of IColor)
            ok = Stops.Count > 0 AndAlso Size > 0
            If Not ok Then Exit Sub
            For i As Integer = 0 To Size - 1
                ' Position along the stops, 0 at the first stop and Stops.Count - 1 at the last.
                Dim t As Double = If(Size = 1, 0.0, i * (Stops.Count - 1) / CDbl(Size - 1))
                Dim k As Integer = Math.Min(CInt(Math.Floor(t)), Stops.Count - 1)
                Dim a As IRgbColor = Stops(k)
                Dim b As IRgbColor = Stops(Math.Min(k + 1, Stops.Count - 1))
                Dim f As Double = t - k
                Dim c As New RgbColor
                c.Red = CInt(Math.Round(a.Red + (b.Red - a.Red) * f))
                c.Green = CInt(Math.Round(a.Green + (b.Green - a.Green) * f))
                c.Blue = CInt(Math.Round(a.Blue + (b.Blue - a.Blue) * f))
                mColors.Add(c)
            Next
        End Sub

        Public ReadOnly Property Colors() As IEnumColors Implements IColorRamp.Colors
            Get
                Return New EnumColors(mColors)
            End Get
        End Property
    End Class

    ' ---- style gallery ----

    Public Interface IStyleGalleryItem
        Property Name() As String
        Property Item() As Object
    End Interface

    Public Interface IEnumStyleGalleryItem
        Function [Next]() As IStyleGalleryItem
        Sub Reset()
    End Interface

    Public Interface IStyleGallery
        ReadOnly Property Items(ByVal ClassName As String, ByVal StyleSet As Object, ByVal Category As String) As IEnumStyleGalleryItem
    End Interface

    Public Interface IStyleGalleryStorage
        Sub AddFile(ByVal Path As String)
        ReadOnly Property File(ByVal Index As Integer) As String
        ReadOnly Property FileCount() As Integer
    End Interface

    Public Class StyleGalleryItem
        Implements IStyleGalleryItem

        Public Property Name As String = "" Implements IStyleGalleryItem.Name
        Public Property Item As Object Implements IStyleGalleryItem.Item
    End Class

    Public Class EnumStyleGalleryItem
        Implements IEnumStyleGalleryItem

        Private ReadOnly mItems As List(Of IStyleGalleryItem)
        Private mIndex As Integer

        Public Sub New(ByVal items As IEnumerable(Of IStyleGalleryItem))
            mItems = New List(Of IStyleGalleryItem)(items)
        End Sub

        Public Function [Next]() As IStyleGalleryItem Implements IEnumStyleGalleryItem.Next
            If mIndex >= mItems.Count Then Return Nothing
            mIndex += 1
            Return mItems(mIndex - 1)
        End Function

        Public Sub Reset() Implements IEnumStyleGalleryItem.Reset
            mIndex = 0
        End Sub
    End Class

    ''' <summary>The style gallery: the style files it knows, and the items read from a plain style file.</summary>
    <System.Runtime.InteropServices.ProgId("esriFramework.StyleGallery")>
    Public Class StyleGalleryClass
        Implements IStyleGallery, IStyleGalleryStorage

        Private ReadOnly mFiles As New List(Of String)

        Public ReadOnly Property Items(ByVal ClassName As String, ByVal StyleSet As Object, ByVal Category As String) As IEnumStyleGalleryItem Implements IStyleGallery.Items
            Get
                Throw New NotImplementedException("StyleGallery.Items")
            End Get
        End Property

        Public Sub AddFile(ByVal Path As String) Implements IStyleGalleryStorage.AddFile
            mFiles.Add(Path)
        End Sub

        Public ReadOnly Property File(ByVal Index As Integer) As String Implements IStyleGalleryStorage.File
            Get
                Return mFiles(Index)
            End Get
        End Property

        Public ReadOnly Property FileCount() As Integer Implements IStyleGalleryStorage.FileCount
            Get
                Return mFiles.Count
            End Get
        End Property
    End Class

    ' ---- display ----

    Public Interface IDisplayTransformation
        Property SpatialReference() As ISpatialReference
        Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint
    End Interface

    Public Interface IDisplay
        ReadOnly Property DisplayTransformation() As IDisplayTransformation
    End Interface

    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface

    Public Class DisplayTransformation
        Implements IDisplayTransformation

        Public Property SpatialReference As ISpatialReference Implements IDisplayTransformation.SpatialReference

        ' The host's view sets the pixel size of the view and the map (or page) area it shows.
        Public Property DeviceWidth As Integer = 800
        Public Property DeviceHeight As Integer = 600
        Public Property BoundsXMin As Double = 0
        Public Property BoundsYMin As Double = 0
        Public Property BoundsXMax As Double = 800
        Public Property BoundsYMax As Double = 600

        ' Map units per pixel: the visible bounds fit the view, centred, with the same scale both ways.
        Public ReadOnly Property Resolution As Double
            Get
                Dim w As Double = Math.Max(BoundsXMax - BoundsXMin, 0.000001)
                Dim h As Double = Math.Max(BoundsYMax - BoundsYMin, 0.000001)
                Return Math.Max(w / Math.Max(DeviceWidth, 1), h / Math.Max(DeviceHeight, 1))
            End Get
        End Property

        Public Function ToMapPoint(ByVal X As Integer, ByVal Y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim r As Double = Resolution
            Dim cx As Double = (BoundsXMin + BoundsXMax) / 2
            Dim cy As Double = (BoundsYMin + BoundsYMax) / 2
            Dim p As New PointClass
            p.PutCoords(cx + (X - DeviceWidth / 2.0) * r, cy - (Y - DeviceHeight / 2.0) * r)
            p.SpatialReference = SpatialReference
            Return p
        End Function

        Public Sub FromMapPoint(ByVal Point As IPoint, ByRef X As Integer, ByRef Y As Integer)
            Dim r As Double = Resolution
            Dim cx As Double = (BoundsXMin + BoundsXMax) / 2
            Dim cy As Double = (BoundsYMin + BoundsYMax) / 2
            X = CInt(Math.Round(DeviceWidth / 2.0 + (Point.X - cx) / r))
            Y = CInt(Math.Round(DeviceHeight / 2.0 - (Point.Y - cy) / r))
        End Sub
    End Class

    Public Class ScreenDisplay
        Implements IScreenDisplay

        Private ReadOnly mTransformation As New DisplayTransformation

        Public ReadOnly Property DisplayTransformation() As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return mTransformation
            End Get
        End Property
    End Class

    ' ---- feedbacks ----

    Public Interface IDisplayFeedback
        Property Display() As IScreenDisplay
        Property Symbol() As ISymbol
        Sub MoveTo(ByVal Point As IPoint)
        Sub Refresh(ByVal hDC As Integer)
    End Interface

    Public Interface INewLineFeedback
        Inherits IDisplayFeedback
        Sub Start(ByVal Point As IPoint)
        Function [Stop]() As IPolyline
    End Interface

    Public Interface INewPolygonFeedback
        Inherits IDisplayFeedback
        Sub Start(ByVal Point As IPoint)
        Sub AddPoint(ByVal Point As IPoint)
        Function [Stop]() As IPolygon
    End Interface

    ''' <summary>Shared part of the feedbacks: the display, the symbol, the vertices so far and the moving end.</summary>
    Public MustInherit Class DisplayFeedbackBase
        Implements IDisplayFeedback

        Protected ReadOnly Vertices As New List(Of IPoint)
        Protected CurrentPoint As IPoint

        Public Property Display As IScreenDisplay Implements IDisplayFeedback.Display
        Public Property Symbol As ISymbol = New SimpleLineSymbol Implements IDisplayFeedback.Symbol

        Public Sub MoveTo(ByVal Point As IPoint) Implements IDisplayFeedback.MoveTo
            CurrentPoint = Point
        End Sub

        Public Sub Refresh(ByVal hDC As Integer) Implements IDisplayFeedback.Refresh
            ' Drawing is not rebuilt: the feedback keeps its vertices, nothing is painted.
        End Sub

        Protected Sub BeginAt(ByVal Point As IPoint)
            Vertices.Clear()
            Vertices.Add(Point)
            CurrentPoint = Point
        End Sub
    End Class

    Public Class NewLineFeedbackClass
        Inherits DisplayFeedbackBase
        Implements INewLineFeedback

        Public Sub Start(ByVal Point As IPoint) Implements INewLineFeedback.Start
            BeginAt(Point)
        End Sub

        Public Function [Stop]() As IPolyline Implements INewLineFeedback.Stop
            Throw New NotImplementedException("NewLineFeedback.Stop")
        End Function
    End Class

    Public Class NewPolygonFeedback
        Inherits DisplayFeedbackBase
        Implements INewPolygonFeedback

        Public Sub Start(ByVal Point As IPoint) Implements INewPolygonFeedback.Start
            BeginAt(Point)
        End Sub

        Public Sub AddPoint(ByVal Point As IPoint) Implements INewPolygonFeedback.AddPoint
            Vertices.Add(Point)
            CurrentPoint = Point
        End Sub

        Public Function [Stop]() As IPolygon Implements INewPolygonFeedback.Stop
            Throw New NotImplementedException("NewPolygonFeedback.Stop")
        End Function
    End Class

    ' ---- symbol collections ----

    Public Interface ISymbolIdentifier2
        ReadOnly Property ID() As Integer
    End Interface

    Public Interface ISymbolCollection
    End Interface

    Public Interface ISymbolCollection2
        ReadOnly Property Count() As Integer
        ReadOnly Property Symbol(ByVal ID As Integer) As ISymbol
        Sub AddSymbol(ByVal Symbol As ISymbol, ByVal Name As String, ByRef ID As ISymbolIdentifier2)
    End Interface

    Public Class SymbolIdentifier
        Implements ISymbolIdentifier2

        Private ReadOnly mID As Integer
        Friend ReadOnly Symbol As ISymbol
        Friend ReadOnly Name As String

        Friend Sub New(ByVal id As Integer, ByVal symbol As ISymbol, ByVal name As String)
            mID = id
            Me.Symbol = symbol
            Me.Name = name
        End Sub

        Public ReadOnly Property ID() As Integer Implements ISymbolIdentifier2.ID
            Get
                Return mID
            End Get
        End Property
    End Class

    ''' <summary>Symbols kept by ID; IDs are given out from 0 in the order symbols are added.</summary>
    Public Class SymbolCollection
        Implements ISymbolCollection, ISymbolCollection2

        Private ReadOnly mItems As New List(Of SymbolIdentifier)

        Public ReadOnly Property Count() As Integer Implements ISymbolCollection2.Count
            Get
                Return mItems.Count
            End Get
        End Property

        Public ReadOnly Property Symbol(ByVal ID As Integer) As ISymbol Implements ISymbolCollection2.Symbol
            Get
                For Each item As SymbolIdentifier In mItems
                    If item.ID = ID Then Return item.Symbol
                Next
                Throw New ArgumentException("No symbol with ID " & ID & " in the collection.")
            End Get
        End Property

        Public Sub AddSymbol(ByVal Symbol As ISymbol, ByVal Name As String, ByRef ID As ISymbolIdentifier2) Implements ISymbolCollection2.AddSymbol
            Dim nextId As Integer = 0
            For Each item As SymbolIdentifier In mItems
                nextId = Math.Max(nextId, item.ID + 1)
            Next
            Dim added As New SymbolIdentifier(nextId, Symbol, Name)
            mItems.Add(added)
            ID = added
        End Sub
    End Class

End Namespace
