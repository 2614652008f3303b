' ArcMap tool that stamps the local date and time as a text element on the page layout where the
' user left-clicks. OnCreate keeps the application hook and enables the tool only inside ArcMap.
' Enabled adds the FIMT workspace check and requires the page layout to be the active view.
' OnMouseDown converts the click to page coordinates and passes them to AddDateTime, which builds,
' places and draws the element and logs any error.
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports stdole

Public NotInheritable Class toolAddDateTimeToLayout
    Inherits BaseTool
    ''' <summary>
    ''' Set in OnCreate; while it is Nothing, Enabled fails in its Try and returns False.
    ''' </summary>
    Private m_application As IApplication
    Public Sub New()
        'Verify image
        MyBase.m_caption = "Add Current Date/Time"
        MyBase.m_message = "Adds the current date and time as text to the layout page."
        MyBase.m_toolTip = "Add Current Date/Time"
        MyBase.m_name = "FIMTReportingNET_cmdAddDateTimeToLayout"

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' Loads a cursor embedded under the class name plus ".cur"; if it is missing the error
            ' is only traced and m_cursor stays unset.
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook, no application is kept and m_enabled keeps its base-class default.
        If hook Is Nothing Then Exit Sub

        m_application = CType(hook, IApplication)
        'Disable if it is not ArcMap.
        If g_App Is Nothing Then g_App = m_application 'initialize g_App the first time we run.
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
                    ' Re-runs the workspace check on every query and stores the result in the
                    ' shared g_HasFimtWorkSpace.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    baseEnabled = g_HasFimtWorkSpace
                End If
                '----------------------
                'Enable only if map docment is active
                Dim isEnabled As Boolean = False
                Dim pMXDoc As IMxDocument = CType(m_application.Document, IMxDocument)
                If baseEnabled Then
                    ' Compares object references, so the tool is live only while the layout view,
                    ' not a data view, is active, because the click is read in page units.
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

            ' Button 1 is the left mouse button; other buttons do nothing.
            If Button = 1 Then
                Dim pMxApp As IMxApplication = CType(m_application, IMxApplication)
                Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
                ' Converts pixels to coordinates of the active display, which Enabled limits to
                ' the page layout.
                Dim pPnt As IPoint = pMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

                AddDateTime(pMxApp, pPnt)
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Private Sub AddDateTime(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        '
        ' Add Date/ Time text to page layout
        Try


            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGCS As IGraphicsContainerSelect = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)
            pGCS.UnselectAllElements()

            Dim pTE As ITextElement = New TextElement
            ' Local time as year, month and day digits, a space, then 24-hour hours and minutes,
            ' e.g. 14:05 for five past two in the afternoon.
            pTE.Text = Now.ToString("yyyyMMdd HH:mm")

            Dim pFTS As IFormattedTextSymbol = New TextSymbol
            Dim pFontDisp As IFontDisp
            pFontDisp = pMxDoc.DefaultTextFont
            pFTS.Font = pFontDisp
            pFTS.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pFTS.VerticalAlignment = esriTextVerticalAlignment.esriTVABaseline
            pTE.Symbol = pFTS

            ' A 0.01-unit box whose lower-left corner is the click point; with left and baseline
            ' alignment the text starts there.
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
