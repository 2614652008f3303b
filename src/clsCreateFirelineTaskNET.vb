' Provides an ArcMap edit task that turns a finished line sketch into a new fireline feature.
' Activate stores the editor and its sketch and points the current layer at the FireLine layer
' with its default subtype, or hands control back to the previous task when that layer is missing
' or not editable; Deactivate clears every stored reference. OnFinishSketch reads the FLType and
' LineWidthUnits domains and shows a modal dialog preset with the current type and unit codes.
' Only after the user confirms does it open an edit operation that creates the feature, writes
' type, units, label, width, metadata and unit assignment, and stores it. The two code fields keep
' their values between sketches, with -9 as the "no code" sentinel.
Option Strict Off
Option Explicit On
Option Compare Text

Imports Fimt.modCom_Extension
Imports Fimt.IFIMT_Extension
Imports Fimt.modCom_Mx
Imports Fimt.modProjectToFC
Imports Fimt.modEditLargeFeatures
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports System.Windows.Forms

Public Class clsCreateFirelineTaskNET
    Implements IEditTask
    Implements IEditTaskName

    Private mEditor As IEditor
    ''' <summary>
    ''' Set in Activate and cleared in Deactivate; OnFinishSketch returns at once while it is
    ''' Nothing.
    ''' </summary>
    Private m_editSketch As IEditSketch
    Private m_editLayer As IEditLayers
    Private m_mxDoc As IMxDocument
    Private mMxApp As IMxApplication

    ''' <summary>
    ''' Codes last chosen in the dialog; -9 means no code is known, and then nothing is written to
    ''' the field. The type code is reset to -9 for every sketch, while the unit code starts at 0
    ''' and is never reset, so the unit chosen for one fireline is preselected for the next.
    ''' </summary>
    Private m_nFireLineTypeCode As Integer
    Private m_nUnitOfMeasureCode As Integer

    ''' <summary>
    ''' Used as the task name, the unique name, every message box title and the name of the edit
    ''' operation in the undo list.
    ''' </summary>
    Private Const EDITTASK_NAME As String = "FIMT(NET): Create fireline"

    Private Sub IEditTask_Activate(ByVal Editor As ESRI.ArcGIS.Editor.IEditor, ByVal oldTask As ESRI.ArcGIS.Editor.IEditTask) Implements IEditTask.Activate
        'Called when the task is initially activated.  
        'Good place to set up initial symbology and to 
        'set the feature template. This is also a good place to 
        'set the currentLayer on the Editor.

        If Editor Is Nothing Then
            ' With no editor the task keeps no references, and OnFinishSketch will return early
            ' because m_editSketch stays Nothing.
            Exit Sub
        End If

        mEditor = Editor

        ' Editor is set as above - do not bother getting from somewher else
        m_editSketch = TryCast(Editor, ESRI.ArcGIS.Editor.IEditSketch)

        ' Polyline is the fallback; when the FireLine layer is found and editable, the class's own
        ' shape type replaces it below.
        m_editSketch.GeometryType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline

        ' Editor is set as above - do not bother getting from somewher else
        m_editLayer = TryCast(Editor, ESRI.ArcGIS.Editor.IEditLayers)

        m_mxDoc = TryCast(CType(Editor.Parent, IApplication).Document, IMxDocument)

        Dim pFeatureLayer As IFeatureLayer = Nothing
        Try
            'set the template and symbology in here.
            ' mEditor is set as above - do not bother getting from somewhere else
            mEditor = Editor
            mMxApp = CType(Editor.Parent, ESRI.ArcGIS.ArcMapUI.IMxApplication)

            Dim pEditLayers As IEditLayers = CType(Editor, IEditLayers)
            Dim pEditSketch As IEditSketch = CType(Editor, IEditSketch)

            Dim pLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
            pFeatureLayer = pLayerInfo.CurrentLayer

            If Not pFeatureLayer Is Nothing Then
                If LayerIsEditable(pFeatureLayer) Then
                    Dim pFeatureClass As IFeatureClass = pFeatureLayer.FeatureClass
                    Dim nDefaultSubTypeCode As Integer

                    'set default subtype if layer is subtype layer
                    If TypeOf pFeatureClass Is ISubtypes Then
                        Dim pSubtypes As ISubtypes = pFeatureClass
                        nDefaultSubTypeCode = pSubtypes.DefaultSubtypeCode
                    Else
                        nDefaultSubTypeCode = 0
                    End If

                    pEditLayers.SetCurrentLayer(pFeatureLayer, nDefaultSubTypeCode)
                    pEditSketch.GeometryType = pFeatureClass.ShapeType
                Else
                    MsgBox("The Fireline layer is not in the editable workspace.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                    ' Assigning oldTask back to the editor undoes the switch to this task.
                    mEditor.CurrentTask = oldTask
                End If
            Else
                MsgBox("The Fireline layer was not found in this map.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                mEditor.CurrentTask = oldTask
            End If
            pFeatureLayer = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub IEditTask_Deactivate() Implements IEditTask.Deactivate
        mEditor = Nothing
        m_editSketch = Nothing
        m_editLayer = Nothing
        m_mxDoc = Nothing
        mMxApp = Nothing
    End Sub

    Private ReadOnly Property Name() As String Implements IEditTask.Name
        Get
            Return EDITTASK_NAME
        End Get
    End Property

    Private Sub IEditTask_OnDeleteSketch() Implements IEditTask.OnDeleteSketch
        'Called when the sketch is about to be deleted.

    End Sub

    ''' <summary>
    ''' The dialog runs before any edit operation is opened, so cancelling it leaves nothing to
    ''' abort.
    ''' </summary>
    Private Sub IEditTask_OnFinishSketch() Implements IEditTask.OnFinishSketch
        'Called when the user finishes creating the sketch and the sketch has been set.
        'This is where you save your new feature, but make sure to wrap all edits 
        'with mEditor.StartOperation and mEditor.StopOperation.

        If m_editSketch Is Nothing Then Exit Sub

        Dim pFeatureLayer As IFeatureLayer = Nothing
        Dim bInOperation As Boolean = False
        Try
            Dim pTempApp As IApplication = mMxApp
            Dim pLayerInfo As clsFIMTLayerInfo = GetFIMTLayerInfo(mMxApp, "FireLine")
            pFeatureLayer = pLayerInfo.CurrentLayer
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()

            ' Resetting the type code to -9 here makes the FLType field default reload below on
            ' every sketch.
            m_nFireLineTypeCode = -9

            If Not pFeatureLayer Is Nothing Then
                pTempApp = mMxApp
                Dim pMxDoc As IMxDocument = pTempApp.Document
                Dim pMap As IMap = pMxDoc.ActiveView.FocusMap
                pMxDoc.ActiveView.Refresh()
                ' Clears any selected features and redraws the view before the dialog opens.
                pMap.ClearSelection()
                pMxDoc.ActiveView.Refresh()

                Dim pFLFC As IFeatureClass = pFeatureLayer.FeatureClass
                Call EnableLargeFeatureEditing(pFLFC)

                Dim nFLTypeIdx As Integer
                Dim nFLUnitsIdx As Integer

                nFLTypeIdx = pFLFC.Fields.FindField("FLType")
                ' When FLType is missing, a warning is shown but the sketch goes on; nFLTypeIdx
                ' stays -1, so the type is neither offered in the dialog nor written.
                If nFLTypeIdx > -1 Then
                    If m_nFireLineTypeCode = -9 Then
                        m_nFireLineTypeCode = pFLFC.Fields.Field(nFLTypeIdx).DefaultValue
                    End If
                Else
                    MsgBox("The Type field was not found in the Fireline " & vbNewLine & "feature class.  The type will not be set.", MsgBoxStyle.Critical, EDITTASK_NAME)
                End If

                nFLUnitsIdx = pFLFC.Fields.FindField("LineWidthUnits")
                If nFLUnitsIdx > -1 Then
                    ' The units default is read only while the code still holds -9; otherwise the
                    ' previous sketch's choice is kept.
                    If m_nUnitOfMeasureCode = -9 Then
                        m_nUnitOfMeasureCode = pFLFC.Fields.Field(nFLUnitsIdx).DefaultValue
                    End If
                Else
                    MsgBox("The 'LineWidthUnits' field was not found in the Fireline " & vbNewLine & "feature class.  The units will not be set.", MsgBoxStyle.Critical, EDITTASK_NAME)
                End If

                Dim frmFirelineType As New frmFirelineType
                frmFirelineType.Hide()
                frmFirelineType.Text = "Create Fireline"

                If nFLTypeIdx <> -1 Then
                    ' The field's domain supplies the dialog's choices and the current code its
                    ' selection; if the FLType default is 3, the dialog opens on 3, and if the
                    ' user picks 5, then 5 is stored and written.
                    frmFirelineType.FirelineTypes = pFLFC.Fields.Field(nFLTypeIdx).Domain
                    frmFirelineType.FirelineType = m_nFireLineTypeCode
                End If

                If nFLUnitsIdx <> -1 Then
                    frmFirelineType.UnitsOfMeasure = pFLFC.Fields.Field(nFLUnitsIdx).Domain
                    frmFirelineType.UnitOfMeasure = m_nUnitOfMeasureCode
                End If

                'capture the metadata and fireline info
                Dim m_frmFireMetadata As New clsFIMTMetadataNET
                m_frmFireMetadata.IncidentWorkspace = GetFIMTWorkspace
                frmFirelineType.FireMetadata = m_frmFireMetadata
                'add in any needed initializations for the form here
                m_frmFireMetadata.CaptureDate = Today
                ' Capture time is the 24-hour HHmm text, so 14:05 becomes "1405"; the dialog
                ' receives this object through FireMetadata and can change it before SaveMetadata
                ' runs.
                m_frmFireMetadata.CaptureTime = Now.ToString("HHmm")
                m_frmFireMetadata.Agency = pIncidentInfo.IncidentAgency
                m_frmFireMetadata.Contact = pIncidentInfo.IncidentContact
                m_frmFireMetadata.Phone = pIncidentInfo.IncidentPhone
                m_frmFireMetadata.Email = pIncidentInfo.IncidentEmail
                m_frmFireMetadata.Comments = pIncidentInfo.IncidentComments
                Dim m_frmUnitAssignment As New clsUnitAssignmentDH

                frmFirelineType.UnitA = m_frmUnitAssignment

                frmFirelineType.mMxApp = mMxApp
                frmFirelineType.m_bCreateNewFeature = True
                frmFirelineType.ShowDialog()

                ' On cancel the form is closed and disposed and the method returns before any
                ' edit; the type code keeps the field default just loaded.
                If frmFirelineType.Cancelled Then
                    frmFirelineType.Close()
                    frmFirelineType.Dispose()
                    frmFirelineType = Nothing

                    Exit Sub
                Else
                    ' All dialog values are read before the form is disposed.
                    m_nFireLineTypeCode = frmFirelineType.FirelineType
                    m_nUnitOfMeasureCode = frmFirelineType.UnitOfMeasure

                    Dim strLabel As String
                    strLabel = frmFirelineType.Feature_Label

                    Dim strWidth As String
                    strWidth = frmFirelineType.Feature_Width

                    frmFirelineType.Close()
                    frmFirelineType.Dispose()
                    frmFirelineType = Nothing

                    Dim pEditSketch As IEditSketch = mEditor
                    Dim pGeom As IGeometry = pEditSketch.Geometry

                    ' Projects the sketch into the fireline class's spatial reference before it
                    ' becomes the feature's shape.
                    Call ProjectGeomToFC(pGeom, pFLFC)

                    pEditSketch = Nothing

                    ' bInOperation lets the Catch block abort the operation if anything fails from
                    ' here to StopOperation.
                    mEditor.StartOperation()
                    bInOperation = True


                    Dim pFLFeat As IFeature = pFLFC.CreateFeature

                    '' set shape and atributes
                    pFLFeat.Shape = pGeom


                    'put constructors here
                    Dim pRowSubs As IRowSubtypes
                    pRowSubs = pFLFeat
                    ' Defaults are applied first, so the type, units, label and width writes after
                    ' it overwrite them; type and units are written only when their field exists
                    ' and their code is not -9.
                    pRowSubs.InitDefaultValues()


                    '' set required values
                    If nFLTypeIdx <> -1 And m_nFireLineTypeCode <> -9 Then pFLFeat.Value(nFLTypeIdx) = m_nFireLineTypeCode
                    If nFLUnitsIdx <> -1 And m_nUnitOfMeasureCode <> -9 Then pFLFeat.Value(nFLUnitsIdx) = m_nUnitOfMeasureCode



                    Dim nLabelIdx As Integer = pFLFeat.Fields.FindField("Label")
                    ' A label that is empty or only spaces is stored as an empty string, so "  "
                    ' becomes "".
                    If nLabelIdx > -1 Then
                        If Not IsDBNull(strLabel) And Len(Trim(strLabel)) <> 0 Then
                            pFLFeat.Value(nLabelIdx) = strLabel
                        Else
                            pFLFeat.Value(nLabelIdx) = ""
                        End If
                    Else
                        MsgBox("The Label field was not found in the Fireline " & vbNewLine & "feature class. The Label will not be set.", MsgBoxStyle.Critical, EDITTASK_NAME)
                    End If

                    Dim nFLWidthIdx As Integer = pFLFeat.Fields.FindField("LineWidth")
                    If nFLWidthIdx > -1 Then
                        ' An empty width leaves the field's default; "12.5" is stored as 12.5,
                        ' while non-numeric text makes CType throw, and the Catch block then
                        ' aborts the operation and reports the error.
                        If Not IsDBNull(strWidth) And Len(Trim(strWidth)) <> 0 Then
                            pFLFeat.Value(nFLWidthIdx) = CType(strWidth, Double)
                        End If
                    Else
                        MsgBox("The LineWidth field was not found in the Fireline " & vbNewLine & "feature class. The width will not be set.", MsgBoxStyle.Critical, EDITTASK_NAME)
                    End If
                    ' Metadata and unit assignment are applied to the feature before Store commits
                    ' its row.
                    m_frmFireMetadata.SaveMetadata(pFLFeat)
                    m_frmUnitAssignment.SetUpdateTrue()
                    m_frmUnitAssignment.SaveFeatureAssignment(pFLFeat)
                    pFLFeat.Store()

                    ' Commits the new fireline as one undoable edit named after the task.
                    mEditor.StopOperation(EDITTASK_NAME)
                    bInOperation = False

                    ' Recalculation and refresh run only after a successful commit.
                    Call RecalculateSpatialIndices()

                    pMxDoc.ActiveView.Refresh()
                    pMxDoc = Nothing
                    pMap = Nothing
                End If

            End If
            pFeatureLayer = Nothing
            pTempApp = Nothing
        Catch ex As Exception
            ' Aborts only when an operation is open; the error is logged and also shown to the
            ' user.
            If bInOperation Then
                mEditor.AbortOperation()
            End If
            LogError(ex.ToString)
            MsgBox("The fireline could not be created." & vbNewLine & ex.Message, MsgBoxStyle.Critical, EDITTASK_NAME)
        End Try
    End Sub


    Private ReadOnly Property UniqueName() As String Implements IEditTaskName.UniqueName
        Get
            Return EDITTASK_NAME
        End Get
    End Property


End Class
