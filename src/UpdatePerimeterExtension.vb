' Keeps fire-incident features consistent while they are edited in ArcMap. On startup it joins the
' editor's change and delete events. Each change stamps the capture date and time fields, then
' branches on geometry type and on which incident layer owns the feature's class. A reshaped
' perimeter polygon starts sector and breakpoint synchronization through clsSectorSync and
' clsBreakPointSync, and a deleted perimeter has its breakpoints and sectors removed; a reshaped
' sector, or a breakpoint already tied to a perimeter, gets its original geometry back. Both
' handlers share the bUpdating guard, and Enabled lets a caller switch off change handling.
Option Compare Text
Imports ESRI.ArcGIS.Desktop.AddIns
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Public Class UpdatePerimeterExtension
    Inherits ESRI.ArcGIS.Desktop.AddIns.Extension
    Implements IFirePerimeterUpdate

    Private mMXApp As IMxApplication
    ''' <summary>
    ''' Set only while the sync calls run, and both handlers return at once while it is True, so
    ''' editor events raised during a sync are not handled a second time. Each handler's Catch
    ''' clears it, so an exception does not leave all later edits ignored.
    ''' </summary>
    Private bUpdating As Boolean = False
    ''' <summary>
    ''' Backs Enabled, and only the change handler reads it, so perimeter deletes are still
    ''' synchronized when it is False.
    ''' </summary>
    Private bEnabled As Boolean = True


    ''' <summary>
    ''' This and pBreakpointSync are created on the first perimeter change or delete and then reused
    ''' for the life of the extension.
    ''' </summary>
    Private pSectorSync As clsSectorSync
    Private pBreakpointSync As clsBreakPointSync
    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Field initializer, so the editor is fetched once, when the extension object is built and
    ''' before OnStartup attaches the handlers.
    ''' </summary>
    Private ReadOnly m_editorEvent As ESRI.ArcGIS.Editor.IEditEvents_Event = _
        TryCast(modCom_Editing.GetEditor(), ESRI.ArcGIS.Editor.IEditEvents_Event)

    Private ReadOnly Property EditorEvents() As ESRI.ArcGIS.Editor.IEditEvents_Event
        Get
            Return m_editorEvent
        End Get
    End Property

    ''' <summary>
    ''' Keeps the application for the sync classes and joins the editor's change and delete events.
    ''' </summary>
    Protected Overrides Sub OnStartup()
        mMXApp = My.ArcMap.ThisApplication
        AddHandler EditorEvents.OnChangeFeature, AddressOf mEditEvents_OnChangeFeature
        AddHandler EditorEvents.OnDeleteFeature, AddressOf mEditEvents_OnDeleteFeature
    End Sub

