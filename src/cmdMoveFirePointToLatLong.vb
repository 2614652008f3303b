' Implements an ArcMap toolbar command that moves the one selected fire point feature to a
' latitude and longitude the user types in. Enabled turns the button on only when there is an edit
' session, a FIMT workspace, and exactly one selected, editable point in the FirePoint layer.
' OnClick projects the feature's current shape into a geographic system and tags it with the datum
' that FCIsNAD27 reports. It then shows the entry dialog, converts the result back through
' LatLonToFC, and stores it inside one editor operation. OnCreate must run first, because every
' other member reads the application reference it saves.
Option Compare Text
Option Explicit On


Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Editor

Public NotInheritable Class cmdMoveFirePointToLatLong
    Inherits BaseCommand

    ' #######################################################################################################################
    '   Name: CmdMoveFirePointToLatLong
    '   Purpose: Toolbar implementation of Move Fire Point to Lat / Lon
    '   Current History: 05/04/2004 - Created
    '
    ' ############################################ START OF TOOL CODE #######################################################
    Private mMXApp As IMxApplication

    ''' <summary>
    ''' TOOL_NAME is used as the caption, the tooltip and the title of every message box this
    ''' command shows.
    ''' </summary>
    Const TOOL_NAME As String = "Move Firepoint to Lat/Lon"

    Public Sub New()

        MyBase.m_caption = TOOL_NAME
        MyBase.m_message = "Move the selected FIMT firepoint to a specified latitude and longitude."
        MyBase.m_toolTip = TOOL_NAME
        MyBase.m_name = "FIMTEditingNET_MoveFirepointToLatLon"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Move Firepoint to Lat/Lon Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' ArcMap polls this to enable or grey out the button. Each check runs only while bEnable is
    ''' still True, so later checks are skipped once one fails. Any exception disables the command
    ''' instead of reaching the framework.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get

            Try
                Dim bEnable As Boolean
                Dim FIMTLayerInfo As clsFIMTLayerInfo

                bEnable = True

                If bEnable = True Then bEnable = EditInProgress(mMXApp)

                If bEnable = True Then bEnable = HasFimtWorkspace()

                If bEnable = True Then
                    FIMTLayerInfo = GetFIMTLayerInfo(mMXApp, "FirePoint")

                    ' Returns early because CurrentLayer would otherwise be read from Nothing.
                    If FIMTLayerInfo Is Nothing Then Return False

                    If bEnable = True Then bEnable = Not FIMTLayerInfo.CurrentLayer Is Nothing
                    If bEnable = True Then bEnable = LayerIsEditable(FIMTLayerInfo.CurrentLayer)
                    ' Exactly one selected row is required because OnClick moves only the first ID
                    ' in the selection set. With two features selected the button stays disabled.
                    If bEnable = True Then bEnable = (LayerSelectionCount(FIMTLayerInfo.CurrentLayer) = 1)
                    If bEnable = True Then bEnable = SelectionHasOnePoint(mMXApp)
                End If

                Return bEnable

            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try

        End Get
    End Property

    ''' <summary>
    ''' m_enabled only sets the base-class default, and the Enabled override still applies its own
    ''' checks. If the hook is not an IMxApplication, the implicit conversion below throws and is
    ''' only logged, so mMXApp stays Nothing and Enabled then fails.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        If Not hook Is Nothing Then

            ' Further disabled via overriden Enabled() property in this class
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If

        Try
            mMXApp = hook 'ArcMap Application object
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub Finalize()

        Try
            mMXApp = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the selected point, lets the user edit it as lat/long in the chosen coordinate format,
    ''' and writes the new shape back as one undoable edit. If the user cancels, or the datum lookup
    ''' or conversion fails, the feature is left unchanged.
    ''' </summary>
    Public Overrides Sub OnClick()

        Dim pEditor As IEditor = Nothing
        Dim bMoveFPLL_StartedEditOp As Boolean
        Dim CoordinateFormat As FIMTCoordinateFormat
        Dim FPLL As frmLatLong_MoveFPLL = Nothing
        Dim pApp As IApplication
        Dim pEnumIDs As IEnumIDs
        Dim pFeaSel As IFeatureSelection
        Dim pFeat As IFeature
        Dim pIncInfo As IIncidentInfo
        Dim pLayerInfo As clsFIMTLayerInfo
        Dim pFeaClass As IFeatureClass
        Dim pFeaLay As IFeatureLayer
        Dim pSpatRef As ISpatialReference
        Dim pLatLonPoint As clsFIMTLatLonPointNET
        Dim pMXDoc As IMxDocument
        Dim pPoint As IPoint
        Dim selSet As ISelectionSet
        Dim bFCIsNad27 As Boolean

        Try

            '  Get the editor and start an edit operation
            pEditor = GetEditor()

            ' This flag records whether an edit operation is open, so the exception path knows
            ' whether it must abort one.
            bMoveFPLL_StartedEditOp = False

            'Get the current coordinate format from the incident info
            pIncInfo = GetIncidentInfo()
            CoordinateFormat = pIncInfo.CoordinateFormat

            pFeaLay = Nothing
            pLayerInfo = GetFIMTLayerInfo(mMXApp, "FirePoint")

            pFeaLay = pLayerInfo.CurrentLayer

            If Not pFeaLay Is Nothing Then

                pFeaClass = pFeaLay.FeatureClass

                pFeaSel = CType(pFeaLay, IFeatureSelection)
                selSet = pFeaSel.SelectionSet
                pEnumIDs = selSet.IDs
                ' Only the first selected ID is read. Enabled has already ensured that it is the
                ' only one.
                pFeat = pFeaClass.GetFeature(pEnumIDs.Next)

                ' ShapeCopy returns a separate geometry, so projecting it below does not change
                ' the stored feature's shape.
                pPoint = CType(pFeat.ShapeCopy, IPoint)

                pSpatRef = CreateLatLongGCS()
                pPoint.Project(pSpatRef)

                pLatLonPoint = New clsFIMTLatLonPointNET

                ' The True default is replaced by FCIsNAD27 when that call succeeds. When it
                ' fails, the command exits before the flag is read.
                bFCIsNad27 = True

                If FCIsNAD27(pFeaClass, bFCIsNad27) = False Then
                    MsgBox("Move Fire point to Lat/Lon operation cancelled.", _
                           MsgBoxStyle.Exclamation, _
                           TOOL_NAME)
                    Exit Sub
                End If

                ' The datum tag tells the lat/long object how to interpret the projected
                ' coordinates; LatLonToFC later asks for the same datum.
                If bFCIsNad27 Then
                    pLatLonPoint.SetPoint(pPoint, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27)
                Else
                    pLatLonPoint.SetPoint(pPoint, clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
                End If

                FPLL = New frmLatLong_MoveFPLL
                bMoveFPLL_StartedEditOp = False
                With FPLL
                    'Set the coordinate format and lat/lon point
                    'Note: This order is important.  When the format is set,
                    'the text boxes will populate with the converted point.
                    'then when set this point, the UI will update and fire
                    'events.
                    .CoordinateFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
                    .LatLonPoint = pLatLonPoint
                    .CoordinateFormat = CoordinateFormat
                    .ShowDialog()
                    If Not .Cancelled Then

                        ' pLatLonPoint is read back after the dialog closes rather than taken from
                        ' the form, so the new position depends on the form updating the object it
                        ' was given.
                        pPoint = LatLonToFC(pLatLonPoint, pFeaClass)
                        ' Nothing means LatLonToFC could not find the datum or could not project
                        ' the point. In that case no edit is started and the user sees the cancel
                        ' message.
                        If Not pPoint Is Nothing Then
                            ' The operation covers only the shape assignment and Store, so a
                            ' single undo puts the point back where it was.
                            pEditor.StartOperation()
                            bMoveFPLL_StartedEditOp = True

                            pFeat.Shape = pPoint
                            pFeat.Store()
                            pEditor.StopOperation("Move Firepoint: Lat/Long")
                            ' The flag is cleared right after StopOperation so the abort check
                            ' further down cannot undo an operation that has already completed.
                            bMoveFPLL_StartedEditOp = False

                            'Refresh that active view
                            pApp = CType(mMXApp, IApplication)
                            pMXDoc = CType(pApp.Document, IMxDocument)
                            pMXDoc.ActiveView.Refresh()
                            pMXDoc = Nothing

                        Else
                            MsgBox("Move Fire point to Lat/Lon operation cancelled.", _
                               MsgBoxStyle.Exclamation, _
                               TOOL_NAME)
                        End If
                    End If
                End With

                ' The dialog is disposed on both the confirm path and the cancel path, because
                ' both reach this line.
                FPLL.Dispose()
                FPLL = Nothing

            End If

            pFeaLay = Nothing

            'Stop the operation if we are editing
            If bMoveFPLL_StartedEditOp Then pEditor.AbortOperation()
        Catch ex As Exception
            ' Aborts only when an operation was started and not yet stopped. This rolls back a
            ' half-written edit if Shape or Store throws.
            If bMoveFPLL_StartedEditOp AndAlso Not pEditor Is Nothing Then pEditor.AbortOperation()
            If Not FPLL Is Nothing Then FPLL.Dispose()
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Converts the dialog's point back into the feature class's coordinate system. It asks the
    ''' lat/long object for a point on the datum the class uses, then projects that point in place
    ''' with ProjectGeomToFC. It returns Nothing if the datum check fails or any step throws, and
    ''' OnClick treats Nothing as a cancel.
    ''' </summary>
    Private Function LatLonToFC(ByRef pLatLon As clsFIMTLatLonPointNET, ByRef FC As IFeatureClass) As IPoint

        Dim pPoint As IPoint
        Dim bFCIsNad27 As Boolean

        Try

            bFCIsNad27 = True

            ' The datum check runs again here instead of reusing OnClick's result, so this
            ' function depends only on FC.
            If FCIsNAD27(FC, bFCIsNad27) = False Then Return Nothing

            If bFCIsNad27 Then
                pPoint = pLatLon.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27)
            Else
                pPoint = pLatLon.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
            End If

            ProjectGeomToFC(pPoint, FC)

            Return pPoint

        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Sets the ByRef flag to whether the class's geographic datum is NAD27, and returns whether
    ''' that could be determined at all. Callers must check the return value before trusting the
    ''' flag. An unknown spatial reference fails the conversion to a geographic system, which is
    ''' caught and returns False.
    ''' </summary>
    Private Function FCIsNAD27(ByRef FC As IFeatureClass, ByRef bFCIsNAD27 As Boolean) As Boolean

        Try

            Dim pProjCoordSys As IProjectedCoordinateSystem
            Dim pCS As ISpatialReference
            Dim pGeoCS As IGeographicCoordinateSystem
            Dim pDatum As IDatum
            Dim pGeoDataset As IGeoDataset
            pGeoDataset = FC

            'Get the datum of the shapefile coordinate system

            pCS = pGeoDataset.SpatialReference
            ' A projected system stores its datum on its underlying geographic system. Otherwise
            ' the spatial reference is treated directly as geographic.
            If TypeOf pCS Is IProjectedCoordinateSystem Then
                pProjCoordSys = pCS
                pGeoCS = pProjCoordSys.GeographicCoordinateSystem
            Else
                pGeoCS = pCS
            End If

            ' Only the datum's factory code is compared. Any other datum leaves the flag False,
            ' and callers then read and write the coordinates as WGS84.
            pDatum = pGeoCS.Datum

            'Expected shapefile datum is NAD27
            bFCIsNAD27 = (pDatum.FactoryCode = 6267)

            Return True

        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try

    End Function

End Class
