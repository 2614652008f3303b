' Provides an ArcMap tool that reports the latitude and longitude of a clicked map point. The
' constructor sets captions and a cursor. OnCreate keeps the application hook and enables the tool
' only in ArcMap, and Enabled also disables it while the page layout view is active. Each mouse
' down reuses or recreates a modeless frmGetLatLon, picks its coordinate format and datum,
' converts the click from screen pixels to map units, projects it to a geographic system and shows
' the form owned by the ArcMap window.
Imports System.Diagnostics
Imports System.Windows.Forms

Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry

Public NotInheritable Class toolGetLatLon
  Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseTool

  Private m_application As ESRI.ArcGIS.Framework.IApplication
  ''' <summary>
  ''' Kept across clicks so one form is reused; rebuilt once it has been closed and disposed.
  ''' </summary>
  Private mfrmLL As frmGetLatLon
  Private mpLoc As ESRI.ArcGIS.Geometry.IPoint

  Public Sub New()
    MyBase.m_caption = "Get Latitude/Longitude"
    MyBase.m_message = "Display Lat/Lon coordinates of a point where you click."
    MyBase.m_toolTip = "Get Latitude/Longitude"
    MyBase.m_name = "FIMTUtilitiesNET_cmdGetLatLon"   'unique id, non-localizable (e.g. "MyCategory_ArcMapTool")
    Try
      Dim bmpPath As String = Me.GetType().Name + ".bmp"
      ' The cursor comes from an embedded resource named after this class with a .cur extension;
      ' if that fails, the error is only traced and the default cursor stays.
      MyBase.m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")

    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    If hook Is Nothing Then
      Exit Sub
    End If

    ' Stored for Enabled and OnMouseDown, which read the document and the window handle from it.
    m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)

    'Disable if it is not ArcMap
    If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
      MyBase.m_enabled = True
    Else
      MyBase.m_enabled = False
    End If
  End Sub

  Public Overrides ReadOnly Property Enabled() As Boolean
    Get
      Try
        'Purpose: Determines whether the command or button associated with this 
        'tool is disabled based on whether the map view is active.
        Dim bEnabled As Boolean = MyBase.Enabled
        If bEnabled Then
          'Command is enabled only if view is map view
          Dim docMxD As IMxDocument = CType(m_application.Document, IMxDocument)
          ' Reference comparison: in layout view the active view is the page layout itself, where
          ' clicks would not map to the focus map.
          If docMxD.ActiveView Is docMxD.PageLayout Then
            bEnabled = False
          End If

        End If
        Return bEnabled

      Catch ex As Exception
        ' Also covers m_application being Nothing when OnCreate received no hook.
        Return False
      End Try
    End Get
  End Property

  Public Overrides Sub OnClick()
  End Sub

  Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
    Try
      If mfrmLL Is Nothing Then
        mfrmLL = New frmGetLatLon
        mfrmLL.Hide()
        ' A new form is marked cancelled so the format and datum below come from the defaults
        ' instead of the blank form.
        mfrmLL.Cancelled = True
      ElseIf mfrmLL.IsDisposed = True Then
        mfrmLL = New frmGetLatLon
        mfrmLL.Hide()
        mfrmLL.Cancelled = True
      End If

      'initial format, datum
      Dim initFormat As FIMTCoordinateFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
      Dim initDatum As frmGetLatLon.LatLonDatum = frmGetLatLon.LatLonDatum.FIMTDatumWGS84
      Dim initGCS As IGeographicCoordinateSystem = Nothing

      'Get the incident default format
      Dim inc As IIncidentInfo = GetIncidentInfo()
      ' Without an incident the format stays decimal degrees; the datum starts at WGS84 unless the
      ' form holds the user's choice.
      If Not inc Is Nothing Then initFormat = inc.CoordinateFormat

      'if form not cancelled...
      If mfrmLL.Cancelled = False Then
        initFormat = mfrmLL.CoordFormat
        initDatum = mfrmLL.InputDatum
      End If

      'Set the displayed format and datum
      mfrmLL.CoordFormat = initFormat

      mfrmLL.InputDatum = initDatum

      'Get the clicked point and project to 4326
      Dim mExtent As IPoint = New PointClass
      Dim mpMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
      Dim mpActView As IActiveView = CType(mpMxDoc.FocusMap, IActiveView)
      ' Converts pixel X, Y to map coordinates using the focus map's current display
      ' transformation.
      mExtent = mpActView.ScreenDisplay.DisplayTransformation.ToMapPoint(X, Y)
      Dim mSpatRef As ISpatialReferenceFactory2 = New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironmentClass
      initGCS = mSpatRef.CreateGeographicCoordinateSystem(4326)
      mSpatRef = Nothing
      ' Project changes the point in place, so afterwards X holds longitude and Y latitude in the
      ' geographic system, which the form also receives.
      mExtent.Project(initGCS)

      'populate lat/lon
      mfrmLL.InputLon = mExtent.X
      mfrmLL.InputLat = mExtent.Y
      mfrmLL.InputGCS = initGCS

      'Show form if not visible
      If mfrmLL.Visible = False Then mfrmLL.Show(New Win32HWNDWrapper(New System.IntPtr(m_application.hWnd)))


    Catch ex As Exception
      LogError(ex.ToString)
    End Try
  End Sub

  Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
  End Sub

  Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
  End Sub
End Class