#Region "Event_Methods"

    ''' <summary>
    ''' Runs for every feature the editor changes. It exits early when disabled, when a sync is
    ''' already running, or when the object is not a feature; only shape changes in a FIMT workspace
    ''' go on to the per-geometry branches.
    ''' </summary>
    Private Sub mEditEvents_OnChangeFeature(ByVal obj As IObject)

        Dim i As Integer
        Dim pFeat As IFeature
        Try
            If Me.bEnabled = False Then
                Exit Sub
            End If
            If Me.bUpdating = True Then
                Exit Sub
            End If
            ' Return if not a feature
            If TypeOf obj Is ESRI.ArcGIS.Geodatabase.IFeature = False Then
                Exit Sub
            End If
            pFeat = CType(obj, ESRI.ArcGIS.Geodatabase.IFeature)

            'update the date and time
            Me.UpdateDateTime(pFeat)

            ' Attribute-only edits stop here.
            If ShapeChanged(pFeat) Then
                If HasFimtWorkspace() Then
                    If FeatureIsPolygon(pFeat) Then
                        If FeatureIsIncidentLayer(pFeat, "FirePerimeter") Then
                            UpdateDateTime(pFeat)
                            If pSectorSync Is Nothing Then
                                pSectorSync = New clsSectorSync
                            End If
                            If pBreakpointSync Is Nothing Then
                                pBreakpointSync = New clsBreakPointSync
                            End If
                            ' Sectors are updated first, then the perimeter's breakpoints are
                            ' deleted and regenerated, all inside the guard.
                            Me.bUpdating = True
                            pSectorSync.UpdatePerimSectors(mMXApp, pFeat)
                            pBreakpointSync.DeleteBreakPoints(mMXApp, pFeat)
                            pBreakpointSync.UpdatePerimPoints(mMXApp, pFeat)
                            Me.bUpdating = False
                        End If

                    ElseIf FeatureIsLine(pFeat) Then
                        ' A reshaped sector line with a nonzero PerimeterID is put back to its
                        ' pre-edit shape, so its geometry cannot be edited by hand while it
                        ' belongs to a perimeter.
                        If FeatureIsSector(pFeat) Then
                            ResetFeature(pFeat)
                        End If
                        If FeatureIsIncidentLayer(pFeat, "FireLine") Then
                            UpdateDateTime(pFeat)
                        End If

                    ElseIf FeatureIsPoint(pFeat) Then
                        If FeatureIsBreakpoint(pFeat) Then
                            ' Looked up by alias here, whereas FeatureIsBreakpoint uses the field
                            ' name; if no alias matches, i is -1 and the breakpoint keeps its edit
                            ' without a stamp.
                            i = pFeat.Fields.FindFieldByAliasName("PerimeterID")
                            If (i > -1) Then
                                ' Example: with PerimeterID -1 the moved breakpoint keeps its new
                                ' position and gets fresh capture stamps; with PerimeterID 12 its
                                ' shape is reverted by ResetFeature.
                                If (pFeat.Value(i) = -1) Then
                                    UpdateDateTime(pFeat)
                                Else
                                    ResetFeature(pFeat)
                                End If
                            End If
                        End If
                        If FeatureIsIncidentLayer(pFeat, "FirePoint") Then
                            UpdateDateTime(pFeat)
                        End If
                    End If
                End If
            End If

            pFeat = Nothing
        Catch ex As Exception
            ' Clears the guard so a failure in the middle of a sync does not suppress later edits.
            Me.bUpdating = False
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Handles deletes of perimeter polygons only; other deletes fall through. It checks the
    ''' bUpdating guard but not Enabled, and removes breakpoints before sectors.
    ''' </summary>
    Private Sub mEditEvents_OnDeleteFeature(ByVal obj As IObject)

        Dim pFeat As IFeature
        Try
            If bUpdating = True Then
                Exit Sub
            End If
            ' Return if not a feature
            If TypeOf obj Is ESRI.ArcGIS.Geodatabase.IFeature = False Then
                Exit Sub
            End If
            pFeat = CType(obj, ESRI.ArcGIS.Geodatabase.IFeature)
            If HasFimtWorkspace() Then
                If FeatureIsPolygon(pFeat) Then
                    If FeatureIsIncidentLayer(pFeat, "FirePerimeter") Then
                        If pSectorSync Is Nothing Then
                            pSectorSync = New clsSectorSync
                        End If
                        If pBreakpointSync Is Nothing Then
                            pBreakpointSync = New clsBreakPointSync
                        End If
                        Me.bUpdating = True
                        pBreakpointSync.DeleteBreakPoints(mMXApp, pFeat)
                        pSectorSync.DeleteSectors(mMXApp, pFeat)
                        Me.bUpdating = False

                    End If
                End If
            End If

            pFeat = Nothing
        Catch ex As Exception
            Me.bUpdating = False
            LogError(ex.ToString)
            ' Unlike the change handler, a failure here also calls SyncWarning after logging.
            SyncWarning()
        End Try

    End Sub
#End Region

#Region "Feature_Class"
    ''' <summary>
    ''' This and the line and point tests read the shape type from the feature's class, so every
    ''' feature of one class is classified the same way; any exception is logged and read as False,
    ''' so the caller's branch is skipped.
    ''' </summary>
    Private Function FeatureIsPolygon(ByRef Feat As IFeature) As Boolean

        Dim pFeatClass As IFeatureClass
        Try
            pFeatClass = CType(Feat.Class, IFeatureClass)
            FeatureIsPolygon = (pFeatClass.ShapeType = esriGeometryType.esriGeometryPolygon)
            pFeatClass = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsPolygon = False
        End Try

    End Function

    Private Function FeatureIsLine(ByRef Feat As IFeature) As Boolean

        Dim pFeatClass As IFeatureClass
        Try
            pFeatClass = CType(Feat.Class, IFeatureClass)
            FeatureIsLine = (pFeatClass.ShapeType = esriGeometryType.esriGeometryPolyline)
            pFeatClass = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsLine = False
        End Try

    End Function
    Private Function FeatureIsPoint(ByRef Feat As IFeature) As Boolean

        Dim pFeatClass As IFeatureClass
        Try
            pFeatClass = CType(Feat.Class, IFeatureClass)
            FeatureIsPoint = (pFeatClass.ShapeType = esriGeometryType.esriGeometryPoint)
            pFeatClass = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsPoint = False
        End Try

    End Function
    ''' <summary>
    ''' True only when the feature's class is the same object as the AssignmentBreak layer's feature
    ''' class and PerimeterID holds a value other than DBNull; -1 counts as a value.
    ''' </summary>
    Private Function FeatureIsBreakpoint(ByRef Feat As IFeature) As Boolean
        Dim pFeatLay As IFeatureLayer
        Dim pLayerInfo As clsFIMTLayerInfo
        Try
            ' Return False
            pFeatLay = Nothing
            FeatureIsBreakpoint = False

            pLayerInfo = GetFIMTLayerInfo(mMXApp, "AssignmentBreak")
            pFeatLay = pLayerInfo.CurrentLayer
            If pFeatLay.FeatureClass Is Feat.Class Then
                If Not IsDBNull(Feat.Value(Feat.Fields.FindField("PerimeterID"))) Then
                    FeatureIsBreakpoint = True
                End If
            End If
            pLayerInfo = Nothing
            pFeatLay = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsBreakpoint = False

        End Try
    End Function

    ''' <summary>
    ''' Resolves the named layer through GetFIMTLayerInfo on every call and compares feature classes
    ''' by object identity; if the lookup or the comparison throws, the result is False.
    ''' </summary>
    Private Function FeatureIsIncidentLayer(ByRef Feat As IFeature, ByRef strLayName As String) As Boolean
        Dim pFeatureLayer As IFeatureLayer
        Dim pFimtLayInfo As clsFIMTLayerInfo


        Try
            pFeatureLayer = Nothing

            pFimtLayInfo = GetFIMTLayerInfo(mMXApp, strLayName)
            pFeatureLayer = pFimtLayInfo.CurrentLayer

            FeatureIsIncidentLayer = (pFeatureLayer.FeatureClass Is Feat.Class)

            pFeatureLayer = Nothing
            pFimtLayInfo = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsIncidentLayer = False
        End Try
    End Function

    Private Function ShapeChanged(ByRef Feat As IFeature) As Boolean
        Dim pFeatureChanges As ESRI.ArcGIS.Geodatabase.IFeatureChanges
        Try
            pFeatureChanges = CType(Feat, IFeatureChanges)
            ' IFeatureChanges reports whether the geometry differs from its shape before the edit;
            ' an error is treated as no change.
            ShapeChanged = pFeatureChanges.ShapeChanged

            pFeatureChanges = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
            ShapeChanged = False

        End Try


    End Function
    ''' <summary>
    ''' Sector test: same class object as the PerimeterSector layer and a PerimeterID other than 0.
    ''' If the value cannot be compared to 0, the exception is logged and the result is False.
    ''' </summary>
    Private Function FeatureIsSector(ByRef Feat As IFeature) As Boolean

        Dim pFeatLay As IFeatureLayer
        Dim pLayerInfo As clsFIMTLayerInfo
        Dim bIsSector As Boolean
        Try

            ' Return False
            pFeatLay = Nothing
            bIsSector = False
            pLayerInfo = GetFIMTLayerInfo(mMXApp, "PerimeterSector")
            pFeatLay = pLayerInfo.CurrentLayer
            If pFeatLay.FeatureClass Is Feat.Class Then
                If Feat.Value(Feat.Fields.FindField("PerimeterID")) <> 0 Then
                    bIsSector = True
                End If
            End If
            FeatureIsSector = bIsSector
            pLayerInfo = Nothing
            pFeatLay = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
            FeatureIsSector = False

        End Try
    End Function

    ''' <summary>
    ''' Restores the feature's pre-edit geometry when the shape has changed, and does nothing
    ''' otherwise. It assigns a clone of OriginalShape, so the feature does not hold the same
    ''' geometry instance that IFeatureChanges reports. No Store is called here; the value is set on
    ''' the feature being edited in the event.
    ''' </summary>
    Private Sub ResetFeature(ByRef Feat As IFeature)

        Dim pFeatureChanges As ESRI.ArcGIS.Geodatabase.IFeatureChanges
        Dim pClonedGeom As ESRI.ArcGIS.esriSystem.IClone
        Dim pGeom As IGeometry
        Dim pOriginalGeom As IGeometry

        Try
            pFeatureChanges = CType(Feat, IFeatureChanges)
            If pFeatureChanges.ShapeChanged Then

                ' Create a duplicate geometry for the feature
                pOriginalGeom = pFeatureChanges.OriginalShape
                pClonedGeom = pOriginalGeom
                pGeom = pClonedGeom.Clone
                Feat.Shape = pGeom

            End If
            pFeatureChanges = Nothing
            pOriginalGeom = Nothing
            pClonedGeom = Nothing
            pGeom = Nothing
        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub


