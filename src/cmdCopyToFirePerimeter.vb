' Provides an ArcMap command that copies selected polygons into the FIMT fire perimeter layer and
' builds perimeter sector features from each copy. Enabled turns the button on only during an edit
' session with a FIMT workspace, an editable FirePerimeter layer, polygon features and a non-empty
' map selection. OnCreate must run first because it stores the application hook and the editor
' that OnClick relies on. OnClick writes the copies and their sectors inside one edit operation,
' so a single undo reverts them together, and it aborts that operation if anything throws. Text
' comparison mode makes the string equality checks here case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor

Public NotInheritable Class cmdCopyToFirePerimeter : Inherits BaseCommand

    Private Const TOOL_NAME As String = "Copy to Fire Polygon Layer"
    Private Const TOOL_MSG As String = "Copy selected polygons from any layer into the FIMT fire perimeter layer."

#Region "Class Constructor"
    Public Sub New()
        m_caption = TOOL_NAME
        m_message = TOOL_MSG
        m_toolTip = TOOL_NAME
        m_name = "FIMTEditingNET_CopyToFirePerimeter"

        Try
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "Copy to Fire Polygon Layer Invalid Bitmap")
        End Try

    End Sub
#End Region

    'Things to check:
    ' 1) Layer is editable (current).
    ' 2) Selection is greater than zero.
    ' 3) Right layer? have to check metadata? No.
    ' 4) Polygons selected.
    ' 5) Editing has been started on this layer.

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim lEnabled As Boolean = True
                Dim current As clsFIMTLayerInfo

                ' Each check runs only if the previous one passed, so the session and workspace
                ' tests skip the layer lookups when they fail.
                If lEnabled Then lEnabled = EditInProgress(m_pApp)
                If lEnabled Then lEnabled = HasFimtWorkspace()
                If lEnabled Then
                    current = GetFIMTLayerInfo(m_pApp, "FirePerimeter")

                    ' If no FirePerimeter layer info is found, the command is disabled at once
                    ' rather than reaching the null-layer check below.
                    If current Is Nothing Then Return False

                    If lEnabled Then lEnabled = Not current.CurrentLayer Is Nothing
                    If lEnabled Then lEnabled = LayerIsEditable(current.CurrentLayer)
                    ' The selected features must be polygons, because the copies go into a polygon
                    ' perimeter layer.
                    If lEnabled Then lEnabled = IsRightFeatureType(mMxApp, esriGeometryType.esriGeometryPolygon)
                    ' An empty selection in the focus map keeps the command disabled, so OnClick
                    ' normally has at least one feature to copy.
                    If lEnabled Then lEnabled = GetFocusMap(mMxApp).SelectionCount > 0

                End If

                current = Nothing
                Return lEnabled
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

