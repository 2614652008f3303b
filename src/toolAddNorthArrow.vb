' Places a declination north arrow on the ArcMap page layout where the user left-clicks. ArcMap
' calls OnCreate with the application hook and polls Enabled, which allows the tool only while the
' layout view is active. On mouse down the click is converted to a page point and passed to
' AddNorthArrow. That method groups an imported compass-rose picture with a north-arrow surround
' rotated by the magnetic declination from GetIncidentInfo, then adds a label with that value
' underneath. Placement failures go to LogError; a missing picture file gets a message box
' instead.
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
Imports ESRI.ArcGIS.esriSystem

Public NotInheritable Class toolAddNorthArrow
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    ''' <summary>
    ''' Set in OnCreate. If the hook was Nothing it stays Nothing, and Enabled then returns False
    ''' through its exception handler.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        'Class constructor
        MyBase.New()

        m_caption = "Add Declination North Arrow"
        m_message = "Adds a compass rose with declination arrow set to incident." 'localizable text
        m_toolTip = "Add Declination North Arrow" 'localizable text
        m_name = "FIMTReportingNET_cmdAddNorthArrow" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Try
            'Load resources
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' The cursor is read from an embedded resource named after the class with a .cur
            ' extension. If that resource is absent, the exception is only traced and the tool
            ' keeps the default cursor.
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name & ".cur")
        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

#Region "Overridden Class Methods"

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            ' Only the first tool created fills the shared g_App; later tools leave it unchanged.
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

                ' MyBase.Enabled reflects the m_enabled value chosen in OnCreate. Each read of
                ' this property calls HasFimtWorkspace again and caches the result in the shared
                ' g_HasFimtWorkSpace.
                Dim bIsEnabled As Boolean = MyBase.Enabled
                If bIsEnabled = True Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bIsEnabled = g_HasFimtWorkSpace
                End If
                Dim bISEnabled2 As Boolean = False
                Dim mxdoc As IMxDocument
                mxdoc = CType(m_application.Document, IMxDocument)
                If bIsEnabled Then
                    ' This is a reference comparison, so the tool is usable only when the page
                    ' layout itself is the active view. That keeps click points in page
                    ' coordinates.
                    If mxdoc.ActiveView Is mxdoc.PageLayout Then
                        bISEnabled2 = True
                    Else
                        bISEnabled2 = False
                    End If
                End If

                Return bISEnabled2
            Catch ex As Exception
                ' Any exception, such as m_application being Nothing before OnCreate, disables the
                ' tool rather than raising an error.
                Return False
            End Try
        End Get
    End Property


    Public Overrides Sub OnClick()

    End Sub
    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            ' The file is checked before anything is built, so a missing file produces a message
            ' instead of a logged import failure inside AddNorthArrow.
            Dim pFile As New System.IO.FileInfo(ResourceFolder & "compass_rose.emf")
            ' Only the left button (1) places anything; other buttons do nothing.
            If Button = 1 Then
                Dim pMXApp As IMxApplication = CType(m_application, IMxApplication)
                Dim pMXDoc As IMxDocument

                pMXDoc = CType(m_application.Document, IMxDocument)
                Dim pPnt As IPoint

                ' Converts the click from device pixels to display coordinates. Because Enabled
                ' requires the layout view, these are page units.
                pPnt = pMXApp.Display.DisplayTransformation.ToMapPoint(X, Y)
                If pFile.Exists Then
                    Call AddNorthArrow(pMXApp, pPnt)
                Else
                    MsgBox("The compass_rose.emf file is not" + vbCrLf +
                    "in the FIMT install directory." + vbCrLf +
                    "The file must be present to run this command.", vbExclamation, "FIMT Layout Tools")
                End If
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

    Private Sub AddNorthArrow(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        Try
            'Set the map document
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)

            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            ' The declination is read once here and used both to rotate the arrow and to write the
            ' label.
            Dim pIncident As IIncidentInfo = GetIncidentInfo()


            Dim pGC As IGraphicsContainer
            pGC = CType(pMxDoc.PageLayout, IGraphicsContainer) 'Define the layout graphic container
            Dim pGCSel As IGraphicsContainerSelect
            pGCSel = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)

            pGCSel.UnselectAllElements() 'deselect everything

            Dim pNewElement As IElement
            pNewElement = New EmfPictureElement

            Dim pPictureElement As IPictureElement3 = CType(pNewElement, IPictureElement3)
            pPictureElement.ImportPictureFromFile(ResourceFolder & "compass_rose.emf")

            'save the picture into the document
            pPictureElement.SavePictureInDocument = True

            'maintain the source aspect ratio when resizing the element
            pPictureElement.MaintainAspectRatio = True

            Dim pEnv As IEnvelope
            pEnv = New Envelope

            ' Builds a one-unit square centred on the click: a click at (4, 5) gives (3.5,
            ' 4.5)-(4.5, 5.5). With the aspect ratio kept, the picture fits inside this square.
            pEnv.PutCoords(pPnt.X - 0.5, pPnt.Y - 0.5, pPnt.X + 0.5, pPnt.Y + 0.5)
            pNewElement.Geometry = pEnv

            Dim pGrpElement As IGroupElement
            ' The picture and the arrow frame share one group, so they are handled as a single
            ' layout element.
            pGrpElement = New GroupElement
            pGrpElement.AddElement(pNewElement)

            'Obtain arrow style gallery item
            Dim styleGalleryCustomProperty As ESRI.ArcGIS.Display.IStyleGallery = pMxDoc.StyleGallery
            Dim styleGalleryItems As IEnumStyleGalleryItem = styleGalleryCustomProperty.Items("North Arrows", _
                                      "ESRI.Style", "Default")

            'Reset the arrow style gallery items
            styleGalleryItems.Reset()

            Dim styleGalleryItem As ESRI.ArcGIS.Display.IStyleGalleryItem = Nothing
            ' Next is called 24 times, so the 24th item of the North Arrows class in the Default
            ' category is used. With fewer items, Next returns Nothing, the cast below fails, and
            ' the exception is only logged.
            For intEnumCount As Integer = 1 To 24
                styleGalleryItem = styleGalleryItems.Next()
            Next

            Dim pNorthArrow As ESRI.ArcGIS.Carto.INorthArrow
            pNorthArrow = CType(styleGalleryItem.Item, INorthArrow)
            ' Calibration angle is 360 minus the declination: a declination of 12 gives 348, and
            ' -5 gives 365.
            Dim dHeading As Double = 360 - pIncident.MagneticDeclination
            pNorthArrow.CalibrationAngle = dHeading
            pNorthArrow.Size = 65.0

            Dim pNA As IMapSurround
            pNA = CType(pNorthArrow, IMapSurround)
            Dim pMap As IMap = pAV.FocusMap
            'Get the map frame of the focus map
            Dim pMapFrame As IMapFrame = CType(pGC.FindFrame(pMap), IMapFrame)

            Dim pSurroundUID As IUID = New UID
            pSurroundUID.Value = "esriCarto.MarkerNorthArrow"
            Dim pSurroundFrame As IMapSurroundFrame = pMapFrame.CreateSurroundFrame(pSurroundUID, pNA)
            Dim pElement As IElement = CType(pSurroundFrame, IElement)

            ' Update the surround frame geometry
            Dim pEnvelope As IEnvelope = New EnvelopeClass()
            ' QueryBounds fills pEnvelope with the arrow's extent on the screen display, starting
            ' from the new frame's current envelope.
            pNorthArrow.QueryBounds(pAV.ScreenDisplay, pElement.Geometry.Envelope, pEnvelope)

            ' Move the geometry to the point clicked
            pEnvelope.CenterAt(pPnt)
            ' Centring on the click, the same point the picture square is centred on, puts the
            ' arrow over the middle of the compass rose.
            pElement.Geometry = pEnvelope

            pGrpElement.AddElement(pElement)
            ' Both members are added before the group enters the layout, with 0 passed as the
            ' index argument.
            pGC.AddElement(pGrpElement, 0)

            Dim TxtElement As ITextElement
            TxtElement = New TextElement
            TxtElement.Text = "Declination = " & pIncident.MagneticDeclination
            Dim pFormText As IFormattedTextSymbol = New TextSymbol
            Dim font As stdole.IFontDisp = pMxDoc.DefaultTextFont
            pFormText.Font = font
            pFormText.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pFormText.VerticalAlignment = esriTextVerticalAlignment.esriTVACenter
            TxtElement.Symbol = pFormText
            Dim pTextElementEnv As IEnvelope
            pTextElementEnv = New Envelope
            ' The label's left edge is at the click's X and its anchor is 0.55 units below, just
            ' under the picture square's bottom edge at Y - 0.5. The 0.01 envelope only fixes that
            ' anchor for the left-aligned, vertically centred text.
            pTextElementEnv.XMin = pPnt.X
            pTextElementEnv.YMin = pPnt.Y - 0.55
            pTextElementEnv.Width = 0.01
            pTextElementEnv.Height = 0.01
            Dim pTxtEle As IElement
            pTxtEle = TxtElement
            pTxtEle.Geometry = pTextElementEnv
            'Add to the layout
            pGC.AddElement(pTxtEle, 0)

            'Refresh the layout view
            pAV.PartialRefresh(2 ^ 3, Nothing, Nothing)

            pAV.ContentsChanged()
        Catch ex As Exception
            ' Failures are logged only. If the failure comes after the group was added, the arrow
            ' stays in the layout without its label.
            LogError(ex.ToString)
        End Try
    End Sub


End Class
