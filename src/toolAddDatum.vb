' ArcMap tool that writes the datum name of the focus map's spatial reference as a text element on
' the page layout at the left-click point. OnCreate stores the application hook and enables the
' tool only in ArcMap. Enabled adds the FIMT workspace check and requires the page layout to be
' active. OnMouseDown converts the click to page coordinates and passes them to AddProjParam,
' which picks the datum name, then builds, places and draws the element and logs any error.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports stdole

Public NotInheritable Class toolAddDatum
    Inherits BaseTool
    ''' <summary>
    ''' Set once in OnCreate; if the hook was Nothing it stays Nothing and Enabled returns False
    ''' through its Catch.
    ''' </summary>
    Private m_application As IApplication


    Public Sub New()
        'Verify image
        MyBase.m_caption = "Add Datum"
        MyBase.m_message = "Adds the incident datum as text to the layout page."
        MyBase.m_toolTip = "Add Datum"
        MyBase.m_name = "FIMTReportingNET_cmdAddDatum"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' A missing embedded cursor is only traced, so the tool still loads.
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub

        m_application = CType(hook, IApplication)
        'Disable if it is not ArcMap.
        If g_App Is Nothing Then g_App = m_application 'initialize g_App the first time a GIT_ tool runs
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                '----------------------
                'Query to see if the FIMT work space is loaded
                Dim baseEnabled As Boolean = MyBase.Enabled
                If baseEnabled Then
                    ' Re-queried on every Enabled call and cached in the shared
                    ' g_HasFimtWorkSpace.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    baseEnabled = g_HasFimtWorkSpace
                End If
                '----------------------
                'Enable only if map docment is active
                Dim isEnabled As Boolean = False
                Dim pMXDoc As IMxDocument = CType(m_application.Document, IMxDocument)
                If baseEnabled Then
                    ' A reference comparison: enabled only while the layout itself is the active
                    ' view, so clicks arrive in page units.
                    If pMXDoc.ActiveView IsNot pMXDoc.PageLayout Then
                        isEnabled = False
                    Else
                        isEnabled = True
                    End If
                End If
                Return isEnabled
            Catch
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()

    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' Left button only.
            If Button = 1 Then
                Dim pMxApp As IMxApplication = CType(m_application, IMxApplication)
                Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
                ' Pixel position to page coordinates of the active layout display.
                Dim pPnt As IPoint = pMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

                AddProjParam(pMxApp, pPnt)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try


    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub
 
    Private Sub AddProjParam(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        ' Add proj Param text with Esri Projection name to page layout
        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGCS As IGraphicsContainerSelect = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)
            pGCS.UnselectAllElements()

            ' The datum is taken from the data frame that has focus, not from any other map on the
            ' page.
            Dim pMap As IMap = pAV.FocusMap
            Dim pSR As ISpatialReference = pMap.SpatialReference

            Dim pGCS1 As IGeographicCoordinateSystem2
            Dim pPCS As IProjectedCoordinateSystem4
            Dim projectionString As String = ""

            'If it's a geographic coord sys
            If TypeOf pSR Is IGeographicCoordinateSystem Then
                ' For a geographic system the datum is read from it directly.
                pGCS1 = CType(pSR, IGeographicCoordinateSystem2)
                projectionString += pGCS1.Datum.Name
            End If

            If TypeOf pSR Is IProjectedCoordinateSystem Then
                ' For a projected system the datum comes from the geographic system it is built
                ' on, so a UTM zone on NAD83 gives the NAD83 datum's name.
                pPCS = CType(pSR, IProjectedCoordinateSystem4)
                projectionString += pPCS.GeographicCoordinateSystem.Datum.Name
            End If

            If TypeOf pSR Is IUnknownCoordinateSystem Then
                Dim pUnknown As ESRI.ArcGIS.Geometry.IUnknownCoordinateSystem = CType(pSR, IUnknownCoordinateSystem)
                ' An unknown coordinate system has no datum, so the fixed word Unknown is written
                ' instead.
                projectionString += "Unknown"
            End If

            Dim pTE As ITextElement = New TextElement
            ' Each matching branch appends to projectionString; with no spatial reference, or one
            ' of none of the three types, the element's text is empty.
            pTE.Text = projectionString

            Dim pFTS As IFormattedTextSymbol = New TextSymbol
            Dim pFontDisp As IFontDisp
            pFontDisp = pMxDoc.DefaultTextFont
            pFTS.Font = pFontDisp
            pFTS.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pFTS.VerticalAlignment = esriTextVerticalAlignment.esriTVABaseline
            pTE.Symbol = pFTS

            ' A 0.01-unit box anchored at the click; left and baseline alignment start the text at
            ' that point.
            Dim pEnv As IEnvelope = New Envelope
            pEnv.XMin = pPnt.X
            pEnv.YMin = pPnt.Y
            pEnv.Width = 0.01
            pEnv.Height = 0.01

            Dim pEle As IElement = pTE
            pEle.Geometry = pEnv

            Dim pGfxContainer As IGraphicsContainer = CType(pMxDoc.PageLayout, IGraphicsContainer)
            ' Added at z-order 0, then only the graphics phase is redrawn and the view is told its
            ' contents changed.
            pGfxContainer.AddElement(pEle, 0)

            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
            pAV.ContentsChanged()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

End Class
