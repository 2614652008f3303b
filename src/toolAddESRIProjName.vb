' ArcMap tool that writes the focus map's spatial reference name as a text element on the page
' layout at the left-click point. OnCreate stores the application hook and enables the tool only
' in ArcMap. Enabled adds the FIMT workspace check and requires the page layout to be active.
' OnMouseDown converts the click to page coordinates and passes them to AddProjName, which builds,
' places and draws the element and logs any error.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports stdole
Public NotInheritable Class toolAddESRIProjName
    Inherits BaseTool
    ''' <summary>
    ''' Set in OnCreate; Nothing until then, so Enabled returns False through its Catch.
    ''' </summary>
    Private m_application As IApplication


    Public Sub New()
        'Verify image
        MyBase.m_caption = "Add Projection Name"
        MyBase.m_message = "Adds the incident projection as text to the layout page, uses the ESRI projection name."
        MyBase.m_toolTip = "Add Projection Name"
        MyBase.m_name = "FIMTReportingNET_cmdAddESRIProjName"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' A missing embedded cursor is only traced and does not stop construction.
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
                    ' Reference comparison: enabled only while the page layout is the active view.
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

                AddProjName(pMxApp, pPnt)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Private Sub AddProjName(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        ' Add Text Symbol with Esri Projection name to page layout
        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGCS As IGraphicsContainerSelect = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)
            pGCS.UnselectAllElements()

            Dim pMap As IMap = pAV.FocusMap
            ' If the focus map has no spatial reference, reading Name below throws, the Catch logs
            ' it and no element is added.
            Dim pSR As ISpatialReference = pMap.SpatialReference

            'text element
            Dim pTE As ITextElement = New TextElement
            ' The reference's own name is used as is, whether the system is geographic, projected
            ' or unknown.
            pTE.Text = pSR.Name

            Dim pFTS As IFormattedTextSymbol = New TextSymbol
            Dim pFontDisp As IFontDisp
            pFontDisp = pMxDoc.DefaultTextFont
            pFTS.Font = pFontDisp
            pFTS.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pFTS.VerticalAlignment = esriTextVerticalAlignment.esriTVABaseline
            pTE.Symbol = pFTS

            ' A 0.01-unit box anchored at the click; left and baseline alignment start the text
            ' there.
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
