' Copies the line features selected in the map, all from a single source layer, as new features in
' the FireLine layer of the current incident. Enabled requires an edit session, the FIMT
' workspace, an editable FireLine layer, any map selection and the line feature-type check.
' OnClick takes one of two paths. When the source is a shapefile or geodatabase layer that passes
' the FIMT or same-layer test, each field is copied through GetFIMTFieldInfo and
' GetFIMTFieldValue. Otherwise a dialog collects type, units, label, width, metadata and unit
' assignment, and these are stamped on every copy. Either path inserts all copies in one edit
' operation, then reports the count, recalculates spatial indices and refreshes the view. Option
' Compare Text makes the InStr and field-name comparisons below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Display


'   Command to launch the Copy To FireLines dialog
'   which allows you to copy any selected line feature from any other
'   layer into the FireLine layer for the current incident.
'   Note:  When copying you will be prompted for the type of Fireline.

Public NotInheritable Class cmdCopyToFireLines
    Inherits BaseCommand
    Private m_application As IApplication
    Private mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
    Private mEditor As IEditor

    ''' <summary>
    ''' -9 means no choice has been made yet. The first non-FIMT copy seeds these from the field
    ''' defaults; after OK they hold the user's picks, so the next click on the same instance
    ''' preselects them.
    ''' </summary>
    Private mlTypeCode As Integer = -9, mlUnitOfMeasure As Integer = -9
    Private Const TOOL_NAME As String = "Copy to Firelines"

    Public Sub New()
        MyBase.m_caption = "Copy To Fireline"
        MyBase.m_message = "Copy selected line features to create new firelines in the current FIMT incident."
        MyBase.m_toolTip = "Copy To Fireline"
        MyBase.m_name = "FIMTEditingNET_CopyToFireline"

        Try

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Copy to Firelines Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors the other command's setup but wraps it in a Try and does not set g_App.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)

        Try
            If Not hook Is Nothing Then
                m_application = CType(hook, IApplication)

                If TypeOf hook Is IMxApplication Then
                    MyBase.m_enabled = True
                Else
                    MyBase.m_enabled = False
                End If
            End If
            mMxApp = hook

            '   Get an Editor Reference
            mEditor = GetEditor()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Starts from MyBase.Enabled, which OnCreate sets to False outside ArcMap, so the other checks
    ''' never turn it on there.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim vResult As Boolean
            Dim lf As clsFIMTLayerInfo

            Try
                vResult = MyBase.Enabled
                If vResult Then vResult = EditInProgress(mMxApp)
                If vResult Then vResult = HasFimtWorkspace()
                If vResult Then
                    lf = GetFIMTLayerInfo(mMxApp, "FireLine")
                    If lf Is Nothing Then Return False
                    vResult = Not lf.CurrentLayer Is Nothing
                    If vResult Then vResult = LayerIsEditable(lf.CurrentLayer)
                    If vResult Then
                        Dim pMap As ESRI.ArcGIS.Carto.IMap
                        pMap = GetFocusMap(mMxApp)
                        ' Counts the selection across every layer of the focus map, because the
                        ' source features come from layers other than FireLine.
                        vResult = pMap.SelectionCount > 0
                    End If
                    If vResult Then vResult = IsRightFeatureType(mMxApp, 3) ' line
                End If

                Return vResult
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
        Dim pEnumFeature As ESRI.ArcGIS.Geodatabase.IEnumFeature

        Dim pfinfo As clsFIMTFieldInfo
        Dim lfinfo As clsFIMTLayerInfo

        Dim pFeatureBuffer As IFeatureBuffer
        Dim pFeatureCursor As IFeatureCursor
        Dim pPFLayer As IFeatureLayer
        Dim pfc As IFeatureClass
        Dim pFeature As IFeature
        Dim m_FF As IFeature
        Dim sSourceType As String, pMx As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim i As Integer, j As Integer

        Dim bFimt As Boolean, bSameLayer As Boolean
        Dim sLabel As String, sWidth As String
        Dim Result As String
        Dim pTempField As ESRI.ArcGIS.Geodatabase.IField
        Dim pfields As ESRI.ArcGIS.Geodatabase.IFields

        Dim pRecFeatures As List(Of Integer)

        Dim lTypeIndex As Integer, lWidthUnitIndex As Integer
        Dim lWidthIndex As Integer, lLabelIndex2 As Integer

        Dim fimtMetadata As clsFIMTMetadataNET
        Dim frmUnitA As clsUnitAssignmentDH
        Dim bCancelled As Boolean
        Dim bInOperation As Boolean = False

        Try
            ' A selection spanning several layers is refused before any editing starts.
            If Not IsOneSourceLay(mMxApp) Then
                MsgBox("Select features from only one source layer to import", vbExclamation, TOOL_NAME)
                Exit Sub
            Else
                sSourceType = GetSourceLayType(mMxApp)
            End If


            pPFLayer = Nothing
            Dim pMap As ESRI.ArcGIS.Carto.IMap
            pMap = GetFocusMap(mMxApp)
            Dim pSel As ESRI.ArcGIS.Carto.ISelection
            pSel = pMap.FeatureSelection
            ' The map's selection is walked as an enumeration; both branches call Reset and then
            ' Next until Nothing is returned.
            pEnumFeature = pSel

            pFeatureBuffer = Nothing
            pFeatureCursor = Nothing

            lfinfo = GetFIMTLayerInfo(mMxApp, "FireLine")

            pPFLayer = lfinfo.CurrentLayer

            pfc = pPFLayer.FeatureClass

            'Enable large feature editing for the FIMT FireLine Layer
            EnableLargeFeatureEditing(pfc)

            ' Supplies the spatial reference each copied shape is projected into, the workspace
            ' used for field values, and the contact details used for metadata.
            Dim pIncidentInfo As IIncidentInfo = GetIncidentInfo()

            '   If the source lay is either a shapefile or a geodatabase featureclass
            '   then get its attribute information else get it from shapes
            If InStr(sSourceType, "Shapefile") > 0 Or InStr(sSourceType, "Geodatabase") > 0 Then
                ' Only source types whose text contains "Shapefile" or "Geodatabase", in any case,
                ' are tested for FIMT attributes; any other source goes to the dialog path.
                bFimt = IsFIMTLayer(mMxApp, 30, pfc)
                bSameLayer = IsSameLayer(mMxApp, "PerimeterSector")
            Else
                bFimt = False
                bSameLayer = False
            End If

            ' Collects the object IDs returned by InsertFeature, one per copied feature.
            pRecFeatures = New List(Of Integer)

            ' Each insert cursor created in the loops is registered here and released at End
            ' Using.
            Using rls As New ESRI.ArcGIS.ADF.ComReleaser

                If bFimt Or bSameLayer Then
                    Result = "Source FIRELINE attributes are in FIMT Format."
                    '   Start Editing
                    mEditor.StartOperation()
                    bInOperation = True

                    ' Reset makes the walk start from the first selected feature even if the
                    ' enumeration was used before.
                    pEnumFeature.Reset()
                    m_FF = pEnumFeature.Next

                    j = 0

                    Do Until m_FF Is Nothing
                        '   Create a new feature buffer in memory
                        pFeatureBuffer = pfc.CreateFeatureBuffer

                        '   Create a Feature Cursor object to hold in memory features
                        pFeatureCursor = pfc.Insert(True)
                        ' A new buffered insert cursor is created for each source feature and
                        ' flushed before the next one is opened, while the operation is still
                        ' open.
                        rls.ManageLifetime(pFeatureCursor)

                        pFeature = pFeatureBuffer
                        pfields = pFeature.Fields

                        ' The geometry is projected into the incident's spatial reference. OID and
                        ' Blob fields are skipped. Any other field is filled only when
                        ' GetFIMTFieldInfo knows its name; otherwise it keeps the buffer's
                        ' default.
                        For i = 0 To pfields.FieldCount - 1
                            pTempField = pfields.Field(i)
                            If pTempField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                                pFeature.Shape = ProjectInFeature(pIncidentInfo.IncidentSpatialRef, m_FF)
                            ElseIf Not pTempField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID And Not pTempField.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeBlob Then
                                pfinfo = GetFIMTFieldInfo(mMxApp, pTempField.Name)

                                If Not pfinfo Is Nothing Then
                                    ' When copying from the same layer, FLType and LineWidthUnits
                                    ' are reset to "0" and LineWidth to 0, so a source with width
                                    ' 30 yields a copy with width 0; all other fields are copied
                                    ' as usual.
                                    If bSameLayer Then
                                        If pTempField.Name = "FLType" Or pTempField.Name = "LineWidthUnits" Then
                                            pFeature.Value(i) = "0"
                                        ElseIf bSameLayer And pTempField.Name = "LineWidth" Then
                                            pFeature.Value(i) = 0
                                        Else
                                            pFeature.Value(i) = GetFIMTFieldValue(pfinfo, pTempField, m_FF, pIncidentInfo.IncidentWorkspace)
                                        End If
                                    Else
                                        pFeature.Value(i) = GetFIMTFieldValue(pfinfo, pTempField, m_FF, pIncidentInfo.IncidentWorkspace)
                                    End If
                                End If
                            End If
                        Next

                        Dim lRecID As Integer
                        ' InsertFeature returns the new object ID of the inserted row.
                        lRecID = pFeatureCursor.InsertFeature(pFeatureBuffer)
                        pRecFeatures.Add(lRecID)
                        ' The cursors are opened with buffering, so each is flushed before the
                        ' next is opened, while the edit operation is still open.
                        pFeatureCursor.Flush()

                        ' This running count is the number reported in the final message.
                        j = j + 1
                        m_FF = pEnumFeature.Next
                    Loop

                    '   Stop Editing
                    mEditor.StopOperation(TOOL_NAME)
                    bInOperation = False
                Else
                    Result = "Source FIRELINE attributes are in NON-FIMT Format."

                    '   Use the Copy Features to FireLine dialog rather than autofill code so we can use the
                    '   unit assignment form to properly populate the daily summary tables in the geodatabase.
                    '   Get the Type Index from the attribute list
                    lTypeIndex = pfc.Fields.FindField("FLType")
                    ' The field default is used only while no choice has been stored. For example,
                    ' on the first click a default of 2 is preselected; if the user then picks 4,
                    ' the next click preselects 4.
                    If lTypeIndex > -1 Then
                        ' Use the Defaults for Types and Units if available
                        If mlTypeCode = -9 Then mlTypeCode = pfc.Fields.Field(lTypeIndex).DefaultValue
                    Else
                        ' The copy continues without the field; the -1 index later stops the type
                        ' from being written.
                        MsgBox("The Type field was not found in the Fireline " & vbNewLine & "feature class.  The type will not be set.", MsgBoxStyle.Critical, TOOL_NAME)
                    End If

                    lWidthUnitIndex = pfc.Fields.FindField("LineWidthUnits")
                    If lWidthUnitIndex > -1 Then
                        ' Use the Defaults for Types and Units if available
                        If mlUnitOfMeasure = -9 Then mlUnitOfMeasure = pfc.Fields.Field(lWidthUnitIndex).DefaultValue
                    Else
                        MsgBox("The 'LineWidthUnits' field was not found in the Fireline " & vbNewLine & "feature class.  The units will not be set.", MsgBoxStyle.Critical, TOOL_NAME)
                    End If

                    ' Using disposes the form after Close, even if something inside the block
                    ' fails.
                    Using pUvidFiremove As New frmFirelineType
                        pUvidFiremove.Hide()

                        pUvidFiremove.Text = TOOL_NAME
                        If lTypeIndex <> -1 Then
                            '   if the number is positive then load the domain
                            pUvidFiremove.FirelineTypes = pfc.Fields.Field(lTypeIndex).Domain
                            pUvidFiremove.FirelineType = mlTypeCode
                        End If

                        If lWidthUnitIndex <> -1 Then
                            '   load the domain
                            pUvidFiremove.UnitsOfMeasure = pfc.Fields.Field(lWidthUnitIndex).Domain
                            pUvidFiremove.UnitOfMeasure = mlUnitOfMeasure
                        End If

                        ' Captures the date and the time as HHmm, so 14:05 gives "1405", along
                        ' with the incident contact details. SaveMetadata later writes these
                        ' values onto each new feature.
                        fimtMetadata = New clsFIMTMetadataNET With {
                            .IncidentWorkspace = GetFIMTWorkspace(),
                            .CaptureDate = Today,
                            .CaptureTime = Now.ToString("HHmm"),
                            .Agency = pIncidentInfo.IncidentAgency,
                            .Contact = pIncidentInfo.IncidentContact,
                            .Phone = pIncidentInfo.IncidentPhone,
                            .Email = pIncidentInfo.IncidentEmail,
                            .Comments = pIncidentInfo.IncidentComments
                        }
                        pUvidFiremove.FireMetadata = fimtMetadata

                        ' The dialog fills this unit assignment object; SaveFeatureAssignment then
                        ' applies it to each copy.
                        frmUnitA = New clsUnitAssignmentDH
                        pUvidFiremove.UnitA = frmUnitA

                        pUvidFiremove.mMxApp = mMxApp
                        pUvidFiremove.m_bCreateNewFeature = True

                        pUvidFiremove.ShowDialog()

                        ' Read before Close; sLabel and sWidth are set only when the dialog was
                        ' not cancelled.
                        bCancelled = pUvidFiremove.Cancelled
                        If Not pUvidFiremove.Cancelled Then
                            ' Set these Defaults for the Type and Unit of Measure for fields when copying
                            mlTypeCode = pUvidFiremove.FirelineType
                            mlUnitOfMeasure = pUvidFiremove.UnitOfMeasure

                            sLabel = pUvidFiremove.Feature_Label
                            sWidth = pUvidFiremove.Feature_Width
                        End If
                        pUvidFiremove.Close()

                    End Using

                    ' Leaving here happens before StartOperation, so a cancel writes nothing and
                    ' skips the message and refresh.
                    If bCancelled Then Exit Sub

                    '   Start Editing
                    mEditor.StartOperation()
                    bInOperation = True

                    pEnumFeature.Reset()
                    m_FF = pEnumFeature.Next

                    j = 0

                    Do Until m_FF Is Nothing
                        '   Create a new feature buffer in memory
                        pFeatureBuffer = pfc.CreateFeatureBuffer

                        '   Create a Feature Cursor object to hold in memory features
                        pFeatureCursor = pfc.Insert(True)
                        rls.ManageLifetime(pFeatureCursor)

                        pFeature = pFeatureBuffer
                        pFeature.Shape = ProjectInFeature(pIncidentInfo.IncidentSpatialRef, m_FF)

                        ' The type or units are written only when the field exists and a code is
                        ' known, that is, not -9.
                        If Not lTypeIndex = -1 And Not (mlTypeCode = -9) Then pFeature.Value(lTypeIndex) = mlTypeCode
                        If Not lWidthUnitIndex = -1 And Not (mlUnitOfMeasure = -9) Then pFeature.Value(lWidthUnitIndex) = mlUnitOfMeasure

                        lLabelIndex2 = pFeature.Fields.FindField("Label")

                        If lLabelIndex2 > -1 Then
                            ' A blank or whitespace-only label is stored as an empty string.
                            If Not IsDBNull(sLabel) And Len(Trim(sLabel)) <> 0 Then
                                pFeature.Value(lLabelIndex2) = sLabel
                            Else
                                pFeature.Value(lLabelIndex2) = ""
                            End If
                        Else
                            MsgBox("The Label field was not found in the Fireline " & vbNewLine & "feature class. The Label will not be set.", MsgBoxStyle.Critical, TOOL_NAME)
                        End If

                        lWidthIndex = pFeature.Fields.FindField("LineWidth")
                        If lWidthIndex > -1 Then
                            ' Width is written only when the text is not blank. CDbl turns "12.5"
                            ' into 12.5; text that is not numeric throws, and the Catch block then
                            ' aborts every copy made in this click.
                            If Not IsDBNull(sWidth) And Len(Trim(sWidth)) <> 0 Then
                                pFeature.Value(lWidthIndex) = CDbl(sWidth)
                            End If
                        Else
                            MsgBox("The LineWidth field was not found in the Fireline " & vbNewLine & "feature class. The width will not be set.",
                                   MsgBoxStyle.Critical, TOOL_NAME)
                        End If

                        ' The metadata is written into the buffer before the insert, so it lands
                        ' on the new row.
                        fimtMetadata.SaveMetadata(pFeature)

                        ' For every copied feature, SetUpdateTrue is called before
                        ' SaveFeatureAssignment, and both run before the insert.
                        frmUnitA.SetUpdateTrue()
                        frmUnitA.SaveFeatureAssignment(pFeature)
                        '   Persist the data
                        Dim lRecID As Integer
                        lRecID = pFeatureCursor.InsertFeature(pFeatureBuffer)
                        pRecFeatures.Add(lRecID)
                        pFeatureCursor.Flush()

                        j = j + 1
                        m_FF = pEnumFeature.Next
                    Loop

                    '   Stop Editing
                    mEditor.StopOperation(TOOL_NAME)
                    bInOperation = False

                End If
            End Using

            ' Result tells which branch produced the copies.
            MsgBox(j & " Feature(s) copied into Fireline featurelayer." & vbNewLine & Result, MsgBoxStyle.Information, TOOL_NAME)

            ' Recalculate Spatial Indices
            RecalculateSpatialIndices()

            ' Refreshes through the application's document so the new firelines are drawn.
            pMx = m_application.Document
            pMx.ActiveView.Refresh()

            pPFLayer = Nothing
            pFeatureBuffer = Nothing

            pMx = Nothing

        Catch ex As Exception
            ' Aborting the open operation rolls back every copy inserted so far in this click,
            ' even ones already flushed; the error is then logged.
            If bInOperation Then mEditor.AbortOperation()
            LogError(ex.ToString)
        End Try

    End Sub

End Class
