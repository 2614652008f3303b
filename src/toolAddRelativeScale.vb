' Writes the focus map's current scale as "1:N" text on the page layout where the user
' left-clicks. OnCreate stores the hook, Enabled allows the tool only in layout view, and
' OnMouseDown converts the click to a page point for AddRelScale. The text is a fixed string, so
' it does not follow later changes to the map scale.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog

Public NotInheritable Class toolAddRelativeScale
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    ''' <summary>
    ''' Stays Nothing when OnCreate receives no hook; Enabled then returns False through its Catch.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        'Class constructor
        MyBase.New()

        m_caption = "Add Relative Scale"
        m_message = "Adds the current layout relative scale as text to the layout page." 'localizable text
        m_toolTip = "Add Relative Scale" 'localizable text
        m_name = "FIMTReportingNET_cmdAddRelativeScale" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Try
            'Load resources
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' If the embedded .cur resource is missing, the error is traced and the default cursor
            ' is kept.
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub
#Region "Overridden Class Methods"

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            If g_App Is Nothing Then g_App = m_application
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                ' Three conditions must all hold: m_enabled set in OnCreate, HasFimtWorkspace
                ' returning True (recached in g_HasFimtWorkSpace on each read), and the page
                ' layout being the active view.
                Dim bIsEnabled As Boolean = MyBase.Enabled
                If bIsEnabled = True Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bIsEnabled = g_HasFimtWorkSpace
                End If
                Dim bISEnabled2 As Boolean = False
                Dim mxdoc As IMxDocument
                mxdoc = CType(m_application.Document, IMxDocument)
                If bIsEnabled Then
                    If mxdoc.ActiveView Is mxdoc.PageLayout Then
                        bISEnabled2 = True
                    Else
                        bISEnabled2 = False
                    End If
                End If

                Return bISEnabled2
            Catch ex As Exception
                ' Any exception, including a missing application reference, disables the tool.
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            ' Only the left button (1) places text.
            If Button = 1 Then
                Dim pMXApp As IMxApplication = CType(m_application, IMxApplication)
                Dim pMXDoc As IMxDocument
                pMXDoc = CType(m_application.Document, IMxDocument)


                Dim pPnt As IPoint

                ' Converts the click from pixels to page units of the active layout display.
                pPnt = pMXApp.Display.DisplayTransformation.ToMapPoint(X, Y)

                AddRelScale(pMXApp, pPnt)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub
    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    End Sub

#End Region

    Private Sub AddRelScale(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)

            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGCSel As IGraphicsContainerSelect
            pGCSel = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)
            pGCSel.UnselectAllElements() 'deselect everything
            Dim pMap As IMap = pAV.FocusMap
            ' MapScale is rounded to a whole number, then FormatNumber with 0 decimals adds the
            ' culture's digit grouping. A scale of 24000.4 becomes "1:24,000" under a culture that
            ' groups with commas.
            Dim sScale As String = "1:" + FormatNumber(Math.Round(pMap.MapScale, 0), 0)

            Dim pTxtElm As ITextElement
            pTxtElm = New TextElement
            pTxtElm.Text = sScale

            Dim pFont As stdole.IFontDisp = pMxDoc.DefaultTextFont
            Dim pFmtTxtSym As IFormattedTextSymbol
            pFmtTxtSym = New TextSymbol
            pFmtTxtSym.Font = pFont
            pFmtTxtSym.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            ' Left and baseline alignment put the start of the text's baseline at the clicked
            ' point.
            pFmtTxtSym.VerticalAlignment = esriTextVerticalAlignment.esriTVABaseline
            pTxtElm.Symbol = pFmtTxtSym

            Dim pTextElementEnv As IEnvelope
            pTextElementEnv = New Envelope
            pTextElementEnv.XMin = pPnt.X
            pTextElementEnv.YMin = pPnt.Y
            ' The 0.01 envelope only fixes the anchor at the click.
            pTextElementEnv.Width = 0.01
            pTextElementEnv.Height = 0.01

            Dim pElement As IElement
            pElement = CType(pTxtElm, ESRI.ArcGIS.Carto.IElement)
            pElement.Geometry = pTextElementEnv

            Dim pGC As IGraphicsContainer
            pGC = CType(pMxDoc.PageLayout, IGraphicsContainer)
            pGC.AddElement(pElement, 0)

            ' Only graphics are redrawn, then ContentsChanged signals that the layout's contents
            ' changed.
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
            pAV.ContentsChanged()


        Catch ex As Exception
            ' An exception before AddElement leaves no text on the layout, though the earlier
            ' deselection has already happened.
            LogError(ex.ToString)
        End Try
    End Sub
End Class
