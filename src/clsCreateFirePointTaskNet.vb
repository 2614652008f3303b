' Provides an ArcMap edit task that turns a finished point sketch into a new FirePoint feature.
' Activate makes the FirePoint layer the editor's target and gives the sketch the feature class's
' shape type, or hands control back to the previous task. OnFinishSketch shows the attributes
' dialog prefilled with the current time, the type default and incident metadata. It then writes
' the sketch geometry, the chosen attributes, metadata and unit assignment in one editor
' operation, and may add an annotation point. The editor and application references it needs are
' stored in fields by Activate and cleared by Deactivate, so OnFinishSketch depends on Activate
' having run first.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports System
Imports ESRI.ArcGIS.Framework

Public Class clsCreateFirePointTaskNet
	Implements ESRI.ArcGIS.Editor.IEditTask, ESRI.ArcGIS.Editor.IEditTaskName
    Private mEditor As IEditor
    Private m_editSketch As IEditSketch
    Private m_editLayer As IEditLayers
    Private m_mxDoc As IMxDocument
    Private mMxApp As IMxApplication
    ''' <summary>
    ''' -9 marks that no type code has been chosen yet; the first finished sketch replaces it with
    ''' the PTType field's default value, and later sketches reuse that value because Deactivate
    ''' does not reset it.
    ''' </summary>
    Private mlTypeCode As Integer = -9
    Private mlUnitOfMeasure As Integer

    ''' <summary>
    ''' Used as the task's display name, its unique name, the title of every message box and the
    ''' undo label passed to StopOperation.
    ''' </summary>
    Private Const EDITTASK_NAME = "FIMT(NET): Create firepoint"

    Private mApp As IApplication
    Private mApp2 As IApplication
    Private mEditor2 As IEditor

    Private Sub IEditTask_Activate(ByVal Editor As ESRI.ArcGIS.Editor.IEditor, ByVal oldTask As ESRI.ArcGIS.Editor.IEditTask) Implements ESRI.ArcGIS.Editor.IEditTask.Activate

        Try

            Dim editLayer As IEditLayers
            Dim editFeatureLayer As IFeatureLayer = Nothing
            Dim editSketch As IEditSketch
            Dim fpFC As IFeatureClass
            Dim fiLayerInfo As clsFIMTLayerInfo

            ' The same editor object is used through its IEditLayers and IEditSketch interfaces,
            ' and its Parent is the application used for layer lookups here and in OnFinishSketch.
            mEditor2 = Editor
            editLayer = mEditor2
            editSketch = mEditor2
            mApp2 = mEditor2.Parent

            fiLayerInfo = GetFIMTLayerInfo(mApp2, "FirePoint")
            editFeatureLayer = fiLayerInfo.CurrentLayer
            If Not editFeatureLayer Is Nothing Then
                If LayerIsEditable(editFeatureLayer) Then
                    fpFC = editFeatureLayer.FeatureClass
                    ' Targeting the FirePoint layer with subtype 0 and giving the sketch the
                    ' feature class's shape type means the sketch produces geometry of the kind
                    ' the class stores.
                    editLayer.SetCurrentLayer(editFeatureLayer, 0)
                    editSketch.GeometryType = fpFC.ShapeType
                Else
                    ' When the layer cannot be edited, the previous task is restored silently, and
                    ' only if there was one; otherwise this task stays current.
                    If Not oldTask Is Nothing Then
                        mEditor2.CurrentTask = oldTask
                    End If
                End If
            Else
                MsgBox("The Firepoint layer was not found in this map.", MsgBoxStyle.Exclamation, EDITTASK_NAME)
                ' A missing layer is reported to the user before the previous task is restored.
                mEditor2.CurrentTask = oldTask
            End If
            editFeatureLayer = Nothing

		Catch ex As Exception
			' Failures are only logged, so the task can stay current without a target layer.
			LogError(ex.ToString)
		End Try

	End Sub

    Private Sub IEditTask_Deactivate() Implements ESRI.ArcGIS.Editor.IEditTask.Deactivate

        Try

            ' Drops the cached editor, application, document, sketch and layer references; the
            ' remembered type code in mlTypeCode is kept.
            mEditor = Nothing
            mEditor2 = Nothing
            mApp = Nothing
            mApp2 = Nothing
            m_mxDoc = Nothing
            m_editSketch = Nothing
            m_editLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

	End Sub

	Private ReadOnly Property IEditTask_Name() As String Implements ESRI.ArcGIS.Editor.IEditTask.Name
		Get
            IEditTask_Name = EDITTASK_NAME
		End Get
	End Property

	Private Sub IEditTask_OnDeleteSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnDeleteSketch

	End Sub

    ''' <summary>
    ''' Runs when the user completes a sketch; nothing is written unless the PTType field exists and
    ''' the dialog is not cancelled.
    ''' </summary>
    Private Sub IEditTask_OnFinishSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnFinishSketch

        ' Records whether StartOperation has run without a matching StopOperation, so the Catch
        ' aborts only an operation that is still open.
        Dim bInOperation As Boolean = False
        Try

            Dim pFPAttributesForm As frmFPAttributes
            Dim i As Short
            Dim editSketch As IEditSketch
            Dim pFPFeature As IFeature
            Dim fields As IFields
            Dim pField As IField
            Dim fiLayerInfo As clsFIMTLayerInfo
            Dim FPMetadata As clsFIMTMetadataNET
            Dim fpFeatLay As IFeatureLayer = Nothing
            Dim fpFC As IFeatureClass
            Dim perimeterFeatLay As IFeatureLayer = Nothing
            Dim fpGeom As IGeometry
            Dim pIncidentInfo As IIncidentInfo
            Dim pMap As IMap
            Dim m_mxApp As IMxApplication
            Dim pMxDoc As IMxDocument
            Dim rowSubtypes As IRowSubtypes
            Dim unitAssignmentDH As clsUnitAssignmentDH
            Dim indexTypeField As Integer
            Dim dtFirepointType As ICodedValueDomain = Nothing

            'Get the firepoint type from the user
            fiLayerInfo = GetFIMTLayerInfo(mApp2, "FirePoint")
            fpFeatLay = fiLayerInfo.CurrentLayer
            pIncidentInfo = GetIncidentInfo()
            If Not fpFeatLay Is Nothing Then
                fpFC = fpFeatLay.FeatureClass
                indexTypeField = fpFC.FindField("PTType")

                'Warn the user if the required field is not found.
                If indexTypeField = -1 Then
                    MsgBox("The Firepoint Type field was not found in the Firepoint " & vbCrLf & "feature class.", MsgBoxStyle.Critical, EDITTASK_NAME)
                    fpFC = Nothing
                    pIncidentInfo = Nothing
                    fpFeatLay = Nothing
                    fiLayerInfo = Nothing
                    dtFirepointType = Nothing
                    ' Leaving before the dialog opens means no operation has been started, so
                    ' there is nothing to abort.
                    Exit Sub
                End If
                ' The PTType field's domain supplies the list of choices shown in the dialog.
                dtFirepointType = fpFC.Fields.Field(indexTypeField).Domain

                If mlTypeCode = -9 Then
                    mlTypeCode = CInt(fpFC.Fields.Field(indexTypeField).DefaultValue)
                End If

                pFPAttributesForm = New frmFPAttributes
                With pFPAttributesForm
                    .Hide()
                    ' Time is passed as four-digit 24-hour text, so 14:05 becomes "1405"; the
                    ' metadata capture time below uses the same format.
                    .PointTime = Now.ToString("HHmm")
                    .PointDate = Today
                    .App = mApp2
                    If indexTypeField <> -1 Then
                        .FirepointTypes = dtFirepointType
                        .FirepointType = mlTypeCode
                    End If
                    .PointAngle = "0" 'options recommended use map rotation.
                    FPMetadata = New clsFIMTMetadataNET
                    FPMetadata.IncidentWorkspace = GetFIMTWorkspace()
                    .FireMetadata = FPMetadata
                    'Set the metadata default values for CaptureDate,
                    'CaptureTime, and Agency.
                    FPMetadata.CaptureDate = Today
                    FPMetadata.CaptureTime = Now.ToString("HHmm")
                    ' Agency and contact details are copied from the incident record, so the user
                    ' starts from the incident's values.
                    FPMetadata.Agency = pIncidentInfo.IncidentAgency
                    FPMetadata.Contact = pIncidentInfo.IncidentContact
                    FPMetadata.Phone = pIncidentInfo.IncidentPhone
                    FPMetadata.Email = pIncidentInfo.IncidentEmail
                    FPMetadata.Comments = pIncidentInfo.IncidentComments
                    unitAssignmentDH = New clsUnitAssignmentDH
                    .UnitA = unitAssignmentDH
                    m_mxApp = mApp2
                    .mMXApp = m_mxApp
                    m_mxApp = Nothing
                    .mCreateNewFeature = True 'Register feature added event
                    ' ShowDialog blocks until the user closes the form; its properties can still
                    ' be read afterwards because the form is closed and disposed only later.
                    .ShowDialog()
                    If Not .Cancelled Then

                        editSketch = mEditor2
                        ' The sketch geometry is read only after the dialog closes, so the feature
                        ' gets the geometry as it stands when the user confirms.
                        fpGeom = editSketch.Geometry

                        'Make sure geometry is in the correct spatial reference.
                        ProjectGeomToFC(fpGeom, fpFC)

                        'Terminate edit sketch.
                        editSketch = Nothing

                        'Add new features with FP-EIT and metadata attribute values.
                        mEditor2.StartOperation()
                        bInOperation = True

                        'Set First FP Feature
                        pFPFeature = fpFC.CreateFeature
                        pFPFeature.Shape = fpGeom
                        rowSubtypes = pFPFeature
                        ' Subtype defaults fill the fields first; the loop below then overwrites
                        ' only the fields it recognizes, so all other fields keep their defaults.
                        rowSubtypes.InitDefaultValues()

                        fields = pFPFeature.Fields
                        For i = 0 To (fields.FieldCount - 1)
                            pField = fields.Field(i)
                            ' Because of Option Compare Text, these names match without regard to
                            ' case, so a field named "pttype" still receives the chosen type.
                            Select Case pField.Name
                                Case "Label"
                                    pFPFeature.Value(i) = .Label
                                Case "PTType"
                                    pFPFeature.Value(i) = .FirepointType
                                Case "PointName"
                                    ' Each optional value has a fallback when the dialog reports
                                    ' it as not entered: an empty string for name and speed,
                                    ' today's date for the date, and 0 for time and angle.
                                    If .GotPointName Then
                                        pFPFeature.Value(i) = .PointName
                                    Else
                                        pFPFeature.Value(i) = ""
                                    End If
                                Case "PointDate"
                                    If .GotPointDate Then
                                        pFPFeature.Value(i) = .PointDate
                                    Else
                                        pFPFeature.Value(i) = Today
                                    End If
                                Case "PointTime"
                                    If .GotPointTime Then
                                        pFPFeature.Value(i) = .PointTime
                                    Else
                                        pFPFeature.Value(i) = 0
                                    End If
                                Case "PointAngle"
                                    If .GotPointAngle Then
                                        pFPFeature.Value(i) = .PointAngle
                                    Else
                                        pFPFeature.Value(i) = 0
                                    End If
                                Case "PointSpeed"
                                    If .GotPointSpeed Then
                                        pFPFeature.Value(i) = .PointSpeed
                                    Else
                                        pFPFeature.Value(i) = ""
                                    End If
                            End Select
                        Next
                        pField = Nothing
                        fields = Nothing

                        ' Metadata and unit assignment are applied before the single Store, so one
                        ' write saves them together with the attributes.
                        FPMetadata.SaveMetadata(pFPFeature)

                        'Save FP assignment information
                        unitAssignmentDH.SetUpdateTrue()
                        unitAssignmentDH.SaveFeatureAssignment(pFPFeature)

                        pFPFeature.Store()

                        ' Closing the operation after Store makes the whole creation one undoable
                        ' step named after the task.
                        mEditor2.StopOperation(EDITTASK_NAME)
                        bInOperation = False

                        'Redraw new point after edit
                        pMxDoc = mApp2.Document
                        pMap = pMxDoc.FocusMap
                        'Add the point to the annotation layer
                        perimeterFeatLay = FindFIMTLayer(pMap, "AnnoPoints", pIncidentInfo.IncidentWorkspace)
                        If Not perimeterFeatLay Is Nothing Then
                            AppendAnnoFeatures("AnnoPoints", 0, mEditor2, fpGeom, pFPAttributesForm.Label)
                        End If
                        pMxDoc.ActiveView.Refresh()
                    End If 'Not .Cancelled
                    ' The form is closed whether or not the user cancelled, and Dispose then
                    ' releases it.
                    pFPAttributesForm.Close()


                End With 'pFPAttributesForm

                pMxDoc = Nothing
                pFPAttributesForm.Dispose()
                pFPAttributesForm = Nothing
                pFPFeature = Nothing
                fpGeom = Nothing
                editSketch = Nothing
                fpFC = Nothing
                fiLayerInfo = Nothing
                pIncidentInfo = Nothing
                dtFirepointType = Nothing
                fpFeatLay = Nothing
                perimeterFeatLay = Nothing

            End If

		Catch ex As Exception
            ' An operation left open by an exception is aborted, which rolls back a partly written
            ' feature.
            If bInOperation Then mEditor2.AbortOperation()
			LogError(ex.ToString)
		End Try

	End Sub

	Private ReadOnly Property IEditTaskName_UniqueName() As String Implements ESRI.ArcGIS.Editor.IEditTaskName.UniqueName
		Get
            IEditTaskName_UniqueName = EDITTASK_NAME
		End Get
	End Property
End Class
