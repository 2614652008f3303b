' Provides an ArcMap tool that places the incident contact from the incident info as text on the
' layout page where the user left-clicks. The tool is enabled only when hooked to ArcMap, a FIMT
' workspace exists and the page layout is the active view. OnMouseDown converts the click from
' screen to page coordinates and passes it to AddTitle. AddTitle builds a left-aligned,
' baseline-aligned text element in the document's default font, adds it to the page layout and
' redraws the graphics.
Option Compare Text
Option Strict Off
Option Explicit On 

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports System.Math
Imports ESRI.ArcGIS.esriSystem

Public NotInheritable Class toolAddUserToLayout
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    Private m_application As IApplication


    Public Sub New()
        MyBase.New()
        MyBase.m_caption = "Add User to Layout"
        MyBase.m_message = "Adds the current user name as text to the Layout page."
        MyBase.m_toolTip = "Add User to Layout"
        MyBase.m_name = "FIMTReportingNET_cmdAddUserToLayout"

        Try
            Dim sBitmapResourceName As String = Me.GetType().Name + ".bmp"

            ' The cursor is loaded from an embedded resource named after the type plus ".cur". A
            ' failure is only traced, and the tool keeps the default cursor.
            MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
       
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            'Disable if it is not ArcMap
            m_application = hook
            ' The first tool created with a hook fills the shared g_App for the rest of the
            ' program.
            If g_App Is Nothing Then g_App = m_application

            ' Only an ArcMap application enables the tool; the Enabled property below also starts
            ' from this flag.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bEnable As Boolean = MyBase.Enabled
                If bEnable = True Then
                    ' The workspace check runs every time Enabled is polled, and its result is
                    ' also saved in the shared g_HasFimtWorkSpace.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnable = g_HasFimtWorkSpace
                End If
                Dim bIsLayoutView As Boolean = False
                Dim pMxDoc As IMxDocument = m_application.Document
                'Check to have proper workspace
                If bEnable Then
                    'check if it is layout view
                    If pMxDoc.ActiveView Is pMxDoc.PageLayout Then
                        bIsLayoutView = True
                    Else
                        bIsLayoutView = False
                    End If
                End If
                Return bIsLayoutView
            Catch ex As Exception
                ' Any failure while checking, such as no document being open, simply disables the
                ' tool.
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' Only the left button (1) places text; other buttons are ignored.
            If Button = 1 Then
                Dim pMXApp As IMxApplication = m_application
                Dim pMxDoc As IMxDocument = m_application.Document

                ' In layout view the application's display maps pixel positions to page units, so
                ' the point is in page coordinates.
                Dim ptDownPageCoord As IPoint = pMXApp.Display.DisplayTransformation.ToMapPoint(X, Y)
                AddTitle(pMXApp, ptDownPageCoord)
            End If
        Catch ex As Exception
            Call LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

    Private Sub AddTitle(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        Try
            Dim pMxDoc As IMxDocument
            Dim pElement As IElement
            Dim pEnv As IEnvelope
            Dim pFont As stdole.IFontDisp
            Dim pTextElement As ITextElement
            Dim pTextSymbol As IFormattedTextSymbol
            Dim pGraphicsContainer As IGraphicsContainer
            Dim pAV As IActiveView
            Dim pSelEle As IGraphicsContainerSelect
            Dim pIncidentInfo As IIncidentInfo
            pMxDoc = m_application.Document
            pAV = pMxDoc.PageLayout
            pSelEle = pMxDoc.PageLayout
            'clear any selected elements
            pSelEle.UnselectAllElements()

            pIncidentInfo = modCom_Extension.GetIncidentInfo
            pTextElement = New TextElement
            ' The text comes from the incident's contact, not from a login name.
            pTextElement.Text = pIncidentInfo.IncidentContact

            pTextSymbol = New TextSymbol
            pFont = pMxDoc.DefaultTextFont
            With pTextSymbol
                .Font = pFont
                .HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
                .VerticalAlignment = esriTextVerticalAlignment.esriTVABaseline
            End With
            pTextElement.Symbol = pTextSymbol

            ' The tiny envelope's lower-left corner is the click point, which fits the
            ' left/baseline alignment set on the symbol.
            pEnv = New Envelope
            pEnv.XMin = pPnt.X
            pEnv.YMin = pPnt.Y
            pEnv.Width = 0.01
            pEnv.Height = 0.01

            pElement = pTextElement
            pElement.Geometry = pEnv
            pGraphicsContainer = pMxDoc.PageLayout
            ' The element is added to the page layout's graphics container, so it lives on the
            ' page rather than in a map frame.
            pGraphicsContainer.AddElement(pElement, 0)
            ' Only the graphics phase is redrawn so the new text appears. ContentsChanged then
            ' notifies listeners that the layout's contents changed.
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
            pAV.ContentsChanged()
        Catch ex As Exception
            ' Errors, such as missing incident info, are logged and no element is added.
            Call LogError(ex.ToString)
        End Try
    End Sub

End Class
