' Edits attribute values of the features selected in the FirePoint layer through a dialog, run as
' an ArcMap command. OnCreate stores the hook as the application and fetches the editor, and both
' Enabled and OnClick depend on those fields. Enabled runs a chain of checks, each evaluated only
' if all earlier ones passed. OnClick finds the field indexes and pre-fills the dialog from the
' first selected feature when exactly one is selected. After the user confirms, it writes only the
' fields the dialog flags as changed to every feature the selection cursor returns, all inside one
' editor operation that is aborted if an exception is raised.
Option Compare Text

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports System.Diagnostics
Imports System.Convert

Public NotInheritable Class cmdChangeFirePointAttributes : Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
    Private m_application As IApplication
    Private mMxApp As IMxApplication
    ''' <summary>
    ''' Set once in OnCreate; OnClick uses it to start, stop or abort the edit operation, so it
    ''' stays Nothing if GetEditor threw there.
    ''' </summary>
    Private mEditor As IEditor
    ''' <summary>
    ''' Serves both as the dialog title and as the operation name passed to StopOperation, which
    ''' labels the undo entry.
    ''' </summary>
    Private Const TOOL_NAME As String = "Change FirePoint Attributes"

    Public Sub New()

        MyBase.m_caption = "Change Fire Point Attributes"
        MyBase.m_message = "Change attributes of the selected FIMT fire point."
        MyBase.m_toolTip = "Change Fire Point Attributes"
        MyBase.m_name = "FIMTEditingNET_ChangeFirePointAttributes"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Change FirePoint Attributes Invalid Bitmap")
        End Try
    End Sub

