' Provides an ArcMap command that creates a FIMT firepoint feature from a typed latitude and
' longitude. OnClick collects the coordinates in frmLatLong, reads them back as a WGS84 point and
' rejects values outside ±180/±90. CreateFirePoint then gathers attributes, metadata and unit
' assignments in frmFPAttributes and writes the feature inside one editor operation. It adds an
' annotation point when the map has an AnnoPoints layer. LatLonToFC takes the NAD27 or WGS84 form
' of the point, as FCIsNAD27 decides, and projects it into the firepoint feature class.
Option Compare Text
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports stdole
Imports members = Fimt.modExtensionNETGlobals
Imports xcoords = Fimt.clsFIMTLatLonPointNET
Imports envs = Fimt.modCom_Extension
Public NotInheritable Class cmdAddFirePointByLatLong
    Inherits BaseCommand


    Private m_application As IApplication
    Private mApp As IApplication
    Private mMxApp As IMxApplication
    Private mEditor As IEditor
    ''' <summary>
    ''' -9 marks the type code as not yet read. CreateFirePoint replaces it with the PTType field's
    ''' default the first time it runs, and later runs reuse that value as the form's initial type.
    ''' </summary>
    Private mlTypeCode As Integer
    Private Const TOOL_NAME = "Create Firepoint by Lat/Lon"

    Public Sub New()
        m_caption = TOOL_NAME 'localizable text
        m_message = "Create a new FIMT firepoint at a specified latitude and longitude."   'localizable text 
        m_toolTip = TOOL_NAME  'localizable text
        m_name = "FIMTEditingNET_CreateFirepointByLatLong"  'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Create Firepoint by Lat/Lon Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' Enabled only during an edit session on a FIMT workspace whose FirePoint layer exists and is
    ''' editable. The checks run in that order, and each is skipped once one fails. Any exception is
    ''' logged and returns False.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try

                Dim lFeatLayerInfo As clsFIMTLayerInfo
                Dim enable As Boolean = True

                If enable = True Then

                    enable = EditInProgress(mMxApp)

                End If

                If enable = True Then

                    enable = HasFimtWorkspace()

                End If

                If enable = True Then


                    lFeatLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePoint")

                    If lFeatLayerInfo Is Nothing Then
                        Return False
                    Else
                        enable = Not (lFeatLayerInfo.CurrentLayer Is Nothing)

                        If enable = True Then

                            enable = LayerIsEditable(lFeatLayerInfo.CurrentLayer)

                        End If
                    End If

                End If

                Return enable

            Catch ex As Exception
                envs.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_application = hook


            'Disable if it is not ArcMap
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        ' If the hook is not an IMxApplication, mMxApp stays Nothing.
        Try
            ' TryCast leaves mMxApp Nothing for a non-ArcMap hook, but CType on the next line
            ' throws if the hook is not an IApplication. In that case the exception is logged and
            ' mEditor is left unset.
            mMxApp = TryCast(hook, IMxApplication)
            mApp = CType(hook, IApplication)
            mEditor = GetEditor()

            mlTypeCode = -9

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()
            Dim frmLatLong As New frmLatLong
            With frmLatLong
                ' The form opens with the incident's coordinate format and the WGS84 datum. The
                ' user may change either, and the values in the form when it closes are passed to
                ' SetPointString.
                .CoordinateFormat = pIncidentInfo.CoordinateFormat
                .Datum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84
                .ShowDialog()

                If .Cancelled = False Then

                    Dim pLatLon As New clsFIMTLatLonPointNET

                    pLatLon.SetPointString(.Longitude, .Latitude, .CoordinateFormat, .Datum)

                    ' The point is read in WGS84 degrees only to range-check it. For example, a
                    ' longitude entered as -200 gives |X| = 200 > 180, so the message is shown and
                    ' no feature is created.
                    Dim pPoint As IPoint = pLatLon.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)

                    If (Math.Abs(pPoint.X) > 180) Or (Math.Abs(pPoint.Y) > 90) Then

                        MsgBox("Invalid coordinate or coordinate format!", MsgBoxStyle.Critical, TOOL_NAME)

                    Else

                        ' The lat/lon object is passed rather than the WGS84 point, so that
                        ' LatLonToFC can pick the datum that matches the feature class.
                        CreateFirePoint(pLatLon)

                    End If

                End If


            End With
            frmLatLong.Close()
            frmLatLong.Dispose()
            frmLatLong = Nothing

        Catch ex As Exception
            envs.LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Shows the attribute form and, only if the user confirms, projects the point and creates the
    ''' feature. It then sets default values followed by form values, saves metadata and unit
    ''' assignments, and stores the feature. Nothing happens when no current FirePoint layer is
    ''' found.
    ''' </summary>
    Private Sub CreateFirePoint(ByRef pLatLon As clsFIMTLatLonPointNET)


        Dim pEditor As IEditor = Nothing
        Dim bInOperation As Boolean = False

        Try
            Dim pFirepointLayer As IFeatureLayer = Nothing
            Dim pFeatureClass As IFeatureClass
            Dim pFeatureLayer As IFeatureLayer = Nothing

            Dim pFeature As IFeature
            Dim pShape As IGeometry
            Dim pFIMTLayer As clsFIMTLayerInfo
            Dim pFields As IFields
            Dim pField As IField
            Dim pCodedValDm As ICodedValueDomain = Nothing
            Dim lTypeIdx As Integer
            Dim pMetadata As clsFIMTMetadataNET
            Dim lFieldIdx As Short
            Dim pSubtypes As IRowSubtypes
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()
            Dim pPTUnitAssignments As clsUnitAssignmentDH
            Dim pMxdoc As IMxDocument
            Dim pMap As IMap


            pFIMTLayer = modCom_Mx.GetFIMTLayerInfo(CType(mApp, IMxApplication), "FirePoint")
            pFirepointLayer = pFIMTLayer.CurrentLayer

            If pFirepointLayer Is Nothing = False Then

                pFeatureClass = pFirepointLayer.FeatureClass
                ' If PTType is missing, the form is still shown without the type list, and the
                ' field loop below finds no PTType to set.
                lTypeIdx = pFeatureClass.FindField("PTType")

                If lTypeIdx = -1 Then
                    MsgBox("The Firepoint Type field was not found in the Firepoint " & vbCrLf & "feature class.", MsgBoxStyle.Critical, TOOL_NAME)
                Else
                    pCodedValDm = pFeatureClass.Fields.Field(lTypeIdx).Domain   'Cast the domain.
                    ' Only the first call seeds the type from the field default; the type chosen
                    ' in the form is not written back to mlTypeCode.
                    If mlTypeCode = -9 Then mlTypeCode = pFeatureClass.Fields.Field(lTypeIdx).DefaultValue
                End If

                Dim frmPoint As frmFPAttributes = New frmFPAttributes
                Try

                With frmPoint

                    .Hide()
                    .PointAngle = "0"
                    .App = mApp
                    ' Time is stored as an HHmm string, so 14:05 becomes "1405"; the metadata
                    ' capture time uses the same format.
                    .PointTime = Now().ToString("HHmm")
                    .PointDate = Today()

                    If lTypeIdx <> -1 Then
                        .FirepointTypes = pCodedValDm
                        .FirepointType = mlTypeCode
                    End If

                    pMetadata = New clsFIMTMetadataNET
                    pMetadata.IncidentWorkspace = GetFIMTWorkspace()

                    .FireMetadata = pMetadata
                    pMetadata.CaptureDate = Today()
                    pMetadata.CaptureTime = Now().ToString("HHmm")
                    pMetadata.Agency = pIncidentInfo.IncidentAgency
                    pMetadata.Contact = pIncidentInfo.IncidentContact
                    pMetadata.Phone = pIncidentInfo.IncidentPhone
                    pMetadata.Email = pIncidentInfo.IncidentEmail
                    pMetadata.Comments = pIncidentInfo.IncidentComments


                    pPTUnitAssignments = New clsUnitAssignmentDH
                    .UnitA = pPTUnitAssignments

                    .mMXApp = CType(mApp, IMxApplication)
                    .mCreateNewFeature = True

                    .ShowDialog()

                    If .Cancelled = False Then

                        ' Projection happens before StartOperation, so the edit operation covers
                        ' only the feature writes.
                        pShape = LatLonToFC(pLatLon, pFeatureClass)
                        pEditor = GetEditor()
                        pEditor.StartOperation()
                        ' bInOperation tells the Catch block whether AbortOperation is needed to
                        ' undo a half-created feature.
                        bInOperation = True
                        pFeature = pFeatureClass.CreateFeature()

                        pFeature.Shape = pShape

                        'Initialize the default values for the feature.
                        pSubtypes = pFeature

                        ' Defaults are applied first so that fields not named in the loop keep
                        ' their subtype defaults, while the form-backed fields are overwritten
                        ' below.
                        pSubtypes.InitDefaultValues()

                        'Copy attributes over from frmPoint.
                        pFields = pFeature.Fields
                        For lFieldIdx = 0 To pFields.FieldCount - 1

                            pField = pFields.Field(lFieldIdx)

                            ' Option Compare Text makes these name matches case-insensitive.
                            ' Values the user did not supply get fallbacks: empty text for
                            ' PointName and PointSpeed, today's date for PointDate, and 0 for
                            ' PointTime and PointAngle.
                            Select Case pField.Name

                                Case "Label"
                                    pFeature.Value(lFieldIdx) = .Label

                                Case "PTType"
                                    pFeature.Value(lFieldIdx) = .FirepointType

                                Case "PointName"
                                    If .GotPointName Then
                                        pFeature.Value(lFieldIdx) = .PointName
                                    Else
                                        pFeature.Value(lFieldIdx) = ""
                                    End If

                                Case "PointDate"
                                    If .GotPointDate Then
                                        pFeature.Value(lFieldIdx) = .PointDate
                                    Else
                                        pFeature.Value(lFieldIdx) = Today()
                                    End If

                                Case "PointTime"
                                    If .GotPointTime Then
                                        pFeature.Value(lFieldIdx) = .PointTime
                                    Else
                                        pFeature.Value(lFieldIdx) = 0
                                    End If

                                Case "PointAngle"
                                    If .GotPointAngle Then
                                        pFeature.Value(lFieldIdx) = .PointAngle
                                    Else
                                        pFeature.Value(lFieldIdx) = 0
                                    End If

                                Case "PointSpeed"
                                    If .GotPointSpeed Then
                                        pFeature.Value(lFieldIdx) = .PointSpeed
                                    Else
                                        pFeature.Value(lFieldIdx) = ""
                                    End If
                            End Select

                        Next lFieldIdx
                        pField = Nothing
                        pFields = Nothing

                        ' Metadata and unit assignments are saved before Store and inside the same
                        ' edit operation, so an exception in either one aborts the whole creation.
                        pMetadata.SaveMetadata(pFeature)

                        pPTUnitAssignments.SetUpdateTrue()
                        pPTUnitAssignments.SaveFeatureAssignment(pFeature)
                        pFeature.Store()

                        pEditor.StopOperation("Create Firepoint: Lat/Long")
                        bInOperation = False
                        pMxdoc = mApp.Document
                        pMap = pMxdoc.FocusMap
                        pFeatureLayer = Nothing
                        ' Annotation is added only when the map holds the incident's AnnoPoints
                        ' layer. It uses the projected shape and the form's Label, and runs after
                        ' the feature operation has already been stopped.
                        pFeatureLayer = modCom_Mx.FindFIMTLayer(pMap, "AnnoPoints", pIncidentInfo.IncidentWorkspace)

                        If pFeatureLayer Is Nothing = False Then
                            AppendAnnoFeatures("AnnoPoints", 0, pEditor, pShape, .Label)
                        End If
                        pMxdoc.ActiveView.Refresh()
                    End If

                End With
                ' Close runs only when the With block completes, while the Finally clause disposes
                ' the form even if an exception escapes.
                frmPoint.Close()
                Finally
                    frmPoint.Dispose()
                End Try
                pMxdoc = Nothing
                frmPoint = Nothing
                pEditor = Nothing
                pFeature = Nothing
                pFeatureClass = Nothing
                pFIMTLayer = Nothing
                pCodedValDm = Nothing
                pFeatureLayer = Nothing
                pFirepointLayer = Nothing

            End If

        Catch ex As Exception
            ' Only an operation that was started and not yet stopped is aborted, which undoes the
            ' partly written feature.
            If bInOperation Then
                pEditor.AbortOperation()
            End If
            envs.LogError(ex.ToString)
        End Try
    End Sub

