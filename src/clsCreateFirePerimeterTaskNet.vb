' Provides an ArcMap edit task that turns a finished sketch into a new fire perimeter polygon and
' its linked perimeter sector features. Activate points the editor's current layer and sketch
' geometry type at the FirePerimeter layer, or hands control back to the previous task when that
' layer is missing or not editable. OnFinishSketch reads mEditor and mMxApp, which Activate sets
' and Deactivate clears, so it only works between those two calls. It cleans and projects the
' sketch, creates the feature inside one edit operation, and measures its area for a dialog. It
' then writes the dialog's attributes, metadata and unit assignment to the perimeter and each
' derived sector, and stops the operation as one undoable step.
Option Strict Off
Option Explicit On
Option Compare Text

Imports Fimt.modCom_Extension
Imports Fimt.IFIMT_Extension
Imports Fimt.modProjectToFC
Imports Fimt.modCom_Mx
Imports Fimt.modEditLargeFeatures

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor

Imports System.Windows.Forms

Public Class clsCreateFirePerimeterTaskNet
    Implements IEditTask
    Implements IEditTaskName

    ''' <summary>
    ''' Editor handed over in Activate; it stays Nothing until then and is cleared again by
    ''' Deactivate.
    ''' </summary>
    Private mEditor As IEditor
    Private mMxApp As IMxApplication

    ''' <summary>
    ''' Used as the task name, the unique name, the title of every message box and the name of the
    ''' edit operation in the undo list.
    ''' </summary>
    Private Const EDITTASK_NAME As String = "FIMT(NET): Create fire polygon"

    ''' <summary>
    ''' Any exception here is only logged; it does not hand control back to oldTask the way the
    ''' missing-layer and non-editable branches do.
    ''' </summary>
    Private Sub IEditTask_Activate(ByVal Editor As ESRI.ArcGIS.Editor.IEditor, ByVal oldTask As ESRI.ArcGIS.Editor.IEditTask) Implements IEditTask.Activate
        'Called when the task is initially activated.
        'Good place to set up initial symbology and to
        'set the feature template. This is also a good place to
        'set the currentLayer on the Editor.

        Try
            Dim pEditLayers As IEditLayers
            Dim pEditSketch As IEditSketch
            Dim pLayerInfo As clsFIMTLayerInfo = Nothing
            Dim pFeatureLayer As IFeatureLayer = Nothing

            mEditor = Editor
            ' The same application reference is later used as IApplication in OnFinishSketch to
            ' reach the document and refresh the view.
            mMxApp = CType(Editor.Parent, ESRI.ArcGIS.ArcMapUI.IMxApplication)
            pEditLayers = CType(Editor, IEditLayers)
            pEditSketch = CType(Editor, IEditSketch)

            'Extra check on null layer to handle case where 
            'FirePerimeter layer gets removed from the TOC
            pLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
            pFeatureLayer = pLayerInfo.CurrentLayer
            If Not pFeatureLayer Is Nothing Then
                If LayerIsEditable(pFeatureLayer) Then
                    Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
                    ' Sets the target layer with the class's default subtype, and matches the
                    ' sketch geometry type to the layer's shape type so the user sketches the kind
                    ' of geometry the class stores.
                    pEditLayers.SetCurrentLayer(pFeatureLayer, GetDefaultSubType(pFeatureClass))
                    pEditSketch.GeometryType = pFeatureClass.ShapeType
                Else
                    MsgBox("The Fire Perimeter layer is not in the editable " & "workspace.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                    ' Assigning oldTask back to the editor undoes the switch to this task, so the
                    ' user stays in the tool they had before.
                    mEditor.CurrentTask = oldTask
                End If
            Else
                MsgBox("The Fire Perimeter layer was not found in this map.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                mEditor.CurrentTask = oldTask
            End If

            'clean up
            pLayerInfo = Nothing
            pFeatureLayer = Nothing
            pEditLayers = Nothing
            pEditSketch = Nothing

        Catch ex As System.Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the feature class's default subtype code, or 0 when the class is Nothing or does not
    ''' implement ISubtypes; a class whose default subtype is 2 yields 2, and a class without
    ''' subtypes yields 0.
    ''' </summary>
    Private Function GetDefaultSubType(ByVal fc As IFeatureClass) As Integer
        If (fc Is Nothing) = False Then
            If TypeOf fc Is ISubtypes Then
                Dim subtypes As ISubtypes = fc
                Return subtypes.DefaultSubtypeCode
            End If
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Drops the editor and application references; OnFinishSketch needs both, so it must not run
    ''' again until Activate sets them.
    ''' </summary>
    Private Sub IEditTask_Deactivate() Implements IEditTask.Deactivate
        Try
            mEditor = Nothing
            mMxApp = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try


    End Sub

    Private ReadOnly Property Name() As String Implements IEditTask.Name
        Get
            Return EDITTASK_NAME
        End Get
    End Property

    Private Sub IEditTask_OnDeleteSketch() Implements IEditTask.OnDeleteSketch
        'Called when the sketch is about to be deleted.

    End Sub

    Private Sub IEditTask_OnFinishSketch() Implements IEditTask.OnFinishSketch
        'Called when the user finishes creating the sketch and the sketch has been set.
        'This is where you save your new feature, but make sure to wrap all edits
        'with mEditor.StartOperation and mEditor.StopOperation.
        Dim pIncidentInfo As IIncidentInfo
        Dim pWorkspace As IWorkspace
        Dim frmPerimeterType As frmFirePerimeterType
        Dim frmMD As clsFIMTMetadataNET
        Dim strFireSize As String
        Dim strFireClass As String
        Dim strCountry As String
        Dim pUnitAss As clsUnitAssignmentDH
        Dim bStartedOp As Boolean
        Dim pEditSketch As IEditSketch
        Dim pPerimeterGeometry As IGeometry
        Dim pProjectedGeom As IGeometry
        Dim pArea As IArea
        Dim dFireAreaInSqMeters As Double
        Dim pFCFields As IFields
        Dim pPgnFLayerInfo As clsFIMTLayerInfo
        Dim pPgnFLayer As IFeatureLayer
        Dim pPgnFC As IFeatureClass
        Dim pPerimeterSectorFLayerInfo As clsFIMTLayerInfo
        Dim pPerimeterSectorFLayer As IFeatureLayer
        Dim pPgnFeat As IFeature
        Dim pPerimeterSectors As ISet
        Dim pPerimeterSectorFeat As IFeature
        Dim nLabelIdx As Integer
        Dim nNameIdx As Integer
        Dim nNumIdx As Integer
        Dim nFireUnitIdx As Integer
        Dim nUnitIdx As Integer
        Dim nFireClassIdx As Integer
        Dim nFireBurnIdx As Integer
        Dim nFireBurnClassIdx As Integer
        Dim nPerimeterIdx As Integer
        Dim pRowSubs As IRowSubtypes
        Dim pTopo As ITopologicalOperator
        Dim pApplication As IApplication
        Dim pMxDoc As IMxDocument

        Try
            pIncidentInfo = GetIncidentInfo()
            pWorkspace = GetFIMTWorkspace()
            frmPerimeterType = New frmFirePerimeterType
            frmMD = New clsFIMTMetadataNET
            frmMD.IncidentWorkspace = pWorkspace
            'add in any needed initializations for the form here
            frmMD.CaptureDate = Today
            frmMD.CaptureTime = Now.ToString("HHmm")
            frmMD.Agency = pIncidentInfo.IncidentAgency
            frmMD.Contact = pIncidentInfo.IncidentContact
            frmMD.Phone = pIncidentInfo.IncidentPhone
            frmMD.Email = pIncidentInfo.IncidentEmail
            frmMD.Comments = pIncidentInfo.IncidentComments
            strCountry = pIncidentInfo.IncidentCountry

            pUnitAss = New clsUnitAssignmentDH
            pUnitAss.m_bNewFeature = True

            pPgnFLayer = Nothing
            pPgnFLayerInfo = GetFIMTLayerInfo(mMxApp, "FirePerimeter")
            pPgnFLayer = pPgnFLayerInfo.CurrentLayer

            bStartedOp = False
            pPerimeterSectorFLayer = Nothing
            pPerimeterSectors = Nothing
            If Not pPgnFLayer Is Nothing Then
                pPgnFC = pPgnFLayer.FeatureClass
                Call EnableLargeFeatureEditing(pPgnFC)

                pEditSketch = mEditor
                pPerimeterGeometry = pEditSketch.Geometry

                pTopo = pPerimeterGeometry

                ' pTopo and pPerimeterGeometry are the same object, so Simplify repairs a
                ' self-intersecting or otherwise non-simple sketch in place before it is projected
                ' and stored.
                If pTopo.IsSimple = False Then
                    pTopo.Simplify()
                End If

                ' Projects the sketch into the perimeter class's spatial reference so the stored
                ' shape matches the class.
                Call ProjectGeomToFC(pPerimeterGeometry, pPgnFC)

                ' The operation starts before the feature is created, so a cancelled dialog or any
                ' exception can abort it and discard the new row.
                mEditor.StartOperation()
                bStartedOp = True

                ' The feature is created ahead of the dialog because the size and class code shown
                ' in the dialog are measured from its shape.
                pPgnFeat = pPgnFC.CreateFeature
                pPgnFeat.Shape = pPerimeterGeometry

                ' Working on ShapeCopy leaves the stored shape untouched; the converted copy's
                ' IArea.Area goes with the unit "Meter" to GetPolySizeString for the size text
                ' and, together with the incident country, to GetFireClassCode for the class code.
                pProjectedGeom = ConvertToAlbers(pPgnFeat.ShapeCopy)
                pArea = pProjectedGeom
                dFireAreaInSqMeters = pArea.Area

                strFireSize = GetPolySizeString(dFireAreaInSqMeters, "Meter")
                strFireClass = GetFireClassCode(pWorkspace, strCountry, dFireAreaInSqMeters, "Meter")

                ' The modal dialog receives incident values, the computed size and class code, and
                ' the metadata and unit-assignment objects, and reports back through Cancelled and
                ' its properties.
                With frmPerimeterType
                    .FireMetadata = frmMD
                    .UnitA = pUnitAss
                    .mMxApp = mMxApp
                    .Workspace = pWorkspace
                    .FireNumber = pIncidentInfo.IncidentNumber
                    .FireName = pIncidentInfo.IncidentName
                    .FireUnit_ID = pIncidentInfo.IncidentUnitId
                    .PolySize = strFireSize
                    .FireClassCode = strFireClass
                    .mCreateNewFeature = True
                    .ShowDialog()
                End With

                ' On cancel the form is disposed and the open operation is aborted, removing the
                ' feature created above; the method returns without recalculating spatial indices
                ' or refreshing the view.
                If frmPerimeterType.Cancelled Then
                    frmPerimeterType.Dispose()
                    frmPerimeterType = Nothing
                    If (bStartedOp) Then
                        mEditor.AbortOperation()
                        bStartedOp = False
                    End If
                    Exit Sub
                End If

                'add in any constructors
                pRowSubs = pPgnFeat
                ' Defaults are applied after the dialog but before the attribute writes, so each
                ' field the dialog supplies overrides its default.
                pRowSubs.InitDefaultValues()
                pRowSubs = Nothing

                pFCFields = pPgnFeat.Fields
                ' FindField returns -1 for a field the class lacks; these indices are passed to
                ' StoreAttribute unchecked.
                nLabelIdx = pFCFields.FindField("Label")
                nNameIdx = pFCFields.FindField("Fire_Name")
                nNumIdx = pFCFields.FindField("Fire_Num")
                nFireUnitIdx = pFCFields.FindField("Unit_ID")
                nUnitIdx = pFCFields.FindField("UnitID")
                nFireClassIdx = pFCFields.FindField("FireClass")
                nFireBurnIdx = pFCFields.FindField("BurnCode")
                nFireBurnClassIdx = pFCFields.FindField("BurnClass")

                pFCFields = Nothing

                With frmPerimeterType
                    ' Values are read back from the dialog, so anything the user edited there wins
                    ' over what came from the incident info or the area calculation.
                    StoreAttribute(pPgnFeat, nLabelIdx, .Feature_Label)
                    StoreAttribute(pPgnFeat, nNameIdx, .FireName)
                    StoreAttribute(pPgnFeat, nNumIdx, .FireNumber)
                    StoreAttribute(pPgnFeat, nFireUnitIdx, .FireUnit_ID)
                    StoreAttribute(pPgnFeat, nUnitIdx, .UnitID)
                    StoreAttribute(pPgnFeat, nFireClassIdx, .FireClassCode)
                    StoreAttribute(pPgnFeat, nFireBurnIdx, .BurnCode)
                    StoreAttribute(pPgnFeat, nFireBurnClassIdx, .BurnClassCode)
                End With

                ' Metadata and unit assignment are applied to the perimeter before Store commits
                ' its row.
                frmMD.SaveMetadata(pPgnFeat)
                pUnitAss.SetUpdateTrue()
                pUnitAss.SaveFeatureAssignment(pPgnFeat)
                pPgnFeat.Store()

                ' The perimeter is stored before its sectors are derived, and each sector's
                ' PerimeterID receives the perimeter's OID, which links the sectors back to it.
                pPerimeterSectorFLayerInfo = GetFIMTLayerInfo(mMxApp, "PerimeterSector")
                pPerimeterSectorFLayer = pPerimeterSectorFLayerInfo.CurrentLayer
                pPerimeterSectors = FirePerimeterToSectorSet(pPgnFeat, pPerimeterSectorFLayer)
                ' Reset rewinds the set so Next starts at its first sector; the loop ends when
                ' Next returns Nothing, so an empty set writes no sectors.
                pPerimeterSectors.Reset()

                pPerimeterSectorFeat = pPerimeterSectors.Next
                While Not pPerimeterSectorFeat Is Nothing
                    nLabelIdx = pPerimeterSectorFeat.Fields.FindField("Label")
                    ' Each sector gets an empty label plus the same metadata and unit assignment
                    ' as the perimeter.
                    pPerimeterSectorFeat.Value(nLabelIdx) = ""
                    frmMD.SaveMetadata(pPerimeterSectorFeat)
                    pUnitAss.SaveFeatureAssignment(pPerimeterSectorFeat)
                    nPerimeterIdx = pPerimeterSectorFeat.Fields.FindField("PerimeterID")
                    pPerimeterSectorFeat.Value(nPerimeterIdx) = pPgnFeat.OID
                    pPerimeterSectorFeat.Store()

                    pPerimeterSectorFeat = pPerimeterSectors.Next
                End While
                ' Stopping the operation here commits the perimeter and all its sectors as one
                ' undoable edit named after the task.
                If (bStartedOp) Then
                    mEditor.StopOperation(EDITTASK_NAME)
                    bStartedOp = False
                End If
            End If

            ' Runs whether or not the FirePerimeter layer was found, but not after a cancel or an
            ' exception.
            Call RecalculateSpatialIndices()

            'clean up
            pEditSketch = Nothing
            pPerimeterGeometry = Nothing
            pPerimeterSectorFeat = Nothing
            pPgnFeat = Nothing
            pPerimeterSectorFLayer = Nothing
            pPerimeterSectors = Nothing
            pPerimeterSectorFeat = Nothing
            pIncidentInfo = Nothing
            frmPerimeterType.Dispose()
            frmPerimeterType = Nothing
            frmMD = Nothing
            pUnitAss = Nothing
            pPgnFLayerInfo = Nothing
            pPerimeterSectorFLayerInfo = Nothing
            pPgnFC = Nothing
            pPgnFLayer = Nothing
            ' mMxApp is used as IApplication to reach the document and redraw the active view so
            ' the new features appear.
            pApplication = mMxApp
            pMxDoc = pApplication.Document
            pMxDoc.ActiveView.Refresh()
            pApplication = Nothing
            pMxDoc = Nothing

        Catch ex As Exception
            ' Aborts only when an operation was started, so a failure before StartOperation is
            ' just logged.
            If bStartedOp Then
                mEditor.AbortOperation()
            End If
            LogError(ex.ToString)
        End Try
    End Sub


    Private ReadOnly Property UniqueName() As String Implements IEditTaskName.UniqueName
        Get
            Return EDITTASK_NAME
        End Get
    End Property
End Class
