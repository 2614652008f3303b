' Copies features of the current incident's layers into their history feature classes, stamped
' with a chosen snapshot date and time. OnClick asks frmCopyToHistory for the date, time and a
' ";"-separated list of history groups. All copying is wrapped in one editor operation named
' "Archive FIMT Features", so it undoes as one step. ArchiveLayer runs once per matching layer and
' ArchiveFeature once per source feature. The command is enabled only during an edit session,
' since it writes inside an editor operation.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Collections.Generic

Public NotInheritable Class cmdCopyToHistory
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    Private m_application As IApplication

    Public Sub New()
        MyBase.New()

        m_caption = "Copy Incident to History"
        m_message = "Copy features from the current FIMT incident to their history layers."
        m_toolTip = "Copy Incident to History"
        m_name = "FIMTUtilitiesNET_cmdCopyToHistory" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand1")

        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If g_App Is Nothing Then g_App = m_application
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' This is the reverse of the archive command: it needs an active edit session.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled AndAlso _
                          g_HasFimtWorkSpace AndAlso _
                          g_IsEditing
            Catch
                Enabled = False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
        Try

            Dim pFWksp As IFeatureWorkspace
            Dim pIncInfo As IIncidentInfo
            Dim pLayerDict As Dictionary(Of String, clsFIMTLayerInfo)
            Dim pLayerInfo As clsFIMTLayerInfo
            Dim bEditing As Boolean
            Dim pEditor As IEditor
            Dim pKeys As ICollection
            Dim pCursor As IMouseCursor
            Dim oKey As Object
            Dim pfrmArchive As frmCopyToHistory
            Dim sDate As String
            Dim sTime As String
            Dim sArchiveTypes As String

            pFWksp = CType(GetFIMTWorkspace(), IFeatureWorkspace)
            pfrmArchive = New frmCopyToHistory
            ' The form lists the available history types from the incident workspace before it is
            ' shown.
            pfrmArchive.FillTypeList(pFWksp)
            pfrmArchive.ShowDialog()

            ' Both branches close and dispose the form. The chosen values are copied out first,
            ' because they are read after the form is gone.
            With pfrmArchive
                If .Cancelled Then
                    pfrmArchive.Close()
                    pfrmArchive.Dispose()
                    pfrmArchive = Nothing
                    Exit Sub
                Else
                    sDate = .ArchiveDate
                    sTime = .ArchiveTime
                    sArchiveTypes = .ArchiveTypes
                    pfrmArchive.Close()
                    pfrmArchive.Dispose()
                    pfrmArchive = Nothing
                End If
            End With

            pCursor = New MouseCursor
            pCursor.SetCursor(2)
            pIncInfo = GetIncidentInfo()
            pLayerDict = pIncInfo.LayerDict
            bEditing = False

            ' With no incident layers, no editor operation is started and nothing is written.
            If pLayerDict.Count > 0 Then
                pEditor = GetEditor()
                pEditor.StartOperation()
                bEditing = True
                pKeys = pLayerDict.Keys
                For Each oKey In pKeys
                    pLayerInfo = pLayerDict.Item(CStr(oKey))
                    ' Case-insensitive search for the layer's HistoryGroup as a whole entry of the
                    ' chosen types. The added ";" on both sides lets the first and last entries match
                    ' like the others. With "Perimeter;Points", a group "Points" matches, but a group
                    ' whose name is only part of another entry does not.
                    If InStr(1, ";" & sArchiveTypes & ";", ";" & pLayerInfo.HistoryGroup & ";", CompareMethod.Text) > 0 Then
                        ' ArchiveLayer logs and swallows its own errors, so a failure in one layer
                        ' does not stop the remaining layers or the StopOperation call.
                        ArchiveLayer(pLayerInfo, sDate, sTime)
                    End If
                Next
                pEditor.StopOperation("Archive FIMT Features")
                bEditing = False
            End If


        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the history class named in LayerInfo from the incident workspace. When FCIsEditable
    ''' accepts that class, every row of the current layer's feature class is copied into it. Layers
    ''' with no current layer are skipped.
    ''' </summary>
    Private Sub ArchiveLayer( _
           ByRef LayerInfo As clsFIMTLayerInfo, _
           ByRef ArchiveDate As String, _
           ByRef ArchiveTime As String)

        Try

            Dim pFeatWksp As IFeatureWorkspace
            Dim pHFC, pSrcFC As IFeatureClass
            Dim pFeat As IFeature
            Dim pFeatCursor As IFeatureCursor
            Dim pTable As ITable

            pTable = Nothing
            pFeatCursor = Nothing

            If Not (LayerInfo.CurrentLayer Is Nothing) Then
                pFeatWksp = CType(GetFIMTWorkspace, IFeatureWorkspace)
                pHFC = pFeatWksp.OpenFeatureClass(LayerInfo.HistoryClassName)
                If FCIsEditable(pHFC) Then
                    EnableLargeFeatureEditing(pHFC)
                    pSrcFC = LayerInfo.CurrentLayer.FeatureClass
                    pTable = CType(pSrcFC, ITable)
                    ' An empty source skips the cursor, but the spatial indices are still
                    ' recalculated for any editable history class.
                    If pTable.RowCount(Nothing) > 0 Then
                        ' A Nothing filter selects every row. With recycling False, each feature
                        ' is a separate object while its values are copied.
                        pFeatCursor = CType(pTable.Search(Nothing, False), IFeatureCursor)
                        pFeat = pFeatCursor.NextFeature
                        Do While Not (pFeat Is Nothing)
                            ArchiveFeature(pFeat, pHFC, ArchiveDate, ArchiveTime)
                            pFeat = pFeatCursor.NextFeature
                        Loop
                        ' The cursor is released explicitly as soon as the loop ends, instead of
                        ' waiting for garbage collection.
                        ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(pFeatCursor)
                    End If
                    RecalculateSpatialIndices()
                End If
            End If

            pFeatCursor = Nothing
            pTable = Nothing

        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Creates one history feature per call, with a copy of the source shape. SnapshotDate and
    ''' SnapshotTime are set when those fields exist. Every editable field that is neither geometry
    ''' nor ObjectID and whose name also exists in the history class is copied, and the feature is
    ''' then stored.
    ''' </summary>
    Private Sub ArchiveFeature( _
          ByRef SourceFeat As IFeature, _
          ByRef TargetFC As IFeatureClass, _
          ByRef ArchiveDate As String, _
          ByRef ArchiveTime As String)

        Try

            Dim pGeom As IGeometry
            Dim pFields As IFields
            Dim pField As IField
            Dim iCtr As Integer
            Dim pFeat As IFeature
            Dim pHFields As IFields
            Dim iIndex As Integer

            ' ShapeCopy gives the new feature its own geometry, not one shared with the source.
            pGeom = SourceFeat.ShapeCopy
            pFields = SourceFeat.Fields
            pFeat = TargetFC.CreateFeature
            pHFields = pFeat.Fields
            pFeat.Shape = pGeom

            iIndex = pHFields.FindField("SnapshotDate")
            If iIndex <> -1 Then
                ' CDate parses the dialog's date string with the current culture. An unparsable
                ' value raises, is logged, and the feature is not stored.
                pFeat.Value(iIndex) = CDate(ArchiveDate)
            End If

            iIndex = pHFields.FindField("SnapshotTime")
            If iIndex <> -1 Then
                ' The time is written as the string the dialog returned, with no conversion.
                pFeat.Value(iIndex) = ArchiveTime
            End If

            ' Fields are matched by name, so a source field Acres is copied only if the history
            ' class also has a field named Acres; unmatched fields are ignored.
            For iCtr = 0 To pFields.FieldCount - 1
                pField = pFields.Field(iCtr)
                If Not (pField.Type = esriFieldType.esriFieldTypeGeometry) And _
                       Not (pField.Type = esriFieldType.esriFieldTypeOID) And _
                       pField.Editable Then
                    iIndex = pHFields.FindField(pField.Name)
                    If iIndex <> -1 Then
                        pFeat.Value(iIndex) = SourceFeat.Value(iCtr)
                    End If
                End If
            Next

            ' Nothing is written to the history class until Store, so any error before this line
            ' leaves the new feature unstored.
            pFeat.Store()

        Catch ex As Exception
            LogError(ex.ToString)

        End Try

    End Sub

End Class