#End Region
#Region "Incident Layer Functions"

    ''' <summary>
    ''' Checks every field. Under Option Compare Text the name and alias tests ignore case, so
    ''' "capturedate" also matches. Date fields get Today, which has no time part, and time fields
    ''' get 24-hour text; for example 14:05:37 becomes "1405".
    ''' </summary>
    Private Sub UpdateDateTime(ByRef pFeat As IFeature)
        Dim i As Integer
        Dim pFlds As IFields
        Dim pFld As IField

        Try
            pFlds = CType(pFeat.Fields, IFields)
            For i = 0 To pFlds.FieldCount - 1
                pFld = pFlds.Field(i)
                If pFld.Name = "CaptureDate" Or pFld.AliasName = "CaptureDate" Then
                    pFeat.Value(i) = Today
                End If
                If pFld.Name = "CaptureTime" Or pFld.AliasName = "CaptureTime" Then
                    pFeat.Value(i) = Now.ToString("HHmm")
                End If
            Next
            pFlds = Nothing
            pFld = Nothing
        Catch ex As Exception
            LogError(ex.ToString)

        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Exposed through IFirePerimeterUpdate. When False, the change handler returns before any
    ''' stamping or sync.
    ''' </summary>
    Public Property Enabled() As Boolean Implements IFirePerimeterUpdate.Enabled
        Get
            Enabled = bEnabled
        End Get
        Set(ByVal value As Boolean)
            bEnabled = value
        End Set
    End Property
End Class
