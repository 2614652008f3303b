' Lets the user turn the currently selected map features into new fire points in the current FIMT
' incident, and add an AnnoPoints label for each one. OnClick chooses between two paths. If the
' source layer is a shapefile or geodatabase in FIMT format, CopyFIMTFeatures maps attributes
' field by field. Otherwise CopyNONFIMTFeatures collects attributes from a modal dialog, copies
' the geometry through CopySelFeatures2, and then writes the dialog values onto each copy. mMXApp
' and mEditor are set in OnCreate, and every path uses them, so OnCreate must run before Enabled
' or OnClick. Edits run inside editor operations, which are aborted when an exception occurs.
Option Compare Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Catalog
Imports System.Windows.Forms
Imports ESRI.ArcGIS.CatalogUI


Public NotInheritable Class cmdCopyToFirePoints
    Inherits BaseCommand

    Private mApp2 As IApplication
    Private mMXApp As IMxApplication
    Private mEditor As IEditor
    Private mEditor2 As IEditor

    ''' <summary>
    ''' -9 means the fire point type has not been read yet. CopyNONFIMTFeatures fills it from the
    ''' PTType field default on the first call, and the same instance keeps that value on later
    ''' clicks.
    ''' </summary>
    Private mlTypeCode As Integer = -9
    Const TOOL_NAME As String = "Copy to Firepoints"

    Public Sub New()

        m_caption = TOOL_NAME
        m_message = "Copy selected point features to make new firepoints in the current FIMT incident."
        m_toolTip = TOOL_NAME
        m_name = "FIMTEditingNET_CopyFirePoints"

        Try

        Catch ex As System.Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Copy to Firepoints Invalid Bitmap")
        End Try

    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim bEnable As Boolean
            Dim lSelectedCount As Integer
            Dim pLayerInfo As clsFIMTLayerInfo

            Try
                bEnable = True
                lSelectedCount = 0 'number of Points selected

                ' Each check runs only if all earlier ones passed, so the later map and selection
                ' queries are skipped when no edit session or FIMT workspace exists.
                If bEnable Then bEnable = modCom_Editing.EditInProgress(mMXApp)
                If bEnable Then bEnable = modCom_Extension.HasFimtWorkspace()
                If bEnable Then
                    pLayerInfo = modCom_Mx.GetFIMTLayerInfo(mMXApp, "FirePoint")
                    If pLayerInfo Is Nothing Then Return False
                    bEnable = (pLayerInfo.CurrentLayer IsNot Nothing)
                    If bEnable Then bEnable = modCom_Mx.LayerIsEditable(pLayerInfo.CurrentLayer)
                    If bEnable Then bEnable = (GetFocusMap(mMXApp).SelectionCount > 0)
                    ' This gates on the selection containing points, not just any selected
                    ' features, because both copy paths build fire points from it.
                    If bEnable Then bEnable = SelectionHasPoints(lSelectedCount, mMXApp)
                End If

                Return bEnable

            Catch ex As System.Exception
                modCom_Extension.LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' When hook is Nothing, m_enabled keeps its base value rather than being set either way.
        If Not hook Is Nothing Then
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

        Try
            ' DirectCast throws when hook is not an IApplication. The Catch logs it, and both
            ' mMXApp and mEditor stay unset.
            mApp2 = DirectCast(hook, IApplication)
            ' A hook that is not an IMxApplication leaves mMXApp Nothing.
            mMXApp = TryCast(hook, IMxApplication)
            mEditor = modCom_Editing.GetEditor()

        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)

        End Try

    End Sub

    Protected Overrides Sub Finalize()

        Try
            ' clean memory
            mApp2 = Nothing
            mMXApp = Nothing
            mEditor = Nothing
            mEditor2 = Nothing


        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

        MyBase.Finalize()

    End Sub

    Public Overrides Sub OnClick()


        Dim pApplication As IApplication
        Dim pMxDoc As IMxDocument
        Dim pMap As IMap
        Dim pFIMTLayerInfo As clsFIMTLayerInfo
        Dim pTargetLayer As IFeatureLayer
        Dim pIncidentInfo As IIncidentInfo
        Dim pFirePointFC As IFeatureClass
        Dim sSourceLayType As String


        Try

            pApplication = DirectCast(mMXApp, IApplication)
            pMxDoc = DirectCast(pApplication.Document, IMxDocument)
            pMap = GetFocusMap(mMXApp)
            pIncidentInfo = GetIncidentInfo()
            ' The FireLayer info is not checked for Nothing here, because Enabled already returned
            ' False in that case. If it is Nothing anyway, the next line throws and the Catch only
            ' logs the error.
            pFIMTLayerInfo = modCom_Mx.GetFIMTLayerInfo(mMXApp, "FirePoint")

            pTargetLayer = Nothing
            pTargetLayer = pFIMTLayerInfo.CurrentLayer
            pFirePointFC = pTargetLayer.FeatureClass
            sSourceLayType = modCopySelFeatures.GetSourceLayType(mMXApp)


            ' Option Compare Text and CompareMethod.Text make both substring tests
            ' case-insensitive. Only a source typed as a shapefile or geodatabase that also passes
            ' the IsFIMTLayer check takes the attribute-mapping path. Anything else goes through
            ' the dialog path.
            If (InStr(sSourceLayType, "Shapefile", CompareMethod.Text) > 0 Or InStr(sSourceLayType, "Geodatabase", CompareMethod.Text) > 0) AndAlso IsFIMTLayer(mMXApp, 35, pFirePointFC) Then
                CopyFIMTFeatures(pFirePointFC, pMap, pIncidentInfo, pFIMTLayerInfo)
            Else
                CopyNONFIMTFeatures(pFirePointFC, pMap, pIncidentInfo, pFIMTLayerInfo, mMXApp)
            End If

            pTargetLayer = Nothing
            Dim pActiveView As IActiveView
            pActiveView = pMap
            ' The focus map is refreshed whichever path ran, and whether or not it succeeded, so
            ' the new points and labels are drawn.
            pActiveView.Refresh()

        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Inserts one fire point per selected feature inside a single edit operation, then adds one
    ''' AnnoPoints label per feature after that operation ends. Returns False without editing when
    ''' any argument is Nothing; any failure returns False and aborts the operation if still open.
    ''' </summary>
    Private Function CopyFIMTFeatures(ByVal pFirePointFC As IFeatureClass,
                                      ByVal pMap As IMap,
                                      ByVal pIncidentInfo As IIncidentInfo,
                                      ByVal pFIMTLayerInfo As clsFIMTLayerInfo) As Boolean

        Dim pTargetLayer As IFeatureLayer
        Dim pFeatureFieldInfo As clsFIMTFieldInfo
        Dim pEnumFeature As IEnumFeature
        Dim pFeature As IFeature
        Dim pNewFeature As IFeature
        Dim pTargetFB As IFeatureBuffer
        Dim pFeatureCursor As IFeatureCursor
        Dim pTargetFields As IFields
        Dim pTargetField As IField
        Dim pObjectValue As Object
        Dim pSelectionSet As ISelection
        Dim szMsg As String
        Dim sLabel As String
        Dim pGeo As IGeometry
        Dim i As Integer, lRecordCount As Integer, N As Integer
        Dim bInOperation As Boolean

        Try

            If pFirePointFC Is Nothing Then Return False
            If pMap Is Nothing Then Return False
            If pIncidentInfo Is Nothing Then Return False
            If pFIMTLayerInfo Is Nothing Then Return False

            pTargetFB = Nothing
            pFeatureCursor = Nothing
            pTargetLayer = Nothing
            pTargetFB = Nothing
            szMsg = "Source FIREPOINT attributes are in FIMT Format."
            ' The map's feature selection can be enumerated as IEnumFeature, so the same object is
            ' walked twice: once to insert fire points and once to add labels.
            pSelectionSet = pMap.FeatureSelection
            pEnumFeature = pSelectionSet
            mEditor.StartOperation()
            bInOperation = True

            pEnumFeature.Reset()
            pFeature = pEnumFeature.Next()

            ' loop to create a new point feature for each selected Incident Point
            lRecordCount = 0
            pFeatureCursor = Nothing
            Using pReleaser As New ESRI.ArcGIS.ADF.ComReleaser

                While Not pFeature Is Nothing

                    ' create feature buffer for firepoint featureclass
                    pTargetFB = pFirePointFC.CreateFeatureBuffer()

                    ' create insert cursor
                    pFeatureCursor = pFirePointFC.Insert(True)
                    pReleaser.ManageLifetime(pFeatureCursor)

                    pNewFeature = DirectCast(pTargetFB, IFeature)

                    ' iterate through target feature fields to populate attribute values
                    pTargetFields = pNewFeature.Fields
                    i = 0

                    For i = 0 To pTargetFields.FieldCount - 1
                        pTargetField = pTargetFields.Field(i)
                        ' The geometry field gets the source shape projected into the incident
                        ' spatial reference. OID and blob fields are left for the geodatabase.
                        If pTargetField.Type = esriFieldType.esriFieldTypeGeometry Then
                            pNewFeature.Shape = modCopySelFeatures.ProjectInFeature(pIncidentInfo.IncidentSpatialRef, pFeature)

                        ElseIf Not pTargetField.Type = esriFieldType.esriFieldTypeOID And Not pTargetField.Type = esriFieldType.esriFieldTypeBlob Then

                            ' get source attribute value and set corresponding target field value
                            pFeatureFieldInfo = modCom_Mx.GetFIMTFieldInfo(mMXApp, pTargetField.Name)

                            ' A target field with no FIMT field info, or whose mapped value comes
                            ' back Nothing, keeps the buffer's initial value.
                            If Not pFeatureFieldInfo Is Nothing Then

                                pObjectValue = modCopySelFeatures.GetFIMTFieldValue(pFeatureFieldInfo, pTargetField, pFeature, pIncidentInfo.IncidentWorkspace)

                                If Not pObjectValue Is Nothing Then
                                    pNewFeature.Value(i) = pObjectValue
                                End If
                            End If
                        End If
                    Next

                    ' insert the new feature buffer into the incident target featureclass
                    N = pFeatureCursor.InsertFeature(pTargetFB)

                    ' advance to next feature buffer
                    lRecordCount += 1

                    pFeature = pEnumFeature.Next()
                End While

                ' wrap up this edit operation
                If Not pFeatureCursor Is Nothing Then pFeatureCursor.Flush()
                ' The fire point operation is closed before any labels are written, so
                ' AppendAnnoFeatures runs outside it. If anything fails after this line,
                ' bInOperation is False and the inserted points are not aborted.
                mEditor.StopOperation(TOOL_NAME)
                bInOperation = False
                ' pFIMTLayerInfo now refers to the AnnoPoints layer, not the FirePoint layer
                ' passed in.
                pFIMTLayerInfo = GetFIMTLayerInfo(mMXApp, "AnnoPoints")
                pTargetLayer = pFIMTLayerInfo.CurrentLayer

                ' append anno features so that point labels appear on the map
                pEnumFeature.Reset()
                pFeature = pEnumFeature.Next()

                While Not pFeature Is Nothing

                    ' The label text is read from the source feature's Label field. A Null value
                    ' converts to an empty string.
                    sLabel = Convert.ToString(pFeature.Value(pFeature.Fields.FindField("Label")))

                    ' The label is placed at the same projected geometry the fire point received,
                    ' so the two line up.
                    pGeo = modCopySelFeatures.ProjectInFeature(pIncidentInfo.IncidentSpatialRef, pFeature)

                    AppendAnnoFeatures("AnnoPoints", 0.0#, mEditor, pGeo, sLabel)

                    pFeature = pEnumFeature.Next()
                End While
            End Using

            MsgBox(CStr(lRecordCount) & " feature(s) copied into FirePoint FeatureLayer." & vbCrLf & szMsg, MsgBoxStyle.Information, TOOL_NAME)

            pTargetLayer = Nothing
            pTargetFB = Nothing

            Return True

        Catch ex As System.Exception
            If bInOperation Then mEditor.AbortOperation()
            modCom_Extension.LogError(ex.ToString)
            Return False

        End Try

    End Function


    ''' <summary>
    ''' Asks for fire point attributes in a modal dialog, copies the selected features into the
    ''' FirePoint layer, then writes the dialog values, metadata and unit assignment onto each copy.
    ''' Each copy gets its own edit operation. Returns False on cancel, when the copy step fails, or
    ''' on any error. The Finally block disposes the dialog on every path.
    ''' </summary>
    Private Function CopyNONFIMTFeatures(ByVal pFirePointFC As IFeatureClass,
                                 ByVal pMap As IMap,
                                 ByVal pIncidentInfo As IIncidentInfo,
                                 ByVal pFIMTLayerInfo As clsFIMTLayerInfo, ByVal pMXApp As IMxApplication) As Boolean

        Dim pFirePointTypeField As Integer, j As Integer, i As Integer
        Dim pFirePointTypeDomain As ICodedValueDomain
        Dim pResultFeatureSet As ISet
        Dim pTargetFields As IFields
        Dim pTargetField As IField
        Dim pFireMetadata As clsFIMTMetadataNET
        Dim pTargetLayer As IFeatureLayer
        Dim pGeo As IGeometry
        Dim pFeature As IFeature
        Dim szMsg As String
        Dim pAttributesDialog As frmFPAttributes
        Dim pUnitA As clsUnitAssignmentDH

        Dim pRowSubtypes As IRowSubtypes
        Dim bInOperation As Boolean

        Try

            pResultFeatureSet = Nothing
            pAttributesDialog = Nothing
            pFireMetadata = New clsFIMTMetadataNET
            pUnitA = New clsUnitAssignmentDH

            ' populate firepoint type domain value
            pFirePointTypeField = pFirePointFC.FindField("PTType")
            pFirePointTypeDomain = Nothing
            j = 0 ' record count

            szMsg = "Source FIREPOINT attributes are in NON-FIMT Format."

            ' A missing PTType field is reported but does not stop the command. The dialog is then
            ' shown without the type list or a default type.
            If pFirePointTypeField = -1 Then
                MsgBox("The Firepoint Type field was not found in the Firepoint " & vbCrLf & "feature class.", MsgBoxStyle.Critical, TOOL_NAME)
            Else
                pFirePointTypeDomain = DirectCast(pFirePointFC.Fields.Field(pFirePointTypeField).Domain, ICodedValueDomain)
                ' CType converts the field's default value, so a PTType field without a numeric
                ' default would throw here.
                If mlTypeCode = -9 Then mlTypeCode = CType(pFirePointFC.Fields.Field(pFirePointTypeField).DefaultValue, Integer)
            End If

            ' instantiate firepoint attributes dialog
            pAttributesDialog = New frmFPAttributes
            pTargetLayer = Nothing

            With pAttributesDialog
                .Hide()

                ' populate dialog with form attributes
                .PointTime = Now.ToString("HHmm")
                .PointDate = Today
                .App = mMXApp

                If pFirePointTypeField <> -1 Then
                    .FirepointTypes = pFirePointTypeDomain
                    .FirepointType = mlTypeCode
                End If

                .PointAngle = "0"

                ' instantiate feature metadata class and set it's values
                pFireMetadata = New clsFIMTMetadataNET
                ' Capture date and time, and the incident's agency and contact details, are
                ' stamped into the metadata object that SaveMetadata later writes to each feature.
                pFireMetadata.IncidentWorkspace = modCom_Extension.GetFIMTWorkspace
                .FireMetadata = pFireMetadata
                pFireMetadata.CaptureDate = Today
                pFireMetadata.CaptureTime = Now.ToString("HHmm")
                pFireMetadata.Agency = pIncidentInfo.IncidentAgency
                pFireMetadata.Contact = pIncidentInfo.IncidentContact
                pFireMetadata.Phone = pIncidentInfo.IncidentPhone
                pFireMetadata.Email = pIncidentInfo.IncidentEmail
                pFireMetadata.Comments = pIncidentInfo.IncidentComments

                pAttributesDialog.UnitA = pUnitA
                pMXApp = Me.mMXApp
                pAttributesDialog.mMXApp = pMXApp

                pAttributesDialog.mCreateNewFeature = True

                .ShowDialog()

                ' On cancel, nothing has been edited yet. Returning here still runs Finally, which
                ' disposes the dialog.
                If .Cancelled Then Return False

                'set the fimt attibutes for the Selected fire points 
                pResultFeatureSet = Me.CopySelFeatures2(mMXApp, pFIMTLayerInfo.CurrentLayer)

                If pResultFeatureSet Is Nothing Then
                    Return False
                End If
                pResultFeatureSet.Reset()

                pFeature = DirectCast(pResultFeatureSet.Next(), IFeature)
                While Not pFeature Is Nothing

                    ' Each copied feature gets a separate operation, so an exception aborts only
                    ' the feature being processed. Features already stored stay in place.
                    mEditor.StartOperation()
                    bInOperation = True

                    pRowSubtypes = DirectCast(pFeature, IRowSubtypes)
                    ' Subtype default values are applied first. The Select Case below then
                    ' overwrites only the fields it names, and other fields keep whatever value
                    ' they end up with.
                    pRowSubtypes.InitDefaultValues()

                    ' populate target features attribute values
                    pTargetFields = pFeature.Fields
                    For i = 0 To pTargetFields.FieldCount - 1
                        pTargetField = pTargetFields.Field(i)
                        ' Option Compare Text makes these field-name matches case-insensitive, so
                        ' a field named "label" also matches "Label".
                        Select Case pTargetField.Name
                            Case "Label"
                                ' Label and PTType always come from the dialog. Each other named
                                ' field falls back when its Got flag is False: PointName and
                                ' PointSpeed to "", PointDate to today, PointTime to the current
                                ' "HHmm", and PointAngle to 0.
                                pFeature.Value(i) = .Label

                            Case "PTType"
                                pFeature.Value(i) = .FirepointType

                            Case "PointName"

                                If .GotPointName Then
                                    pFeature.Value(i) = .PointName
                                Else
                                    pFeature.Value(i) = ""
                                End If

                            Case "PointDate"

                                If .GotPointDate Then
                                    pFeature.Value(i) = .PointDate
                                Else
                                    pFeature.Value(i) = Today
                                End If

                            Case "PointTime"

                                If .GotPointTime Then
                                    pFeature.Value(i) = .PointTime
                                Else
                                    pFeature.Value(i) = Now.ToString("HHmm")
                                End If

                            Case "PointAngle"

                                If .GotPointAngle Then
                                    pFeature.Value(i) = .PointAngle
                                Else
                                    pFeature.Value(i) = 0
                                End If

                            Case "PointSpeed"

                                If .GotPointSpeed Then
                                    pFeature.Value(i) = .PointSpeed
                                Else
                                    pFeature.Value(i) = ""
                                End If
                        End Select
                    Next

                    pTargetField = Nothing
                    pTargetFields = Nothing
                    pFireMetadata.SaveMetadata(pFeature)

                    ' The update flag is set before SaveFeatureAssignment so the unit assignment
                    ' is written for this feature.
                    pUnitA.SetUpdateTrue()
                    pUnitA.SaveFeatureAssignment(pFeature)

                    'create the annotation label

                    pGeo = pFeature.Shape
                    ' The label layer is looked up in the map for the incident workspace. When it
                    ' is not found, the fire point is still saved, just without a label.
                    pTargetLayer = modCom_Mx.FindFIMTLayer(pMap, "AnnoPoints", pIncidentInfo.IncidentWorkspace)

                    ' Store runs before StopOperation so the attribute changes belong to this
                    ' feature's operation. The label is appended only after that operation closes.
                    pFeature.Store()
                    mEditor.StopOperation(TOOL_NAME)
                    bInOperation = False
                    If Not pTargetLayer Is Nothing Then
                        AppendAnnoFeatures("AnnoPoints", 0.0#, mEditor, pGeo, pAttributesDialog.Label)
                    End If


                    pFeature = DirectCast(pResultFeatureSet.Next(), IFeature)
                    ' j counts features that completed the full attribute, metadata and store
                    ' sequence, and it is the number reported to the user.
                    j = j + 1
                End While

            End With

            If Not pAttributesDialog Is Nothing Then pAttributesDialog.Close()
            pAttributesDialog = Nothing
            pMXApp = Nothing
            pFeature = Nothing
            pGeo = Nothing
            pFirePointTypeDomain = Nothing

            MsgBox(CStr(j) & " feature(s) copied into FirePoint FeatureLayer." & vbCrLf & szMsg, MsgBoxStyle.Information, TOOL_NAME)

            pResultFeatureSet = Nothing
            pTargetLayer = Nothing

            Return True

        Catch ex As System.Exception
            If bInOperation Then mEditor.AbortOperation()
            modCom_Extension.LogError(ex.ToString)

            Return False

        Finally
            If Not pAttributesDialog Is Nothing Then pAttributesDialog.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Copies each selected feature whose geometry type matches TargetLayer into TargetLayer's
    ''' class, inside one edit operation. It returns the set of stored new features, or Nothing on
    ''' error after aborting. On success it clears the map selection and refreshes the view.
    ''' </summary>
    Public Function CopySelFeatures2(ByRef MXApp As IMxApplication, ByRef TargetLayer As IFeatureLayer) As ESRI.ArcGIS.esriSystem.ISet


        Dim pApp As IApplication
        Dim pEditor As IEditor
        Dim pFeature As IFeature
        Dim pNewFeature As IFeature
        Dim pNewFeatureSet As ISet
        Dim pEnumFeature As IEnumFeature
        Dim pRowSubtypes As IRowSubtypes
        Dim pSelection As ISelection
        Dim pClone As IClone
        Dim pTargetClone As IClone
        Dim i As Integer
        Dim pFClass As IFeatureClass
        Dim pFClass2 As IFeatureClass
        Dim pGeoDS As IGeoDataset
        Dim pGeoDS2 As IGeoDataset
        Dim pGeom As IGeometry
        Dim pMap As IMap
        Dim pFrom As ISpatialReference
        Dim pTo As ISpatialReference
        Dim pMxDoc As IMxDocument
        Dim pProgress As IStepProgressor
        Dim pTypeCode As Integer
        Dim lShape As Integer
        Dim bHasSubtypes As Boolean
        Dim bInOperation As Boolean


        Try
            pNewFeatureSet = Nothing
            pProgress = Nothing

            pApp = DirectCast(MXApp, IApplication)
            ' The status bar progress bar runs from 0 to the map's selection count and steps once
            ' for each enumerated feature, including skipped ones.
            pProgress = pApp.StatusBar.ProgressBar
            pFClass = TargetLayer.FeatureClass
            lShape = pFClass.FindField(pFClass.ShapeFieldName)

            bHasSubtypes = LayerHasSubtypes(TargetLayer, pTypeCode)

            pGeoDS = DirectCast(pFClass, IGeoDataset)
            ' pFrom holds the target class's spatial reference, despite its name. It is cloned as
            ' an IClone so IsEqual can compare it with each source class's reference.
            pFrom = pGeoDS.SpatialReference
            pClone = DirectCast(pFrom, IClone)

            pMap = GetFocusMap(MXApp)
            With pProgress
                .MaxRange = pMap.SelectionCount
                .MinRange = 0
                .Position = 0
                .Message = "Copying..."
                .Show()
            End With
            ' DoEvents lets the status bar paint before the copy loop blocks the UI.
            System.Windows.Forms.Application.DoEvents()

            pProgress.Message = "Copying..."

            pNewFeatureSet = New ESRI.ArcGIS.esriSystem.Set
            pSelection = pMap.FeatureSelection
            pEnumFeature = DirectCast(pSelection, IEnumFeature)
            pEditor = modCom_Editing.GetEditor()
            pEditor.StartOperation()
            bInOperation = True

            pEnumFeature.Reset()
            pFeature = pEnumFeature.Next()

            While Not pFeature Is Nothing
                pFClass2 = DirectCast(pFeature.Class, IFeatureClass)

                ' Features of another shape type are skipped. For example, selecting 3 points and
                ' 2 polygons while copying into a point class yields a set of 3.
                If pFClass2.ShapeType = pFClass.ShapeType Then 'Check to make sure that we have the correct type of feature
                    pFClass2 = DirectCast(pFeature.Class, IFeatureClass)
                    pGeoDS2 = DirectCast(pFClass2, IGeoDataset)
                    pTo = pGeoDS2.SpatialReference

                    pTargetClone = DirectCast(pTo, IClone)
                    ' ShapeCopy is projected rather than Shape, so the source feature's own
                    ' geometry is left unchanged.
                    pGeom = pFeature.ShapeCopy

                    'If the source layer is in a different projection than 
                    'the target layer, project the geometry to match the target
                    If Not pTargetClone.IsEqual(pClone) Then
                        ' pTo is the source class's reference, so when it differs from the
                        ' target's, the copy is projected into the target's system.
                        pGeom.Project(pFrom)
                    End If

                    pNewFeature = pFClass.CreateFeature
                    pNewFeature.Shape = pGeom

                    pRowSubtypes = DirectCast(pNewFeature, IRowSubtypes)
                    pRowSubtypes.InitDefaultValues()

                    'Copy the field values over
                    CopyFeatureAttributes(pFeature, pNewFeature)

                    ' Editable fields still Null after the attribute copy are filled: numeric
                    ' types with 0, strings with "", and dates with today. Other field types, and
                    ' non-editable fields, keep Null.
                    For i = 0 To pNewFeature.Fields.FieldCount - 1

                        If IsDBNull(pNewFeature.Value(i)) Then
                            If pNewFeature.Fields.Field(i).Editable = True Then
                                Select Case pNewFeature.Fields.Field(i).Type
                                    Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeSingle, esriFieldType.esriFieldTypeDouble
                                        pNewFeature.Value(i) = 0

                                    Case esriFieldType.esriFieldTypeString
                                        pNewFeature.Value(i) = ""

                                    Case esriFieldType.esriFieldTypeDate
                                        pNewFeature.Value(i) = Today
                                End Select
                            End If
                        End If
                    Next i

                    pNewFeature.Store()

                    pNewFeatureSet.Add(pNewFeature)
                End If

                ' The guard keeps Step from moving Position past MaxRange.
                If pProgress.Position < pProgress.MaxRange Then
                    pProgress.Step()
                End If

                pFeature = pEnumFeature.Next()
            End While

            pEditor.StopOperation("Copy Features")
            bInOperation = False

            ' Clearing the selection makes SelectionCount zero, so Enabled returns False until the
            ' user selects features again.
            pEditor.Map.ClearSelection()

            pApp = DirectCast(MXApp, IApplication)
            pMxDoc = DirectCast(pApp.Document, IMxDocument)
            pMxDoc.ActiveView.Refresh()

            pProgress.Hide()

            CopySelFeatures2 = pNewFeatureSet

        Catch ex As System.Exception
            modCom_Extension.LogError(ex.ToString)

            ' The error is logged before the operation is aborted. bInOperation is True only
            ' between StartOperation and StopOperation, so pEditor is always set when this abort
            ' runs.
            If bInOperation Then pEditor.AbortOperation()
            If Not pProgress Is Nothing Then pProgress.Hide()
            CopySelFeatures2 = Nothing

        End Try
    End Function

End Class