#Region "Overridden Properties and Methods of Baseclass"

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim blnEnabled As Boolean

            Try
                blnEnabled = True
                ' Any exception in these checks disables the command instead of escaping into the
                ' UI; it is logged.
                If blnEnabled Then blnEnabled = EditInProgress(mMxApp)
                If blnEnabled Then blnEnabled = HasFimtWorkspace()

                If blnEnabled Then
                    Dim lyrInfo As clsFIMTLayerInfo
                    lyrInfo = GetFIMTLayerInfo(mMxApp, "FirePoint")
                    ' Without FirePoint layer info the command is disabled at once, before the
                    ' layer itself is inspected.
                    If lyrInfo Is Nothing Then Return False

                    blnEnabled = (Not lyrInfo.CurrentLayer Is Nothing)
                    If blnEnabled Then blnEnabled = LayerIsEditable(lyrInfo.CurrentLayer)
                    If blnEnabled Then blnEnabled = (LayerSelectionCount(lyrInfo.CurrentLayer) > 0)
                    ' Besides the layer having at least one selected feature, the selection must
                    ' also pass SelectionHasOnePoint on the application.
                    If blnEnabled Then blnEnabled = SelectionHasOnePoint(mMxApp)
                End If

                Return blnEnabled
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook IsNot Nothing Then
            m_application = CType(hook, IApplication)
            ' Enabled only when hosted by an IMxApplication; any other host leaves m_enabled
            ' False.
            If TypeOf (hook) Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

        Try
            ' The hook is converted without a type test; the Try logs a failed conversion or
            ' GetEditor call and leaves the fields unset.
            mMxApp = hook
            mEditor = GetEditor()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnClick()

        ' True only between StartOperation and StopOperation, so the catch knows whether an
        ' operation is open to abort.
        Dim blnStartEdit As Boolean = False
        Dim saveFeature As IFeature

        Try

            Dim currentLayer As IFeatureLayer = Nothing
            Dim saveCursor As IFeatureCursor = Nothing
            Dim lyrInfo As clsFIMTLayerInfo
            lyrInfo = GetFIMTLayerInfo(mMxApp, "FirePoint")
            currentLayer = lyrInfo.CurrentLayer
            ' ComReleaser releases every cursor given to ManageLifetime when the Using block ends,
            ' including when an exception leaves it.
            Using compRel As New ComReleaser
                If Not currentLayer Is Nothing Then

                    Dim pFC As IFeatureClass
                    pFC = currentLayer.FeatureClass

                    ' Get the index of the attributes to be changed
                    Dim intCIdx As Integer = pFC.FindField("PTType")
                    Dim intLabel As Integer = pFC.FindField("Label")
                    Dim intName As Integer = pFC.FindField("PointName")
                    Dim intAngle As Integer = pFC.FindField("PointAngle")
                    Dim intSpeed As Integer = pFC.FindField("PointSpeed")
                    Dim intDate As Integer = pFC.FindField("PointDate")
                    Dim intTime As Integer = pFC.FindField("PointTime")

                    Dim pFSelection As IFeatureSelection
                    Dim pSelSet As ISelectionSet
                    pFSelection = CType(currentLayer, IFeatureSelection)
                    pSelSet = pFSelection.SelectionSet

                    ' Determine if selected feature may be changed.
                    saveCursor = Nothing
                    pSelSet.Search(Nothing, False, saveCursor)
                    compRel.ManageLifetime(saveCursor)

                    pFSelection = CType(currentLayer, IFeatureSelection)
                    pSelSet = pFSelection.SelectionSet
                    ' This cursor supplies the feature shown in the dialog and, through later
                    ' NextFeature calls, the rest of the features to update; recycling is False so
                    ' each returned feature is its own object that can be stored.
                    pSelSet.Search(Nothing, False, saveCursor)
                    compRel.ManageLifetime(saveCursor)
                    saveFeature = saveCursor.NextFeature
                    ' Only a single selection pre-fills the dialog; with several selected, the
                    ' form keeps its own defaults.
                    Dim blnSingleFeatureSelected As Boolean = (pFSelection.SelectionSet.Count = 1)

                    Dim dlgInstance As New frmChangePoints

                    With dlgInstance
                        .Hide()
                        .Text = TOOL_NAME

                        If intCIdx <> -1 Then
                            ' The choices of point type come from the coded value domain of the
                            ' PTType field.
                            .FirepointTypes = CType(pFC.Fields.Field(intCIdx).Domain, ICodedValueDomain)
                        End If

                        'Display the label and pt name of the first point
                        If blnSingleFeatureSelected Then
                            ' Nulls show as empty text; IIf evaluates both branches, so Value is
                            ' read even when it is null.
                            .Label = CType(IIf(IsDBNull(saveFeature.Value(intLabel)), "", saveFeature.Value(intLabel)), String)
                            .PointName = CType(IIf(IsDBNull(saveFeature.Value(intName)), "", saveFeature.Value(intName)), String)

                            Dim AngleStr As String
                            ' Angle and speed pass through a string so that null or blank both
                            ' become 0 before the Double conversion, e.g. a stored 45 becomes "45"
                            ' and then 45.0.
                            AngleStr = CType(IIf(IsDBNull(saveFeature.Value(intAngle)), "0", saveFeature.Value(intAngle)), String)
                            If Len(Trim(AngleStr)) = 0 Then AngleStr = "0"
                            .PointAngle = CType(AngleStr, Double)

                            Dim SpeedStr As String
                            SpeedStr = CType(IIf(IsDBNull(saveFeature.Value(intSpeed)), 0, saveFeature.Value(intSpeed)), String)
                            If Len(Trim(SpeedStr)) = 0 Then SpeedStr = "0"
                            .PointSpeed = CType(SpeedStr, Double)

                            .PointTime = CType(IIf(IsDBNull(saveFeature.Value(intTime)), "", saveFeature.Value(intTime)), String)
                            ' A null type becomes code 0.
                            .FirepointType = CType(IIf(IsDBNull(saveFeature.Value(intCIdx)), 0, saveFeature.Value(intCIdx)), Integer)

                            ' PointDate is set only for a non-null value that IsDate accepts;
                            ' otherwise the form keeps its default.
                            If Not IsDBNull(saveFeature.Value(intDate)) Then
                                If IsDate(saveFeature.Value(intDate)) Then
                                    .PointDate = CType(saveFeature.Value(intDate), Date)
                                End If
                            End If
                        End If

                        ' Execute the form.
                        .ShowDialog()
                    End With

                    ' Values and bChange flags are copied out first, because the form is disposed
                    ' before the update loop reads them.
                    If Not dlgInstance.Cancelled Then
                        ' Change the attributes of the selected feature's
                        Dim intNewCode As Integer
                        Dim strNewLabel As String
                        Dim strNewName As String
                        Dim sngNewAngle As Double
                        Dim dblNewSpeed As Double
                        Dim datNewDate As Date
                        Dim strNewTime As String

                        Dim blnChangeCode As Boolean
                        Dim blnChangeLabel As Boolean
                        Dim blnChangeName As Boolean
                        Dim blnChangeAngle As Boolean
                        Dim blnChangeSpeed As Boolean
                        Dim blnChangeDate As Boolean
                        Dim blnChangeTime As Boolean
                        With dlgInstance
                            intNewCode = dlgInstance.FirepointType
                            strNewLabel = dlgInstance.Label
                            strNewName = dlgInstance.PointName
                            sngNewAngle = dlgInstance.PointAngle
                            dblNewSpeed = dlgInstance.PointSpeed
                            datNewDate = dlgInstance.PointDate
                            strNewTime = dlgInstance.PointTime

                            blnChangeCode = .bChangeType
                            blnChangeLabel = .bChangeLabel
                            blnChangeName = .bChangeName
                            blnChangeAngle = .bChangeAngle
                            blnChangeSpeed = .bChangeSpeed
                            blnChangeDate = .bChangeDate
                            blnChangeTime = .bChangeTime
                        End With
                        dlgInstance.Dispose()

                        ' One operation covers the whole loop, so every feature changed here is
                        ' undone as one step.
                        mEditor.StartOperation()
                        blnStartEdit = True
                        ' Update all selected firepoints with the user entered info
                        While Not saveFeature Is Nothing
                            If blnChangeCode And intCIdx <> -1 Then saveFeature.Value(intCIdx) = intNewCode
                            If blnChangeLabel And intLabel <> -1 Then saveFeature.Value(intLabel) = strNewLabel
                            If blnChangeName And intName <> -1 Then saveFeature.Value(intName) = strNewName
                            If blnChangeAngle And intAngle <> -1 Then saveFeature.Value(intAngle) = sngNewAngle
                            If blnChangeSpeed And intSpeed <> -1 Then saveFeature.Value(intSpeed) = dblNewSpeed
                            If blnChangeDate And intDate <> -1 Then saveFeature.Value(intDate) = datNewDate
                            If blnChangeTime And intTime <> -1 Then saveFeature.Value(intTime) = strNewTime
                            ' Each feature is stored as soon as its values are set, still inside
                            ' the open operation.
                            saveFeature.Store()
                            saveFeature = saveCursor.NextFeature
                        End While
                        mEditor.StopOperation(TOOL_NAME)
                        blnStartEdit = False
                        Dim pApplication As IApplication = mMxApp
                        Dim pDoc As IMxDocument = pApplication.Document
                        ' Redraws the active view so the map reflects the stored changes.
                        pDoc.ActiveView.Refresh()
                    Else
                        dlgInstance.Dispose()
                        dlgInstance = Nothing
                    End If

                End If
            End Using

            currentLayer = Nothing
            currentLayer = Nothing

        Catch ex As Exception
            ' Aborts only when an operation was started and not yet stopped; failures before
            ' StartOperation or after StopOperation are just logged.
            If blnStartEdit Then
                If Not mEditor Is Nothing Then
                    mEditor.AbortOperation()
                End If
            End If
            Call LogError(ex.ToString)
        End Try
    End Sub

#End Region

End Class