#Region "Overridden Class Methods"

    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' A null hook leaves m_enabled untouched, and only an ArcMap application hook sets it to
        ' True.
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

        'Disable if it is not ArcMap
        Try
            ' The same hook is held through two interfaces: the framework application for layer
            ' and edit checks, and the ArcMap application for map and selection access.
            m_pApp = hook
            mMxApp = hook

            mEditor = GetEditor()

        Catch ex As Exception
            ' On failure the application reference is cleared and the error is logged instead of
            ' raised.
            m_pApp = Nothing
            LogError(ex.ToString)
        End Try
    End Sub
    Private mMxApp As IMxApplication
    Private mEditor As IEditor
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication

    Protected Overrides Sub Finalize()
        Try
            m_pApp = Nothing
            mMxApp = Nothing
            mEditor = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            MyBase.Finalize()
        End Try
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub OnClick()
        Dim lEditOn As Boolean = False

        Try
            'source layer
            Dim copyFromLayer As IFeatureLayer = Nothing
            ' The FirePerimeter layer is passed to CopySelFeatures, and its selection is later
            ' replaced with the new copies.
            Dim findLayer As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
            copyFromLayer = findLayer.CurrentLayer

            'Metadata
            Dim siteInfo As IIncidentInfo = GetIncidentInfo()

            'Get the targetLayer before starting the edit operation.
            Dim targetLayer As IFeatureLayer = Nothing
            ' Sector features generated from each copied perimeter are written into the
            ' PerimeterSector layer.
            findLayer = GetFIMTLayerInfo(mMxApp, "PerimeterSector")
            targetLayer = findLayer.CurrentLayer

            Dim targetClass As IFeatureClass = targetLayer.FeatureClass
            EnableLargeFeatureEditing(targetClass)

            Dim nix As Integer
            ' The Label field index is looked up once and reused for every sector feature;
            ' FindField returns -1 if the class has no such field.
            nix = targetClass.FindField("Label")

            ' lEditOn records that an operation is open, so the Catch block aborts only an
            ' operation this method started.
            mEditor.StartOperation()
            lEditOn = True

            'Copy selected polygons from the any polygon layer to the FirePerimeter Layer
            Dim targetSelSet As ISet = Nothing
            targetSelSet = CopySelFeatures(mMxApp, mEditor, copyFromLayer)

            Dim polylinetargets As ISet = Nothing

            targetSelSet.Reset()
            Dim targetFeat As IFeature = targetSelSet.Next

            Dim TargetFeatMetadata As clsFIMTMetadataNET

            ' Metadata is read from the first copied feature only. That one object, with its
            ' capture date, time and filled-in blanks, is then saved onto every copy and every
            ' sector.
            TargetFeatMetadata = New clsFIMTMetadataNET
            TargetFeatMetadata.GetFeatureMetaData(targetFeat)
            TargetFeatMetadata.CaptureDate = Today
            ' Capture time is stored as a four-digit 24-hour string; for example, 14:05 becomes
            ' "1405".
            TargetFeatMetadata.CaptureTime = Now.ToString("HHmm")

            'Preserve existing data.  Populate empty or null strings
            If IsDBNull(TargetFeatMetadata.Agency) Or TargetFeatMetadata.Agency = "" Then _
                        TargetFeatMetadata.Agency = siteInfo.IncidentAgency
            If IsDBNull(TargetFeatMetadata.Contact) Or TargetFeatMetadata.Contact = "" Then _
                        TargetFeatMetadata.Contact = siteInfo.IncidentContact
            If IsDBNull(TargetFeatMetadata.Phone) Or TargetFeatMetadata.Phone = "" Then _
                        TargetFeatMetadata.Phone = siteInfo.IncidentPhone
            If IsDBNull(TargetFeatMetadata.Email) Or TargetFeatMetadata.Email = "" Then _
                        TargetFeatMetadata.Email = siteInfo.IncidentEmail
            If IsDBNull(TargetFeatMetadata.Comments) Or TargetFeatMetadata.Comments = "" Then _
                        TargetFeatMetadata.Comments = siteInfo.IncidentComments

            Dim perimFeatlineTargets As IFeature

            Do Until targetFeat Is Nothing

                ' Each copy is saved with the shared metadata and stored before any sectors are
                ' generated from it.
                TargetFeatMetadata.SaveMetadata(targetFeat)
                targetFeat.Store()

                Dim tempUnitAssignment As clsUnitAssignmentDH
                tempUnitAssignment = New clsUnitAssignmentDH
                ' The unit assignment read from this perimeter feature is written onto each of its
                ' sectors below.
                tempUnitAssignment.GetFeatureAssignment(GetFIMTWorkspace(), targetFeat)

                ' The returned set holds the sector features in targetLayer for this perimeter,
                ' and it is reset before iterating.
                polylinetargets = FirePerimeterToSectorSet(targetFeat, targetLayer)

                polylinetargets.Reset()
                perimFeatlineTargets = polylinetargets.Next
                Do Until perimFeatlineTargets Is Nothing
                    ' Every new sector starts with a blank label, using the index found before the
                    ' operation began.
                    perimFeatlineTargets.Value(nix) = ""

                    TargetFeatMetadata.SaveMetadata(perimFeatlineTargets)
                    tempUnitAssignment.SetUpdateTrue()
                    tempUnitAssignment.SaveFeatureAssignment(perimFeatlineTargets)
                    perimFeatlineTargets.Store()
                    perimFeatlineTargets = polylinetargets.Next

                Loop
                targetFeat = targetSelSet.Next
            Loop

            ' Closing the operation records all copies and sectors as one undoable step named
            ' after the tool.
            mEditor.StopOperation(TOOL_NAME)
            lEditOn = False

            ' Spatial indices are recalculated only after every feature has been stored and the
            ' operation is closed.
            RecalculateSpatialIndices()

            ' When at least one copy exists, the FirePerimeter selection is replaced with just the
            ' new features.
            If targetSelSet.Count > 0 Then

                'clear selection
                Dim selFeats As IFeatureSelection = copyFromLayer
                selFeats.Clear()

                targetSelSet.Reset()
                targetFeat = targetSelSet.Next
                Do While Not targetFeat Is Nothing
                    selFeats.Add(targetFeat)
                    targetFeat = targetSelSet.Next
                Loop
                ' Both the layer and the map raise selection-changed, so views and other tools
                ' pick up the new selection.
                selFeats.SelectionChanged()

                Dim selEvents As ISelectionEvents = mEditor.Map
                selEvents.SelectionChanged()


                Dim pCopyToFirePerimeter As New cmdChangePerimAttributes

                ' The perimeter attribute dialog opens after the selection already holds the new
                ' copies.
                pCopyToFirePerimeter.OpenAttributeDialog()
            End If

            copyFromLayer = Nothing
            targetLayer = Nothing
            targetSelSet = Nothing
            polylinetargets = Nothing

        Catch ex As Exception
            ' Aborting the open operation rolls back every copy and sector written before the
            ' failure.
            If lEditOn AndAlso Not mEditor Is Nothing Then mEditor.AbortOperation()
            LogError(ex.ToString)

        End Try

    End Sub


#End Region

End Class
