' Writes the focus map's coordinate-system details as one multi-line text element on the page
' layout at the clicked point. OnCreate stores the hook, Enabled allows the tool only while the
' layout view is active, and a left click is converted to a page point and passed to AddProjParam.
' That method chooses its lines by the spatial reference type and adds projection-specific
' parameters by matching the projection name. It warns when the name matches none of the
' projections it fully covers, but still places the text.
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


Public NotInheritable Class toolAddProjParam
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

    ''' <summary>
    ''' Set in OnCreate. If it stays Nothing, Enabled fails inside its Try block and returns False.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        'Class constructor
        MyBase.New()

        m_caption = "Add Projection Parameters"
        m_message = "Adds all of the incident projection parameters as text to the layout page." 'localizable text
        m_toolTip = "Add Projection Parameters" 'localizable text
        m_name = "FIMTReportingNET_cmdAddProjParam" 'unique id, non-localizable (e.g. "MyCategory_MyTool")

        Try
            'Load resources
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' A missing .cur resource for this class is only traced; the default cursor remains.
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

                ' MyBase.Enabled holds the choice made in OnCreate. On every read,
                ' HasFimtWorkspace is called again and its result is stored in the shared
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
                    ' This reference check limits the tool to the page layout view, so clicks
                    ' arrive as page coordinates.
                    If mxdoc.ActiveView Is mxdoc.PageLayout Then
                        bISEnabled2 = True
                    Else
                        bISEnabled2 = False
                    End If
                End If

                Return bISEnabled2
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property
    Public Overrides Sub OnClick()
    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try

            ' Only the left button (1) places text; other buttons do nothing.
            If Button = 1 Then
                Dim pMXApp As IMxApplication = CType(m_application, IMxApplication)
                Dim pMXDoc As IMxDocument
                pMXDoc = CType(m_application.Document, IMxDocument)


                Dim pPnt As IPoint

                ' Converts the click from pixels to coordinates of the active layout display.
                pPnt = pMXApp.Display.DisplayTransformation.ToMapPoint(X, Y)

                AddProjParam(pMXApp, pPnt)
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

    Private Sub AddProjParam(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)

            Dim pAV As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pGCSel As IGraphicsContainerSelect
            pGCSel = CType(pMxDoc.PageLayout, IGraphicsContainerSelect)
            pGCSel.UnselectAllElements() 'deselect everything
            Dim pMap As IMap = pAV.FocusMap
            ' The three TypeOf tests below are independent. A map with no spatial reference
            ' matches none of them and leaves only the header line.
            Dim pSpatRef As ISpatialReference = pMap.SpatialReference
            Dim pProCoord As IProjectedCoordinateSystem4
            Dim pGeoCS As IGeographicCoordinateSystem2
            ' Every branch appends to this header, and the last line each branch writes has no
            ' trailing line break.
            Dim sMapCs As String = "Map Coordinate System" + vbCrLf
            Dim sProj As String

            'Use the spatial reference type (unknown, geographic, projected)
            'to determine how to get the datum and other parameters.
            If TypeOf pSpatRef Is IGeographicCoordinateSystem Then
                pGeoCS = CType(pSpatRef, IGeographicCoordinateSystem2)
                sMapCs = sMapCs + "Type: Geographic" + vbCrLf
                sMapCs = sMapCs + "Datum: " + pGeoCS.Datum.Name + vbCrLf
                sMapCs = sMapCs + "Spheroid: " + pGeoCS.Datum.Spheroid.Name + vbCrLf
                sMapCs = sMapCs + "Prime Meridian: " + pGeoCS.PrimeMeridian.Name + vbCrLf
                sMapCs = sMapCs + "Angular Unit: " + pGeoCS.CoordinateUnit.Name
            End If
            If TypeOf pSpatRef Is IProjectedCoordinateSystem Then
                pProCoord = CType(pSpatRef, IProjectedCoordinateSystem4)
                sProj = pProCoord.Projection.Name
                sMapCs = sMapCs + "Type: " + sProj + vbCrLf
                ' The projected branch reads datum and spheroid through its underlying
                ' GeographicCoordinateSystem, whereas the geographic branch reads them from the
                ' system itself.
                sMapCs = sMapCs + "Datum: " + pProCoord.GeographicCoordinateSystem.Datum.Name + vbCrLf
                sMapCs = sMapCs + "Spheroid: " + pProCoord.GeographicCoordinateSystem.Datum.Spheroid.Name + vbCrLf
                sMapCs = sMapCs + "Units: " + pProCoord.CoordinateUnit.Name + vbCrLf
                ' Numeric parameters are joined with &, so they appear unrounded in the current
                ' culture's number format.
                sMapCs = sMapCs & "Central Meridian: " & pProCoord.GetCentralLongitude & vbCrLf
                sMapCs = sMapCs & "Latitude of Origin: " & pProCoord.LatitudeOfOrigin & vbCrLf
                ' InStr with CompareMethod.Text matches regardless of case. A name such as
                ' Lambert_Conformal_Conic or one containing Albers gets both standard parallels; a
                ' Transverse_Mercator name gets the scale factor at the next test instead.
                If InStr(sProj, "Albers", CompareMethod.Text) > 0 Or InStr(sProj, "Lambert_Con", CompareMethod.Text) > 0 Then
                    sMapCs = sMapCs & "1st Standard Parallel: " & pProCoord.StandardParallel1 & vbCrLf
                    sMapCs = sMapCs & "2nd Standard Parallel: " & pProCoord.StandardParallel2 & vbCrLf
                End If
                If InStr(sProj, "Transverse", CompareMethod.Text) > 0 Then
                    sMapCs = sMapCs & "Scale Factor: " & pProCoord.ScaleFactor & vbCrLf
                End If
                sMapCs = sMapCs & "False Easting: " & pProCoord.FalseEasting & vbCrLf
                sMapCs = sMapCs & "False Northing: " & pProCoord.FalseNorthing
                ' The notice appears only when the name contains none of the three substrings. The
                ' text is still placed afterwards, with the common parameters only.
                If InStr(sProj, "Transverse", CompareMethod.Text) = 0 And InStr(sProj, "Albers", CompareMethod.Text) = 0 And InStr(sProj, "Lambert_Con", CompareMethod.Text) = 0 Then
                    MsgBox("This only gives full projection parameters for:" + Chr(13) + Chr(10) + "   - Transverse Mercator (UTM)" + Chr(13) + Chr(10) + "   - Lambert Conformal Conic" + vbCrLf + "   - Albers Equal Area Conic" + vbCrLf + vbCrLf + "If you use a different projection you may" + vbCrLf + "not get all the projection parameters." + vbCrLf + "Please add them manually." + vbCrLf, vbInformation + vbOKOnly, "FIMT Layout Tools")
                End If
            End If
            If TypeOf pSpatRef Is IUnknownCoordinateSystem Then
                Dim pUnknCoord As IUnknownCoordinateSystem
                pUnknCoord = CType(pSpatRef, IUnknownCoordinateSystem)
                sMapCs = sMapCs + "Type: Unknown"
            End If

            'now add this as a text object in the layout.
            Dim pTxtElm As ITextElement
            ' The whole string becomes one text element, so the block moves and is edited as a
            ' single piece.
            pTxtElm = New TextElement
            pTxtElm.Text = sMapCs

            Dim pFont As stdole.IFontDisp = pMxDoc.DefaultTextFont

            Dim pFmtTxtSym As IFormattedTextSymbol
            pFmtTxtSym = New TextSymbol
            pFmtTxtSym.Font = pFont
            pFmtTxtSym.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
            pFmtTxtSym.VerticalAlignment = esriTextVerticalAlignment.esriTVATop

            pTxtElm.Symbol = pFmtTxtSym

            Dim pTextElementEnv As IEnvelope
            pTextElementEnv = New Envelope
            ' The 0.01 envelope at the click serves only as an anchor. With left and top
            ' alignment, the multi-line block extends right and downward from the clicked point.
            pTextElementEnv.XMin = pPnt.X
            pTextElementEnv.YMin = pPnt.Y
            pTextElementEnv.Width = 0.01
            pTextElementEnv.Height = 0.01

            Dim pElement As IElement
            pElement = CType(pTxtElm, ESRI.ArcGIS.Carto.IElement)
            pElement.Geometry = pTextElementEnv

            Dim pGC As IGraphicsContainer
            pGC = CType(pMxDoc.PageLayout, IGraphicsContainer)
            pGC.AddElement(pElement, 0)

            ' Only the graphics draw phase is refreshed. ContentsChanged then tells the view its
            ' contents changed.
            pAV.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
            pAV.ContentsChanged()
        Catch ex As Exception
            ' If the exception comes before AddElement, the layout is left unchanged apart from
            ' the cleared selection; nothing is shown to the user.
            LogError(ex.ToString)
        End Try
    End Sub

End Class
