' Lets the user change the type, width units, width and label on every selected feature of the
' FireLine layer in one step. OnCreate keeps the hook and the editor. Enabled turns the command on
' only when an edit session is open, the FIMT workspace and an editable FireLine layer are
' present, that layer has a selection, and the feature-type test passes. OnClick goes to
' OpenAttributeDialog. That method walks the layer's selection, pre-fills the dialog only when
' exactly one feature is selected, and writes back only the fields the dialog flags as changed.
' All of those writes happen inside one edit operation, which is aborted if an error occurs.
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
Imports ESRI.ArcGIS.Display

Imports ESRI.ArcGIS.Editor

Public NotInheritable Class cmdChangeFireLineAttributes
    Inherits BaseCommand
    Private m_application As IApplication
    ''' <summary>
    ''' Set from the same hook as m_application in OnCreate; Enabled and OpenAttributeDialog use it
    ''' to look up the FireLine layer and the document.
    ''' </summary>
    Private mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
    ''' <summary>
    ''' Taken once in OnCreate; OpenAttributeDialog wraps its writes in this editor's StartOperation
    ''' and StopOperation so they undo as a single step.
    ''' </summary>
    Private mEditor As IEditor
    ''' <summary>
    ''' Serves as the caption, tooltip, dialog title and name of the edit operation passed to
    ''' StopOperation.
    ''' </summary>
    Private Const TOOL_NAME As String = "Change FireLine Attributes"

    Public Sub New()
        MyBase.m_caption = TOOL_NAME
        MyBase.m_message = "Change attributes of the selected FIMT fireline."
        MyBase.m_toolTip = TOOL_NAME
        MyBase.m_name = "FIMTEditingNET_ChangeFireLineAttributes"

        Try
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Change FireLine Attributes Invalid Bitmap")
        End Try

    End Sub

    ''' <summary>
    ''' Each test runs only if every earlier one passed, so the cheaper session and workspace checks
    ''' come first. For example, with an edit session open but nothing selected in the FireLine
    ''' layer, LayerSelectionCount returns 0 and the result is False. Any exception is logged and
    ''' disables the command instead of reaching the framework.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Dim vResult As Boolean
            Dim lf As clsFIMTLayerInfo

            Try
                vResult = True
                If vResult Then vResult = EditInProgress(mMxApp)
                If vResult Then vResult = HasFimtWorkspace()
                If vResult Then
                    lf = GetFIMTLayerInfo(mMxApp, "FireLine")
                    ' Returns before CurrentLayer is read, so a missing layer lookup disables the
                    ' command without raising an error.
                    If lf Is Nothing Then Return False
                    vResult = Not lf.CurrentLayer Is Nothing
                    If vResult Then vResult = LayerIsEditable(lf.CurrentLayer)
                    If vResult Then vResult = LayerSelectionCount(lf.CurrentLayer) > 0
                    If vResult Then vResult = IsRightFeatureType(mMxApp, 3) ' line
                End If

                Return vResult
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            ' g_App is filled only while it is still empty, so the first command created sets it
            ' and later ones leave it alone.
            If g_App Is Nothing Then g_App = m_application

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
        ' Assigned whatever the hook's type is; with Option Strict Off the conversion is
        ' late-bound and is checked only at run time.
        mMxApp = hook

        '   Get an Editor Reference
        mEditor = GetEditor()
    End Sub

    Public Overrides Sub OnClick()
        OpenAttributeDialog()

    End Sub

    '   Open Attribute Dialog
    Public Sub OpenAttributeDialog()
        ' Flow: read the field indexes, open a cursor on the selection, show the dialog, then
        ' update every selected feature with the flagged values.
        Dim pLayer As IFeatureLayer
        Dim pFeature As IFeature
        Dim pfc As IFeatureClass
        Dim lTypeIndex As Integer, lWidthUnitIndex As Integer, lLabelIndex As Integer, lWidthIndex As Integer
        Dim pCursor As IFeatureCursor
        Dim pFselection As IFeatureSelection
        Dim lfinfo As clsFIMTLayerInfo

        Dim pApp As IApplication
        Dim mxDocument As ESRI.ArcGIS.ArcMapUI.IMxDocument
        Dim pSelSet As ISelectionSet
        Dim lWidth As Double
        Dim sLabel As String
        Dim bChangeType As Boolean, bChangeUnits As Boolean, bChangeWidth As Boolean, bChangeLabel As Boolean
        Dim bHasSelection As Boolean, bOnlyOneFeature As Boolean
        Dim lTypeChoice As Integer, lUnitChoice As Integer

        Try
            pLayer = Nothing
            pCursor = Nothing
            ' bHasSelection is True only between StartOperation and StopOperation, so the Catch
            ' block aborts only an operation that is actually open.
            bHasSelection = False

            lfinfo = GetFIMTLayerInfo(mMxApp, "FireLine")

            pLayer = lfinfo.CurrentLayer
            ' The ComReleaser frees the cursors registered with it when End Using is reached,
            ' including when an exception leaves the block.
            Using rls As New ESRI.ArcGIS.ADF.ComReleaser
                If Not pLayer Is Nothing Then
                    pfc = pLayer.FeatureClass

                    '   Get the Type Index from the attribute list
                    lTypeIndex = pfc.FindField("FLType")
                    ' FindField returns -1 for a missing field; loading each domain is guarded by
                    ' that value.
                    lWidthUnitIndex = pfc.FindField("LineWidthUnits")
                    lLabelIndex = pfc.FindField("Label")
                    lWidthIndex = pfc.FindField("LineWidth")

                    '   Loop through all selected features
                    pFselection = pLayer
                    pSelSet = pFselection.SelectionSet
                    pSelSet.Search(Nothing, False, pCursor)
                    rls.ManageLifetime(pCursor)

                    pFselection = pLayer
                    pSelSet = pFselection.SelectionSet
                    pSelSet.Search(Nothing, False, pCursor)
                    rls.ManageLifetime(pCursor)

                    ' The first feature is read before the dialog opens so it can supply the
                    ' defaults; the update loop later starts from this same feature rather than
                    ' reopening the cursor.
                    pFeature = pCursor.NextFeature
                    ' With two or more features selected, no single feature's values fit, so the
                    ' dialog is not pre-filled.
                    bOnlyOneFeature = pFselection.SelectionSet.Count = 1


                    Dim pUvidFiremove As New frmChangeFirelines
                    With pUvidFiremove
                        .Hide()

                        .Text = TOOL_NAME

                        If lTypeIndex <> -1 Then
                            '   if the number is positive then load the domain
                            .FirelineTypes = pfc.Fields.Field(lTypeIndex).Domain
                        End If

                        If lWidthUnitIndex <> -1 Then
                            '   load the domain
                            .UnitsOfMeasure = pfc.Fields.Field(lWidthUnitIndex).Domain
                        End If

                        ' DBNull becomes an empty label or 0 for the other fields. For example, a
                        ' feature with a null LineWidth and the label "Div A" opens the dialog
                        ' with width 0 and label "Div A".
                        If bOnlyOneFeature Then
                            'Default the form selection to the current feature.
                            .txtLabel.Text = IIf(IsDBNull(pFeature.Value(lLabelIndex)), "", pFeature.Value(lLabelIndex))
                            .txtWidth.Text = IIf(IsDBNull(pFeature.Value(lWidthIndex)), 0, pFeature.Value(lWidthIndex))

                            .FirelineType = IIf(IsDBNull(pFeature.Value(lTypeIndex)), 0, pFeature.Value(lTypeIndex))
                            .UnitOfMeasure = IIf(IsDBNull(pFeature.Value(lWidthUnitIndex)), 0, pFeature.Value(lWidthUnitIndex))
                        End If

                        .ShowDialog()
                    End With

                    ' On cancel, the form is disposed and no feature is touched.
                    If Not pUvidFiremove.Cancelled Then
                        '   retrieve the attribute list
                        bChangeType = pUvidFiremove.bChangeType
                        bChangeUnits = pUvidFiremove.bChangeUnits
                        bChangeWidth = pUvidFiremove.bChangeWidth
                        bChangeLabel = pUvidFiremove.bChangeLabel

                        lTypeChoice = pUvidFiremove.FirelineType
                        lUnitChoice = pUvidFiremove.UnitOfMeasure
                        ' A blank or whitespace-only width becomes 0; otherwise the text is
                        ' converted implicitly, so "12.5" gives 12.5.
                        lWidth = IIf(Len(Trim(pUvidFiremove.Feature_Width)) = 0, 0, pUvidFiremove.Feature_Width)

                        sLabel = pUvidFiremove.Feature_Label

                        pUvidFiremove.Dispose()
                        pUvidFiremove = Nothing

                        ' One operation covers every feature, so the whole batch undoes as a
                        ' single step.
                        mEditor.StartOperation()
                        bHasSelection = True

                        ' Fields whose change flag is off keep their stored value; Store writes
                        ' each feature before the cursor moves on.
                        Do Until pFeature Is Nothing
                            If bChangeType Then
                                '   set the Type field
                                pFeature.Value(lTypeIndex) = lTypeChoice
                            End If

                            If bChangeUnits Then
                                '   set the Units field
                                pFeature.Value(lWidthUnitIndex) = lUnitChoice
                            End If

                            If bChangeWidth Then
                                '   set the width
                                pFeature.Value(lWidthIndex) = lWidth
                            End If

                            If bChangeLabel Then
                                '   set the label
                                pFeature.Value(lLabelIndex) = sLabel
                            End If

                            '   Persist the data
                            pFeature.Store()

                            pFeature = pCursor.NextFeature
                        Loop

                        mEditor.StopOperation(TOOL_NAME)
                        bHasSelection = False

                        pApp = mMxApp
                        mxDocument = CType(pApp.Document, ESRI.ArcGIS.ArcMapUI.IMxDocument)
                        ' Redraws the view so the changed attributes, such as labels, show up at
                        ' once.
                        mxDocument.ActiveView.Refresh()
                    Else
                        pUvidFiremove.Dispose()
                        pUvidFiremove = Nothing

                    End If
                End If
            End Using
            pLayer = Nothing

        Catch ex As Exception
            ' Abort runs only when an operation is open and an editor exists; the error is then
            ' logged and not rethrown.
            If bHasSelection Then If Not mEditor Is Nothing Then mEditor.AbortOperation()
            LogError(ex.ToString)
        End Try

    End Sub

End Class
