' Merges two or more selected FireLine features whose ends are snapped together into one new
' feature. Enabled allows this only in an edit session on a FIMT workspace, with an editable
' FireLine layer holding at least two selected features. OnClick first proves the selection forms
' a connected chain by counting endpoint contacts. It then asks the user through frmFirelineType
' for type, label, width, metadata and unit assignment. It unions the simplified shapes, creates
' the new feature and deletes the originals inside one editor operation, then selects the result
' and refreshes the view; an error after the operation starts aborts it.
Option Explicit On
Imports System
Imports System.Drawing
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF
Imports System.Diagnostics


Public NotInheritable Class cmdJoinFireLines
    Inherits BaseCommand

    Private Const TOOL_NAME As String = "Join Firelines"

    Private m_application As IApplication
    Dim mMxApp As IMxApplication
    Dim mEditor As IEditor

    '    Constructor
    Public Sub New()
        MyBase.m_caption = TOOL_NAME
        MyBase.m_message = "Merge two or more contiguous FIMT firelines into one."
        MyBase.m_toolTip = TOOL_NAME
        MyBase.m_name = "FIMTEditingNET_JoinFirelines"
        Try
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Join Firelines Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        Try

            If Not hook Is Nothing Then

                ' The implicit conversion raises an error for a hook that is not an IApplication,
                ' and the Catch below logs it.
                m_application = hook
                ' g_App is shared across commands, so only the first one created sets it.
                If g_App Is Nothing Then g_App = m_application

                If TypeOf hook Is IMxApplication Then
                    m_enabled = True
                Else
                    m_enabled = False
                End If
            End If

            mMxApp = hook
            mEditor = GetEditor()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub


    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bEnabled As Boolean

                ' Starts from m_enabled set in OnCreate; each later check runs only while the
                ' earlier ones have passed.
                bEnabled = MyBase.Enabled

                If bEnabled Then

                    bEnabled = EditInProgress(mMxApp)
                End If

                If bEnabled Then

                    bEnabled = HasFimtWorkspace()
                End If

                If bEnabled Then

                    Dim LayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")

                    If (LayerInfo Is Nothing) Then
                        Return False
                    End If


                    bEnabled = ((Not (LayerInfo.CurrentLayer) Is Nothing))

                    If (bEnabled) Then bEnabled = LayerIsEditable(LayerInfo.CurrentLayer)

                    ' Joining needs at least two selected firelines, so a single selected feature
                    ' keeps the button disabled.
                    If (bEnabled) Then bEnabled = (LayerSelectionCount(LayerInfo.CurrentLayer) >= 2)

                    If (bEnabled) Then bEnabled = IsRightFeatureType(mMxApp, enumFimtIdLayer.FireLine)

                End If
                Return bEnabled
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try

        End Get
    End Property

    Public Overrides Sub OnClick()

        Dim bEditOpInProgress As Boolean
        Dim FireLayer As IFeatureLayer = Nothing
        Dim FeatureSelection As IFeatureSelection
        Dim SelectionSet As ISelectionSet
        Dim FireLineFeature As IFeature
        Dim FireLineFeatureB As IFeature
        Dim FeatureCursor As IFeatureCursor = Nothing
        Dim FeatureCursorB As IFeatureCursor = Nothing
        Dim FireFeatureClass As IFeatureClass
        Dim iErrorFeatureCount As Short
        Dim iFeatureCount As Short
        Dim iExpectedErrorFeatureCount As Short
        Dim bContiguous As Boolean
        Dim Ipggeom1 As IGeometry
        Dim pFromPoint As IProximityOperator
        Dim pToPoint As IProximityOperator
        Dim FireLineFeatureB_geom As IGeometry
        Dim dist As Double
        Dim StShape As IPolyline
        Dim theMxDoc As IMxDocument
        Dim aApp As IApplication
        Dim NewFirelineFeature1 As IFeature
        Dim FeatureEdit As IRowSubtypes
        Dim i As Short
        Dim iFirelineType As Integer
        Dim iFirelineType_Index As Integer
        Dim iFirelineWidth_Index As Integer
        Dim iFirelineWidthUnits_Index As Integer
        Dim bMsg As String
        Dim sFirelineType As String
        Dim sFeature_Label As String
        Dim sFeature_Width As String
        Dim oMetaData As clsFIMTMetadataNET
        Dim IncidentInfo As IIncidentInfo
        Dim pSelectionEventsNew As ISelectionEvents
        Dim topoOp3 As ITopologicalOperator3


        Try
            ' Get ptr to active layer, validate its a Linear fire layer selectable and editable
            FireLayer = Nothing
            FeatureCursor = Nothing
            FeatureCursorB = Nothing

            Dim LayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
            ' Uses the layer currently registered as FireLine; with none, the click does nothing.
            FireLayer = LayerInfo.CurrentLayer

            If FireLayer Is Nothing Then Exit Sub
            ' Only have to worry about the left over calls below on NON transactional disconnected edit sessions
            Using Genie As New ComReleaser

                FireFeatureClass = FireLayer.FeatureClass
                EnableLargeFeatureEditing(FireFeatureClass)
                ' Get ptr to the selected feature or features

                FeatureSelection = FireLayer
                SelectionSet = FeatureSelection.SelectionSet
                FeatureCursor = Nothing
                ' A Nothing filter returns every selected row, and recycling False gives a
                ' separate feature object for each row, so each returned feature stays valid after
                ' the next fetch.
                SelectionSet.Search(Nothing, False, FeatureCursor)
                ' The ComReleaser frees this cursor when the Using block ends, including on an
                ' early Exit Sub.
                Genie.ManageLifetime(FeatureCursor)
                '  Now loop thru selected FireLine features to determine if they are contiguous
                iErrorFeatureCount = 0
                iFeatureCount = 0
                bContiguous = False

                FireLineFeature = FeatureCursor.NextFeature
                Do While (Not FireLineFeature Is Nothing)
                    iFeatureCount = iFeatureCount + 1

                    ' ShapeCopy gives an independent geometry. The cast to IPolyline on the next
                    ' line needs a polyline shape; any other shape type raises an error that the
                    ' Catch logs.
                    Ipggeom1 = FireLineFeature.ShapeCopy

                    StShape = Ipggeom1
                    pFromPoint = StShape.FromPoint
                    pToPoint = StShape.ToPoint
                    '  Do inner selection loop
                    FeatureCursorB = Nothing
                    ' A fresh cursor over the same selection is opened for each outer feature and
                    ' released after the inner loop, so every ordered pair of distinct features is
                    ' compared.
                    SelectionSet.Search(Nothing, False, FeatureCursorB)

                    FireLineFeatureB = FeatureCursorB.NextFeature

                    Do While Not FireLineFeatureB Is Nothing
                        ' Make sure we are not comparing same features (i.e. the outer 'for loop')
                        If (FireLineFeature.OID <> FireLineFeatureB.OID) Then

                            bContiguous = False
                            FireLineFeatureB_geom = FireLineFeatureB.ShapeCopy

                            ' The distance must be exactly zero, so ends must be snapped: a gap of
                            ' any size leaves the pair uncounted. The point may touch B anywhere
                            ' along it, not only at B's ends.
                            dist = pFromPoint.ReturnDistance(FireLineFeatureB_geom)

                            If dist = 0 Then
                                bContiguous = True
                            End If

                            If Not bContiguous Then

                                dist = pToPoint.ReturnDistance(FireLineFeatureB_geom)
                                If dist = 0 Then
                                    bContiguous = True
                                End If
                            End If
                            ' We've found a contiguous line, increment the error count
                            If bContiguous Then
                                ' Counted at most once per ordered pair, even when both ends of
                                ' the outer line touch B.
                                iErrorFeatureCount = iErrorFeatureCount + 1
                            End If

                        End If

                        FireLineFeatureB = FeatureCursorB.NextFeature

                    Loop

                    ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(FeatureCursorB)

                    FireLineFeature = FeatureCursor.NextFeature

                Loop

                ' A chain of n lines has n-1 joints, each seen from both sides, so the expected
                ' count is 2*(n-1). Example: A-B-C gives pairs (A,B),(B,A),(B,C),(C,B) = 4 =
                ' 2*(3-1). Two separate lines give 0 instead of 2, and a closed ring of three
                ' gives 6 instead of 4, so both are rejected.
                iExpectedErrorFeatureCount = 0
                For i = 2 To iFeatureCount
                    iExpectedErrorFeatureCount = iExpectedErrorFeatureCount + 2
                Next

                bMsg = "The selected Firelines are not" & vbNewLine
                bMsg = bMsg & "contiguous and cannot be joined."
                bMsg = bMsg & vbNewLine & "Please make sure the lines are snapped."
                ' The check runs before any dialog or edit, so a failed selection changes nothing.
                If (iErrorFeatureCount <> iExpectedErrorFeatureCount) Then
                    MsgBox(bMsg, MsgBoxStyle.Information, TOOL_NAME)
                    Exit Sub
                End If

                IncidentInfo = GetIncidentInfo()
                '  Now ask the user to enter a feature type
                Dim fFirelineTypeFrom As New frmFirelineType

                fFirelineTypeFrom.Hide()
                fFirelineTypeFrom.Text = TOOL_NAME

                ' FindField returns -1 when the field is absent; the type list is then left unset
                ' and no type value is written to the new feature.
                iFirelineType_Index = FireFeatureClass.Fields.FindField("FLType")
                If iFirelineType_Index <> -1 Then
                    fFirelineTypeFrom.FirelineTypes = FireFeatureClass.Fields.Field(iFirelineType_Index).Domain
                    fFirelineTypeFrom.FirelineType = 0
                End If

                iFirelineWidthUnits_Index = FireFeatureClass.Fields.FindField("LineWidthUnits")
                If iFirelineWidthUnits_Index <> -1 Then
                    fFirelineTypeFrom.UnitsOfMeasure = FireFeatureClass.Fields.Field(iFirelineWidthUnits_Index).Domain
                    fFirelineTypeFrom.UnitOfMeasure = 0
                End If

                oMetaData = New clsFIMTMetadataNET

                oMetaData.IncidentWorkspace = GetFIMTWorkspace()

                fFirelineTypeFrom.FireMetadata = oMetaData

                oMetaData.CaptureDate = Today

                ' Capture time is local 24-hour hours and minutes, so for example 2:35 PM becomes
                ' "1435".
                oMetaData.CaptureTime = Now.ToString("HHmm")

                oMetaData.Agency = IncidentInfo.IncidentAgency
                oMetaData.Contact = IncidentInfo.IncidentContact
                oMetaData.Phone = IncidentInfo.IncidentPhone
                oMetaData.Email = IncidentInfo.IncidentEmail
                oMetaData.Comments = IncidentInfo.IncidentComments
                '  Add feature assignment capability
                Dim oFeatureAssignA As New clsUnitAssignmentDH

                ' The assignment object is only filled by the dialog here; it is saved onto the
                ' new feature later.
                oFeatureAssignA.Workspace = GetFIMTWorkspace()

                fFirelineTypeFrom.UnitA = oFeatureAssignA

                fFirelineTypeFrom.mMxApp = mMxApp
                ' Tell the dialog that a new feature is being created and its attributes will be eventually saved
                fFirelineTypeFrom.m_bCreateNewFeature = True

                ' The modal dialog blocks until the user confirms or cancels.
                fFirelineTypeFrom.ShowDialog()

                ' Cancelling exits before StartOperation, so no feature has been edited and no
                ' abort is needed.
                If fFirelineTypeFrom.Cancelled = True Then
                    fFirelineTypeFrom.Close()
                    fFirelineTypeFrom.Dispose()
                    fFirelineTypeFrom = Nothing
                    Exit Sub
                End If

                ' Copies the dialog's choices into locals before the form is closed and disposed.
                sFirelineType = fFirelineTypeFrom.FirelineType
                sFeature_Label = fFirelineTypeFrom.Feature_Label
                sFeature_Width = fFirelineTypeFrom.Feature_Width
                '  Close without saving new default settings

                fFirelineTypeFrom.Close()
                fFirelineTypeFrom.Dispose()
                fFirelineTypeFrom = Nothing

                ' Now create the new "joined" Fire Line
                SelectionSet.Search(Nothing, False, FeatureCursor)

                ' Reopens the selection; the first feature's shape seeds the union and the loop
                ' below adds the rest.
                FireLineFeature = FeatureCursor.NextFeature

                Ipggeom1 = FireLineFeature.ShapeCopy
                ' Simplify the "result" geometry
                topoOp3 = Ipggeom1
                ' Clearing IsKnownSimple makes Simplify actually run instead of trusting the flag.
                topoOp3.IsKnownSimple = False
                topoOp3.Simplify()

                FireLineFeatureB = FeatureCursor.NextFeature
                Do While (Not FireLineFeatureB Is Nothing)

                    FireLineFeatureB_geom = FireLineFeatureB.ShapeCopy
                    ' Simplify the "target" geometries before the union
                    topoOp3 = FireLineFeatureB_geom
                    topoOp3.IsKnownSimple = False
                    topoOp3.Simplify()
                    ' Each simplified shape is unioned onto the running result, so after the loop
                    ' Ipggeom1 holds all selected lines.
                    Ipggeom1 = topoOp3.Union(Ipggeom1)

                    FireLineFeatureB = FeatureCursor.NextFeature
                Loop
                ' Simplify the "result" geometry
                topoOp3 = Ipggeom1
                topoOp3.IsKnownSimple = False
                topoOp3.Simplify()

                ' The operation opens only after every check and the dialog. The flag tells the
                ' Catch whether AbortOperation is needed.
                mEditor.StartOperation()
                bEditOpInProgress = True
                ' Create a  new feature in the FireLine layer
                NewFirelineFeature1 = FireFeatureClass.CreateFeature()

                FeatureEdit = NewFirelineFeature1
                ' Defaults are set first so that fields not written below keep their class
                ' defaults.
                FeatureEdit.InitDefaultValues()

                NewFirelineFeature1.Shape = Ipggeom1
                ' Set the proper FireLineType field value
                If iFirelineType_Index <> -1 Then
                    NewFirelineFeature1.Value(iFirelineType_Index) = sFirelineType
                End If
                '  Label
                iFirelineType = NewFirelineFeature1.Fields.FindField("Label")
                If iFirelineType <> -1 Then
                    NewFirelineFeature1.Value(iFirelineType) = sFeature_Label
                End If
                '  Line width
                iFirelineWidth_Index = NewFirelineFeature1.Fields.FindField("LineWidth")

                If iFirelineWidth_Index <> -1 Then
                    ' A non-numeric width is skipped and the default stays. For example "12.5"
                    ' stores 12.5, while "" or "wide" stores nothing.
                    If IsNumeric(sFeature_Width) Then
                        NewFirelineFeature1.Value(iFirelineWidth_Index) = CDbl(sFeature_Width)
                    End If

                End If
                ' Metadata and unit assignment are applied to the new feature before Store, inside
                ' the same operation.
                oMetaData.SaveMetadata(NewFirelineFeature1)
                oFeatureAssignA.SaveFeatureAssignment(NewFirelineFeature1)
                '  Delete the original firelines, they are merged into the "new" fireline
                SelectionSet.Search(Nothing, False, FeatureCursor)

                FireLineFeature = FeatureCursor.NextFeature

                Do While (Not FireLineFeature Is Nothing)

                    ' The selection set still holds only the original features, because the new
                    ' one is not selected until after the operation; all of them are deleted.
                    FireLineFeature.Delete()
                    FireLineFeature = FeatureCursor.NextFeature
                Loop

                NewFirelineFeature1.Store()

                ' Creation and deletions close as one undoable step labelled with the tool name.
                mEditor.StopOperation(TOOL_NAME)
                bEditOpInProgress = False
                '  Finally select the new "Joined Fire Line"
                FeatureSelection = FireLayer
                ' Replaces the old selection, whose features were deleted, with the joined line.
                FeatureSelection.Clear()
                FeatureSelection.Add(NewFirelineFeature1)
                FeatureSelection.SelectionChanged()
                ' Update any other selection listeners
                pSelectionEventsNew = mEditor.Map
                ' Raising the map's event notifies selection listeners beyond this layer.
                pSelectionEventsNew.SelectionChanged()

            End Using

            ' Runs after the Using block has released the cursors.
            RecalculateSpatialIndices()

            aApp = mMxApp
            theMxDoc = aApp.Document
            theMxDoc.ActiveView.Refresh()
            aApp = Nothing
            theMxDoc = Nothing
            FireLayer = Nothing

        Catch ex As Exception
            ' Aborting rolls back the new feature and any deletes made so far within the
            ' operation.
            If ((Not (mEditor) Is Nothing)) Then
                If (bEditOpInProgress) Then
                    mEditor.AbortOperation()
                End If
            End If
            LogError(ex.ToString)
        End Try

    End Sub


End Class
