' Editor task for creating assignment break point features in ArcMap, compiled only when the
' ArcMapAddin constant is defined. Activate locates the "AssignmentBreak" layer through the Fimt
' helpers and makes it the editor's target layer. If the layer is missing or not editable,
' Activate warns the user and hands control back to the previous task. OnFinishSketch uses the
' application and workspace cached by Activate, so Activate must run first. It collects attributes
' through a modal form, writes the new feature and its metadata inside one edit operation, then
' adds annotation and refreshes the view.
Option Compare Text

#If ArcMapAddin Then
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGis
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor

Public Class clsAssessmentBrkEditTask
    Implements ESRI.ArcGIS.Editor.IEditTask

    ''' <summary>
    ''' Used as the task name, as the title of every message box, and as the label of the edit
    ''' operation passed to StopOperation.
    ''' </summary>
    Const EDITTASK_NAME As String = "FIMT(NET): Create AssmntBrkPnt"

    Private mApp As IMxApplication
    Private mEditor As IEditor
    Private m_editSketch As IEditSketch
    Private m_editLayer As IEditLayers
    Private m_mxDoc As IMxDocument
    Private mMxApp As IMxApplication
    Private mWrkspc As IWorkspace
    ''' <summary>
    ''' Starts at -9, which means the BreakType default has not been read yet since the last
    ''' activation.
    ''' </summary>
    Dim mlTypeCode As Int32

    Public Sub Activate(ByVal Editor As ESRI.ArcGIS.Editor.IEditor, ByVal oldTask As ESRI.ArcGIS.Editor.IEditTask) Implements ESRI.ArcGIS.Editor.IEditTask.Activate
        If Editor Is Nothing Then Exit Sub
        ' Set the global variables for editing.
        mEditor = Editor
        m_editSketch = TryCast(Editor, IEditSketch)
        m_editSketch.GeometryType = esriGeometryType.esriGeometryPoint
        m_editLayer = TryCast(Editor, IEditLayers)
        m_mxDoc = TryCast(Editor.Parent.Document, IMxDocument)

        Dim lSubtype As Int32
        Dim w25kLayer As IEditLayers
        Dim subtypes3 As ISubtypes
        Dim w25kSketch As IEditSketch

        Dim pLayerInfo As clsFIMTLayerInfo
        Dim pFC As IFeatureClass
        Dim pFDO3 As IFeatureLayer

        Try
            mlTypeCode = -9
            pFDO3 = Nothing

            ' The same editor object is used through its IEditLayers and IEditSketch interfaces;
            ' these assignments convert it implicitly.
            w25kLayer = Editor
            w25kSketch = Editor

            mApp = mEditor.Parent
            mWrkspc = Fimt.GetFIMTWorkspace

            pLayerInfo = Fimt.GetFIMTLayerInfo(mApp, "AssignmentBreak")
            pFDO3 = pLayerInfo.CurrentLayer
            If Not pFDO3 Is Nothing Then
                If Fimt.LayerIsEditable(pFDO3) Then
                    pFC = pFDO3.FeatureClass
                    ' Feature classes without subtypes get subtype code 0 when they become the
                    ' current layer.
                    If TypeOf pFC Is ISubtypes Then
                        subtypes3 = pFC
                        lSubtype = subtypes3.DefaultSubtypeCode
                    Else
                        lSubtype = 0
                    End If
                    w25kLayer.SetCurrentLayer(pFDO3, lSubtype)
                    ' Replaces the point geometry type set above with the feature class's own
                    ' shape type, so the sketch matches the target layer.
                    w25kSketch.GeometryType = pFC.ShapeType
                Else
                    MsgBox("The AssignmentBreak layer is not in the editable workspace.", _
                        MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, EDITTASK_NAME)

                    ' Falling back to the previous task keeps the editor from staying on a task
                    ' that has no valid target layer.
                    If Not oldTask Is Nothing Then
                        mEditor.CurrentTask = oldTask
                    End If
                End If
            Else
                MsgBox("The AssignmentBreak layer was not found in this map.", _
                     MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, EDITTASK_NAME)

                mEditor.CurrentTask = oldTask
            End If
            pFDO3 = Nothing

        Catch ex As Exception
            Call Fimt.LogError(ex.ToString())
            ' Any failure during setup also restores the previous task, so this task never stays
            ' active half-configured.
            Editor.CurrentTask = oldTask
        End Try

    End Sub

    ''' <summary>
    ''' Only the editor-related references are cleared; mApp and mWrkspc keep their values until the
    ''' next Activate.
    ''' </summary>
    Public Sub Deactivate() Implements ESRI.ArcGIS.Editor.IEditTask.Deactivate
        Try
            mEditor = Nothing
            m_editSketch = Nothing
            m_editLayer = Nothing
            m_mxDoc = Nothing

        Catch ex As Exception
            Call Fimt.LogError(ex.ToString())
        End Try

    End Sub

    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.Editor.IEditTask.Name
        Get
            ' Return the name of the task 
            Return EDITTASK_NAME
        End Get
    End Property

    Public Sub OnDeleteSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnDeleteSketch

    End Sub

    Public Sub OnFinishSketch() Implements ESRI.ArcGIS.Editor.IEditTask.OnFinishSketch
        Dim pLayerInfo As clsFIMTLayerInfo
        Dim pPnts As IGeometry
        Dim BrackFLayer As IFeatureLayer
        Dim pFC As IFeatureClass
        Dim pBrkCode As IFeature
        Dim lBrkBrkCodeFld As Int32
        Dim pBrkTypeCodedDom As ICodedValueDomain
        Dim activeMxDocument As IMxDocument
        Dim MetadataForm As clsFIMTMetadataNET

        Dim frmBrk As frmAssignmentBreak = Nothing

        Dim iField As Int16
        Dim pEditSketch As ESRI.ArcGIS.Editor.IEditSketch

        Dim incField As IField
        Dim inFields As IFields

        Dim incidentInfo As IIncidentInfo
        Dim EdSubtypes As IRowSubtypes
        Dim bInOperation As Boolean = False

        Try
            BrackFLayer = Nothing
            pLayerInfo = Fimt.GetFIMTLayerInfo(mApp, "AssignmentBreak")
            BrackFLayer = pLayerInfo.CurrentLayer

            ' Incident details are read before any editing so they can be copied into the metadata
            ' record later.
            incidentInfo = GetIncidentInfo()


            If Not BrackFLayer Is Nothing Then

                pFC = BrackFLayer.FeatureClass

                Call EnableLargeFeatureEditing(pFC)

                lBrkBrkCodeFld = pFC.FindField("BreakType")
                ' FindField returns -1 when the field is absent. Only a message is shown, and
                ' execution still goes on to the form and feature creation.
                If lBrkBrkCodeFld = -1 Then
                    ' No mapping for this field.
                    MsgBox("The AssBrkpoint Type field was not found in the Assignment Break " & vbNewLine & _
                           "feature class.", MsgBoxStyle.ApplicationModal + _
                           MsgBoxStyle.Critical, EDITTASK_NAME)

                Else
                    pBrkTypeCodedDom = pFC.Fields.Field(lBrkBrkCodeFld).Domain
                    ' The default is read only on the first sketch after activation; later
                    ' sketches keep the cached value until Activate resets it to -9.
                    If mlTypeCode = -9 Then
                        mlTypeCode = CInt(pFC.Fields.Field(lBrkBrkCodeFld).DefaultValue)
                    End If
                End If


                frmBrk = New frmAssignmentBreak

                With frmBrk
                    .Hide()
                    .Workspace = mWrkspc
                End With

                ' Blocks until the user closes the form. Cancelled then decides whether any
                ' feature is written.
                frmBrk.ShowDialog()

                With frmBrk
                    If Not .Cancelled Then

                        pEditSketch = mEditor
                        pPnts = pEditSketch.Geometry
                        ' The sketch geometry is passed to ProjectGeomToFC together with the
                        ' target class before it becomes the feature's shape.
                        Call ProjectGeomToFC(pPnts, pFC)

                        pEditSketch = Nothing


                        mEditor.StartOperation()
                        ' This flag tells the Catch block whether an edit operation is open and
                        ' must be aborted.
                        bInOperation = True
                        'complete edit operation by creating a new feature from the shape with the user-specified parameters
                        pBrkCode = pFC.CreateFeature
                        pBrkCode.Shape = pPnts

                        EdSubtypes = pBrkCode
                        ' Defaults and subtype values are set first so the explicit field
                        ' assignments below overwrite only the fields they name.
                        EdSubtypes.InitDefaultValues()

                        MetadataForm = New clsFIMTMetadataNET
                        MetadataForm.IncidentWorkspace = GetFIMTWorkspace()
                        MetadataForm.CaptureDate = Today
                        ' Formats the current time as a 24-hour clock without a separator; 14:05
                        ' becomes "1405".
                        MetadataForm.CaptureTime = Now().ToString("HHmm")
                        MetadataForm.Agency = incidentInfo.IncidentAgency
                        MetadataForm.Contact = incidentInfo.IncidentContact
                        MetadataForm.Phone = incidentInfo.IncidentPhone
                        MetadataForm.Email = incidentInfo.IncidentEmail
                        MetadataForm.Comments = incidentInfo.IncidentComments

                        inFields = pBrkCode.Fields
                        For iField = 0 To inFields.FieldCount - 1
                            incField = inFields.Field(iField)
                            ' Option Compare Text makes this match case-insensitive, so a field
                            ' named "angle" or "LABEL" is still filled.
                            Select Case incField.Name
                                Case "Angle"
                                    pBrkCode.Value(iField) = .AngleValue
                                Case "BreakType"
                                    pBrkCode.Value(iField) = .AssignmentBreakCode
                                Case "Label"
                                    pBrkCode.Value(iField) = .LabelValue
                                Case "CaptureDate"
                                    pBrkCode.Value(iField) = Today
                                Case "CaptureTime"
                                    pBrkCode.Value(iField) = Now().ToString("HHmm")
                            End Select

                        Next iField
                        inFields = Nothing

                        ' Metadata is saved against the feature before Store, while the edit
                        ' operation is still open.
                        MetadataForm.SaveMetadata(pBrkCode)

                        pBrkCode.Store()

                        ' Closing the operation here commits the new feature as one undoable step.
                        ' The annotation and index updates below happen outside it.
                        mEditor.StopOperation(EDITTASK_NAME)
                        bInOperation = False

                        ' The annotation text is taken from the form's label, placed at the same
                        ' point as the feature, with an angle of 0.0.
                        Call FIMT.AppendAnnoFeatures("AnnoBreaks", 0.0, mEditor, pPnts, _
                            frmBrk.LabelValue)

                        RecalculateSpatialIndices()

                        activeMxDocument = CObj(mApp).Document
                        activeMxDocument.ActiveView.Refresh()
                    End If
                End With

                ' Closing and disposing here releases the form on the normal path; the Finally
                ' block also disposes it when an exception skips this step.
                frmBrk.Close()
                frmBrk.Dispose()

                'cleanup form variables after we're done
                activeMxDocument = Nothing
                frmBrk = Nothing
                pBrkCode = Nothing
                pPnts = Nothing
                pEditSketch = Nothing
                pFC = Nothing
                pLayerInfo = Nothing
                pBrkTypeCodedDom = Nothing
                BrackFLayer = Nothing
            End If

        Catch ex As Exception
            ' Handle the error here - it will typically occur during
            ' editing when you forget to specify a value for a required
            ' field that does not have an associated domain or default
            ' value. In this case, we simply abort the edit operation
            ' and log the error.
            If bInOperation Then
                ' Rolls back the partly built feature so no incomplete row is left in the edit
                ' session.
                mEditor.AbortOperation()
            End If
            Call Fimt.LogError(ex.ToString())
        Finally
            If Not frmBrk Is Nothing Then
                ' Runs on both success and failure, so the form is disposed even when an exception
                ' happens before the normal cleanup.
                frmBrk.Dispose()
            End If
        End Try
    End Sub

End Class
#End If