'   Function name:      FCIsNAD27
'   Description:        Tests a FC to see if it is in the NAD27 datum.
'
'   Parameters:         FC          -- (input) the FC
'
'   Returns:            True if FC is NAD27, False if not.
'
'   Created:            5/14/2004
    Private Function FCIsNAD27(ByRef FC As IFeatureClass) As Boolean

        ' For a projected spatial reference, the datum comes from its underlying geographic
        ' system; otherwise the reference itself is used as geographic. The datum's factory code
        ' is compared with 6267, the value this function takes as NAD27. Any failure logs and
        ' returns False, so the WGS84 form is then used.
        Try
            Dim pSpatRefInfo As ISpatialReference
            Dim pProjCS As IProjectedCoordinateSystem
            Dim pDatum As IDatum
            Dim pGeographicCS As IGeographicCoordinateSystem

            Dim pGeoDataset As IGeoDataset

            pGeoDataset = FC
            pSpatRefInfo = pGeoDataset.SpatialReference

            If TypeOf pSpatRefInfo Is IProjectedCoordinateSystem Then
                pProjCS = pSpatRefInfo
                pGeographicCS = pProjCS.GeographicCoordinateSystem
            Else
                pGeographicCS = pSpatRefInfo
            End If

            pDatum = pGeographicCS.Datum

            Return (pDatum.FactoryCode = 6267)
        Catch ex As Exception
            envs.LogError(ex.ToString)
            Return False
        End Try

    End Function
'Function name:      LatLonToFC
'Description:        Reprojects a LatLon point to a feature class.
'
'Parameters:         pLatLon             --  (input) pointer to latlon point.
'                    FC                  --  (input) target feature class.
'
'Returns:            An IGeometry.
'
'Created:            5/14/2004
    Private Function LatLonToFC(ByRef pLatLon As clsFIMTLatLonPointNET, ByRef FC As IFeatureClass)

        ' The point's datum form is chosen to match the feature class before projecting, so a
        ' NAD27 class starts from NAD27 coordinates. ProjectGeomToFC works on pTemp, and the
        ' result is read back from it. On failure the error is logged and Nothing is returned.
        Try
            Dim pGeom As IPoint
            If FCIsNAD27(FC) = True Then
                pGeom = pLatLon.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27)
            Else
                pGeom = pLatLon.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
            End If

            Dim pTemp As IGeometry

            pTemp = pGeom

            Call modProjectToFC.ProjectGeomToFC(pTemp, FC)

            pGeom = pTemp

            Return pGeom

        Catch ex As Exception
            envs.LogError(ex.ToString)
            Return Nothing
        End Try

    End Function
End Class
