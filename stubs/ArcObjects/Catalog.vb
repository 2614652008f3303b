' Stand-in for the host's object library: ESRI.ArcGIS.Catalog (catalog items: files, layer files,
' map documents, their enumerations and filters), written from the add-in's callers. Layer files
' (.lyr) and map documents (.mxd) are the stand-in's plain XML (LayerFileXml, MapDocumentXml).
Imports System.Collections.Generic
Imports System.Linq
Imports System.Xml.Linq
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property Name() As String
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    Public Interface IGxFile
        Property Path() As String
    End Interface

    Public Interface IGxLayer
        ReadOnly Property Layer() As ILayer
    End Interface

    Public Interface IGxObjectFilter
        ReadOnly Property Name() As String
        ReadOnly Property Description() As String
    End Interface

    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean)
    End Interface

    ''' <summary>A catalog item for a file or folder path.</summary>
    Public Class GxFile
        Implements IGxObject, IGxFile

        Public Sub New()
        End Sub

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public Property Path() As String = "" Implements IGxFile.Path

        Public ReadOnly Property FullName() As String Implements IGxObject.FullName
            Get
                Return Path
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGxObject.Name
            Get
                Return System.IO.Path.GetFileName(Path.TrimEnd("\"c, "/"c))
            End Get
        End Property
    End Class

    ''' <summary>A layer file (.lyr) item; Layer reads the file.</summary>
    Public Class GxLayer
        Inherits GxFile
        Implements IGxLayer

        ''' <summary>A new layer read from the file each time (a layer file keeps no data source).</summary>
        Public ReadOnly Property Layer() As ILayer Implements IGxLayer.Layer
            Get
                Return LayerFileXml.Read(Path)
            End Get
        End Property
    End Class

    ''' <summary>A map document (.mxd) item; PageLayout reads the file.</summary>
    Public Class GxMap
        Inherits GxFile
        Implements ESRI.ArcGIS.ArcMapUI.IGxMapPageLayout

        ''' <summary>A new page layout read from the document: its map frames (each with an empty map) and text.</summary>
        Public ReadOnly Property PageLayout() As IPageLayout Implements ESRI.ArcGIS.ArcMapUI.IGxMapPageLayout.PageLayout
            Get
                Return MapDocumentXml.ReadPageLayout(Path)
            End Get
        End Property
    End Class

    ''' <summary>The items a catalog dialog returns.</summary>
    Public Class EnumGxObject
        Implements IEnumGxObject

        Private ReadOnly m_items As New List(Of IGxObject)
        Private m_pos As Integer

        Public Sub Add(ByVal item As IGxObject)
            m_items.Add(item)
        End Sub

        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function

        Public Sub Reset() Implements IEnumGxObject.Reset
            m_pos = 0
        End Sub
    End Class

    ''' <summary>
    ''' Reads a layer file: &lt;Layer type="FeatureLayer" name= visible= selectable= displayAnnotation=&gt;
    ''' holding one renderer (SimpleRenderer with a symbol; UniqueValueRenderer field= with Value
    ''' value= label= elements each holding a symbol; ClassBreaksRenderer field= ascending= with
    ''' Break value= low= label= elements each holding a symbol) and LabelClass class= expression=
    ''' elements each holding a TextSymbol.
    ''' </summary>
    Friend Module LayerFileXml
        Friend Function Read(ByVal path As String) As ILayer
            Dim local As String = StyleXml.LocalPath(path)
            If local Is Nothing Then Throw New System.IO.FileNotFoundException("Layer file not found.", path)
            Dim root As XElement = XDocument.Load(local).Root
            If root.Name.LocalName <> "Layer" OrElse StyleXml.Text(root, "type") <> "FeatureLayer" Then
                Throw New NotSupportedException("Not a feature layer file: " & path)
            End If
            Dim layer As New FeatureLayer
            layer.Name = StyleXml.Text(root, "name")
            layer.Visible = StyleXml.Flag(root, "visible", True)
            layer.Selectable = StyleXml.Flag(root, "selectable", True)
            layer.DisplayAnnotation = StyleXml.Flag(root, "displayAnnotation", False)
            Dim labels As AnnotateLayerPropertiesCollection = Nothing
            For Each e As XElement In root.Elements()
                Select Case e.Name.LocalName
                    Case "SimpleRenderer"
                        Dim r As New SimpleRenderer
                        r.Symbol = CType(StyleXml.ReadObject(e.Elements().First()), ISymbol)
                        layer.Renderer = r
                    Case "UniqueValueRenderer"
                        Dim r As New UniqueValueRenderer
                        r.Field(0) = StyleXml.Text(e, "field")
                        For Each v As XElement In e.Elements("Value")
                            r.AddValue(StyleXml.Text(v, "value"), StyleXml.Text(v, "label"), CType(StyleXml.ReadObject(v.Elements().First()), ISymbol))
                        Next
                        layer.Renderer = r
                    Case "ClassBreaksRenderer"
                        Dim r As New ClassBreaksRenderer
                        r.Field = StyleXml.Text(e, "field")
                        r.SortClassesAscending = StyleXml.Flag(e, "ascending", True)
                        Dim breaks As New List(Of XElement)(e.Elements("Break"))
                        r.BreakCount = breaks.Count
                        For i As Integer = 0 To breaks.Count - 1
                            r.Break(i) = StyleXml.Number(breaks(i), "value", 0)
                            r.LowBreak(i) = StyleXml.Number(breaks(i), "low", If(i = 0, 0, r.Break(Math.Max(i - 1, 0))))
                            r.Label(i) = StyleXml.Text(breaks(i), "label")
                            r.Symbol(i) = CType(StyleXml.ReadObject(breaks(i).Elements().First()), ISymbol)
                        Next
                        layer.Renderer = r
                    Case "LabelClass"
                        If labels Is Nothing Then labels = New AnnotateLayerPropertiesCollection
                        Dim lc As New LabelEngineLayerProperties
                        lc.Class = StyleXml.Text(e, "class", "Default")
                        lc.Expression = StyleXml.Text(e, "expression")
                        Dim symbol As XElement = e.Element("TextSymbol")
                        If symbol IsNot Nothing Then lc.Symbol = CType(StyleXml.ReadObject(symbol), ITextSymbol)
                        labels.Add(lc)
                    Case Else
                        Throw New NotSupportedException("Unknown layer file element: " & e.Name.LocalName)
                End Select
            Next
            ' Without label classes in the file the layer keeps the one a new layer has.
            If labels IsNot Nothing Then layer.AnnotationProperties = labels
            Return layer
        End Function
    End Module

    ''' <summary>
    ''' Reads a map document: &lt;MapDocument&gt;&lt;PageLayout&gt; holding MapFrame map= xmin= ymin= xmax= ymax=
    ''' elements (page inches), each with its map's layers top first (GroupLayer name= holding layers,
    ''' FeatureLayer name= workspace= class= on a geodatabase's feature class), and TextElement
    ''' text= x= y= elements with an optional TextSymbol.
    ''' </summary>
    Friend Module MapDocumentXml
        Friend Function ReadPageLayout(ByVal path As String) As IPageLayout
            Dim local As String = StyleXml.LocalPath(path)
            If local Is Nothing Then Throw New System.IO.FileNotFoundException("Map document not found.", path)
            Dim page As XElement = XDocument.Load(local).Root.Element("PageLayout")
            If page Is Nothing Then Throw New NotSupportedException("No page layout in " & path)
            Dim layout As New PageLayoutClass
            Dim container As IGraphicsContainer = layout
            For Each e As XElement In page.Elements()
                Select Case e.Name.LocalName
                    Case "MapFrame"
                        Dim frame As New MapFrame
                        Dim map As New MapClass
                        map.Name = StyleXml.Text(e, "map", map.Name)
                        For Each l As XElement In e.Elements().Reverse()
                            map.AddLayer(ReadLayer(l))
                        Next
                        frame.Map = map
                        Dim box As IEnvelope = New Envelope
                        box.PutCoords(StyleXml.Number(e, "xmin", 0), StyleXml.Number(e, "ymin", 0), StyleXml.Number(e, "xmax", 0), StyleXml.Number(e, "ymax", 0))
                        frame.Geometry = box
                        container.AddElement(frame, 0)
                    Case "TextElement"
                        Dim text As New TextElement
                        text.Text = StyleXml.Text(e, "text")
                        Dim symbol As XElement = e.Element("TextSymbol")
                        If symbol IsNot Nothing Then text.Symbol = CType(StyleXml.ReadObject(symbol), ITextSymbol)
                        Dim anchor As IPoint = New Point
                        anchor.PutCoords(StyleXml.Number(e, "x", 0), StyleXml.Number(e, "y", 0))
                        text.Geometry = anchor
                        container.AddElement(text, 0)
                    Case Else
                        Throw New NotSupportedException("Unknown page layout element: " & e.Name.LocalName)
                End Select
            Next
            Return layout
        End Function

        Private Function ReadLayer(ByVal e As XElement) As ILayer
            Select Case e.Name.LocalName
                Case "GroupLayer"
                    Dim group As New GroupLayer
                    group.Name = StyleXml.Text(e, "name")
                    For Each l As XElement In e.Elements()
                        group.Add(ReadLayer(l))
                    Next
                    Return group
                Case "FeatureLayer"
                    Dim path As String = StyleXml.Text(e, "workspace")
                    Dim factory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory
                    If path.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) Then
                        factory = New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactory
                    Else
                        factory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory
                    End If
                    Dim ws As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = CType(factory.OpenFromFile(path, 0), ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)
                    Dim layer As New FeatureLayer
                    layer.Name = StyleXml.Text(e, "name")
                    layer.FeatureClass = ws.OpenFeatureClass(StyleXml.Text(e, "class"))
                    Return layer
                Case Else
                    Throw New NotSupportedException("Unknown map layer element: " & e.Name.LocalName)
            End Select
        End Function
    End Module

End Namespace
