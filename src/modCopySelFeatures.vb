' Copies the features selected in the focus map into a target feature class, and checks that
' selection beforehand. Each check reads the map's feature selection through GetFocusMap and an
' IEnumFeature reset to its start. IsOneSourceLay compares every selected feature with the first
' one. GetSourceLayType, IsSameLayer and IsFIMTLayer look only at the first selected feature.
' CopySelFeatures creates one new target feature per selected feature of matching shape type,
' projecting each geometry and filling attributes through CopyFeatureAttributes. GetFIMTFieldValue
' picks a value out of a feature using the names held in a clsFIMTFieldInfo, converts it to an
' output field's type, and uses GetCodedVal for domain lookups; every function logs exceptions and
' returns a fallback value.
Option Compare Text
Option Explicit On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices.Marshal
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.DataManagementTools

Module modCopySelFeatures

    ''' <summary>
    ''' Returns True when every selected feature comes from a feature class with the same alias name
    ''' and data source type as the first selected feature. With Option Compare Text these string
    ''' comparisons ignore case. For example, with a selection of Roads, roads and Rivers, the third
    ''' feature differs from "Roads" and the function returns False. Any exception also gives False.
    ''' </summary>
    Public Function IsOneSourceLay(ByRef pMXApp As IMxApplication) As Boolean

        Try

            Dim boolOK As Boolean = True
            Dim i As Integer
            Dim pMap As IMap
            Dim pSelection As ISelection
            Dim pFeatClass As IFeatureClass
            Dim pFeat As IFeature
            Dim pFLay As IFeatureLayer
            Dim sLayNm1 As String = ""
            Dim sLayNm2 As String = ""
            Dim sLayType1 As String = ""
            Dim sLayType2 As String = ""
            Dim pEnumFeat As IEnumFeature

            i = 0

            pMap = GetFocusMap(pMXApp)
            pFeatClass = Nothing
            pFLay = Nothing

            ' A selection of zero or one feature counts as one source, so True is returned without
            ' enumerating anything.
            If pMap.SelectionCount > 1 Then

                pSelection = pMap.FeatureSelection
                pEnumFeat = pSelection
                i = 1
                pEnumFeat.Reset()
                pFeat = pEnumFeat.Next
                Do Until pFeat Is Nothing

                    pFeatClass = pFeat.Class
                    ' A new layer object is wrapped around the feature's class only to read
                    ' DataSourceType. The layer that holds the feature in the map is not
                    ' consulted.
                    pFLay = New FeatureLayerClass
                    pFLay.FeatureClass = pFeatClass

                    ' The first feature fills the reference pair. Every later feature overwrites
                    ' the second pair, so each feature is compared with the first, not with the
                    ' previous one.
                    If i = 1 Then
                        sLayNm1 = pFeatClass.AliasName
                        sLayType1 = pFLay.DataSourceType
                    Else
                        sLayNm2 = pFeatClass.AliasName
                        sLayType2 = pFLay.DataSourceType
                    End If

                    If i > 1 Then
                        If sLayNm1 <> sLayNm2 Then
                            IsOneSourceLay = False
                            Exit Function
                        Else
                            If sLayType1 <> sLayType2 Then
                                IsOneSourceLay = False
                                Exit Function
                            End If
                        End If
                    End If

                    i = i + 1
                    pFeat = pEnumFeat.Next
                Loop


            Else
                IsOneSourceLay = True
                Exit Function
            End If
            pFLay = Nothing

            IsOneSourceLay = boolOK
        Catch ex As Exception
            LogError(ex.ToString)
            IsOneSourceLay = False
        End Try

    End Function

    ''' <summary>
    ''' Reports the data source type of the class of the first selected feature only. With an empty
    ''' selection, pFeat is Nothing and the member access throws, so "ERROR" is returned.
    ''' </summary>
    Public Function GetSourceLayType(ByRef pMXApp As IMxApplication) As String

        Try

            Dim pMap As IMap
            Dim pSelection As ISelection
            Dim pFeatClass As IFeatureClass
            Dim pFeat As IFeature
            Dim pFLay As IFeatureLayer
            Dim pEnumFeat As IEnumFeature

            pFLay = Nothing
            pMap = GetFocusMap(pMXApp)

            pSelection = pMap.FeatureSelection
            pEnumFeat = pSelection
            pEnumFeat.Reset()
            pFeat = pEnumFeat.Next

            pFeatClass = pFeat.Class
            pFLay = New FeatureLayerClass
            pFLay.FeatureClass = pFeatClass

            GetSourceLayType = pFLay.DataSourceType
        Catch ex As Exception
            LogError(ex.ToString)
            GetSourceLayType = "ERROR"
        End Try

    End Function

    ''' <summary>
    ''' True when the alias name of the first selected feature's class equals sLayName, ignoring
    ''' case under Option Compare Text. An empty selection throws on pFeat.Class, and the function
    ''' then returns False.
    ''' </summary>
    Public Function IsSameLayer(ByRef pMXApp As IMxApplication, ByRef sLayName As String) As Boolean

        Try
            Dim boolOK As Boolean = False
            Dim pEnumFeat As IEnumFeature
            Dim pMap As IMap
            Dim pSelection As ISelection
            Dim pFeatClass As IFeatureClass
            Dim pFeat As IFeature

            pMap = GetFocusMap(pMXApp)

            pSelection = pMap.FeatureSelection
            pEnumFeat = pSelection

            pEnumFeat.Reset()
            pFeat = pEnumFeat.Next
            pFeatClass = pFeat.Class

            If pFeatClass.AliasName = sLayName Then
                boolOK = True
            End If

            IsSameLayer = boolOK
        Catch ex As Exception
            LogError(ex.ToString)
            IsSameLayer = False
        End Try

    End Function

    ''' <summary>
    ''' Counts the output fields of pOutFC that have FIMT field info and whose shape, code or GDB
    ''' field name exists among the fields of the first selected feature. Returns True when that
    ''' count reaches lReqNumFlds. For example, if lReqNumFlds is 3 and only 2 such fields are
    ''' found, the result is False. A requirement of 0 or less passes even when nothing matches.
    ''' </summary>
    Public Function IsFIMTLayer(ByRef pMXApp As IMxApplication, ByRef lReqNumFlds As Integer, ByRef pOutFC As IFeatureClass) As Boolean

        Try
            Dim boolOK As Boolean = True
            Dim boolFound As Boolean
            Dim lIdx1 As Integer
            Dim lIdx2 As Object
            Dim i As Integer
            Dim lCntr As Object
            Dim pEnumFeat As IEnumFeature
            Dim pFIMTFldInfo As clsFIMTFieldInfo
            Dim pFields As IFields
            Dim pField As IField
            Dim pFeat As IFeature
            Dim pMap As IMap
            Dim pOFields As IFields
            Dim pOField As IField
            Dim pSelection As ISelection
            pMap = GetFocusMap(pMXApp)
            pSelection = pMap.FeatureSelection
            pEnumFeat = pSelection

            pOFields = pOutFC.Fields

            pEnumFeat.Reset()
            pFeat = pEnumFeat.Next
            pFields = pFeat.Fields
            lCntr = 0
            lIdx1 = 0
            For i = 0 To pOFields.FieldCount - 1
                pOField = pOFields.Field(i)
                ' Output fields without field info are not counted toward the requirement.
                pFIMTFldInfo = GetFIMTFieldInfo(pMXApp, pOField.Name)

                If pFIMTFldInfo Is Nothing Then
                    lCntr = lCntr + 1
                Else
                    boolFound = False
                    ' A field counts once, as soon as any of its three names matches a field of
                    ' the feature in a case-insensitive comparison.
                    For lIdx2 = 0 To pFields.FieldCount - 1
                        pField = pFields.Field(lIdx2)
                        If UCase(pField.Name) = UCase(pFIMTFldInfo.ShapeFieldName) Then
                            boolFound = True
                            Exit For
                        ElseIf UCase(pField.Name) = UCase(pFIMTFldInfo.CodeFieldName) Then
                            boolFound = True
                            Exit For
                        ElseIf UCase(pField.Name) = UCase(pFIMTFldInfo.GDBFieldName) Then
                            boolFound = True
                            Exit For
                        End If
                    Next

                    If boolFound = True Then
                        lIdx1 = lIdx1 + 1
                    End If
                End If
            Next


            If lIdx1 < lReqNumFlds Then
                boolOK = False
            End If

            IsFIMTLayer = boolOK
        Catch ex As Exception
            LogError(ex.ToString)
            IsFIMTLayer = False
        End Try

    End Function

    ''' <summary>
    ''' Creates one target feature for each selected feature whose class shape type equals the
    ''' target's. Each geometry is projected into the target's spatial reference when needed.
    ''' Defaults, copied attributes and type-based placeholders are applied, then the feature is
    ''' stored. Returns the set of created features, or Nothing if any exception occurs; features
    ''' already stored before the exception remain.
    ''' </summary>
    Public Function CopySelFeatures(ByRef MXApp As IMxApplication, ByRef pEditor As IEditor, ByRef TargetLayer As IFeatureLayer) As ISet

        Try

            Dim i As Integer
            Dim pApp As IApplication
            Dim pEnumFeat As IEnumFeature
            Dim pTargetSet As ISet
            Dim pTargetGDS As IGeoDataset
            Dim pSourceGeom As ESRI.ArcGIS.Geometry.IGeometry
            Dim pMap As IMap
            Dim pMxDoc As IMxDocument
            Dim pRowSubType As IRowSubtypes
            Dim pSelection As ISelection
            Dim pSourceCloner As ESRI.ArcGIS.esriSystem.IClone
            Dim pSourceFC As IFeatureClass
            Dim pSourceFeat As IFeature
            Dim pSourceGDS As IGeoDataset
            Dim pSourceSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference


            Dim pStepProg As IStepProgressor
            Dim pTargetClone As ESRI.ArcGIS.esriSystem.IClone
            Dim pTargetFC As IFeatureClass
            Dim pTargetFeat As IFeature
            Dim pTargetSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
            Dim boolHasSubs As Boolean
            Dim lShpFldIdx As Integer
            Dim lSubInt As Integer

            pTargetSet = Nothing

            pApp = MXApp
            pStepProg = pApp.StatusBar.ProgressBar
            pTargetFC = TargetLayer.FeatureClass
            lShpFldIdx = pTargetFC.FindField(pTargetFC.ShapeFieldName)
            boolHasSubs = LayerHasSubtypes(TargetLayer, lSubInt)
            pTargetGDS = CType(pTargetFC, IGeoDataset)
            pTargetSpatRef = pTargetGDS.SpatialReference
            ' The target spatial reference is viewed as IClone so that IsEqual can compare it with
            ' each source reference.
            pTargetClone = CType(pTargetSpatRef, ESRI.ArcGIS.esriSystem.IClone)
            pMap = GetFocusMap(MXApp)
            With pStepProg
                ' The progress range equals the selection count. Skipped features still step the
                ' bar, so it advances once per enumerated feature.
                .MaxRange = pMap.SelectionCount
                .MinRange = 0
                .Position = 0
                .Message = "Copying..."
                .Show()
            End With
            ' DoEvents lets the status bar repaint before the copy loop starts.
            Application.DoEvents()
            pStepProg.Message = "Copying..."


            pTargetSet = New ESRI.ArcGIS.esriSystem.SetClass
            pSelection = pMap.FeatureSelection
            pEnumFeat = pSelection
            pEnumFeat.Reset()
            pSourceFeat = pEnumFeat.Next

            Do Until pSourceFeat Is Nothing

                pSourceFC = pSourceFeat.Class

                ' Features whose geometry type differs from the target are not copied and do not
                ' appear in the returned set.
                If pSourceFC.ShapeType = pTargetFC.ShapeType Then
                    pSourceFC = pSourceFeat.Class
                    pSourceGDS = CType(pSourceFC, IGeoDataset)
                    pSourceSpatRef = pSourceGDS.SpatialReference
                    pSourceCloner = CType(pSourceSpatRef, ESRI.ArcGIS.esriSystem.IClone)

                    ' ShapeCopy is used so that projecting below changes a copy and leaves the
                    ' source feature's geometry untouched.
                    pSourceGeom = pSourceFeat.ShapeCopy

                    ' Projection runs only when the two spatial references differ according to
                    ' IsEqual.
                    If pSourceCloner.IsEqual(pTargetClone) = False Then

                        pSourceGeom.Project(pTargetSpatRef)

                    End If

                    'Create a new row in the target feature layer
                    pTargetFeat = pTargetFC.CreateFeature
                    pTargetFeat.Shape = pSourceGeom

                    ' Default values are initialised before attributes are copied. Copied values
                    ' therefore override defaults, and defaults remain only in fields the copy
                    ' does not fill.
                    pRowSubType = CType(pTargetFeat, IRowSubtypes)
                    pRowSubType.InitDefaultValues()

                    'copy field attributes
                    CopyFeatureAttributes(pSourceFeat, pTargetFeat)

                    ' Any editable field still null after the copy gets a placeholder: 0 for
                    ' numbers, an empty string for text and today's date for dates. Other field
                    ' types stay null. For example, an integer field absent from the source and
                    ' without a default becomes 0.
                    For i = 0 To pTargetFeat.Fields.FieldCount - 1
                        If IsDBNull(pTargetFeat.Value(i)) = True Then
                            If pTargetFeat.Fields.Field(i).Editable = True Then
                                Select Case pTargetFeat.Fields.Field(i).Type
                                    Case esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeInteger, _
                                         esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeSingle
                                        pTargetFeat.Value(i) = 0
                                    Case esriFieldType.esriFieldTypeString
                                        pTargetFeat.Value(i) = ""
                                    Case esriFieldType.esriFieldTypeDate
                                        pTargetFeat.Value(i) = Today
                                End Select
                            End If
                        End If
                    Next

                    ' The feature is written before it is added to the result set, so the set
                    ' holds only stored features.
                    pTargetFeat.Store()
                    pTargetSet.Add(pTargetFeat)

                End If

                ' The guard keeps Step from pushing the position past MaxRange.
                If pStepProg.Position < pStepProg.MaxRange Then pStepProg.Step()

                pSourceFeat = pEnumFeat.Next

            Loop

            ' The selection is cleared and the view refreshed only after the whole loop has
            ' finished.
            pEditor.Map.ClearSelection()
            pApp = MXApp
            pMxDoc = pApp.Document
            pMxDoc.ActiveView.Refresh()
            pStepProg.Hide()

            CopySelFeatures = pTargetSet

        Catch ex As Exception
            LogError(ex.ToString)
            CopySelFeatures = Nothing
        End Try

    End Function
    ''' <summary>
    ''' Copies values field by field wherever the target has a field with the same name. A value is
    ''' written only when the target field is not a blob, is editable, accepts the value through
    ''' CheckValue, and the source value is not null. An exception stops the remaining fields, but
    ''' values already assigned stay on the target.
    ''' </summary>
    Public Sub CopyFeatureAttributes(ByRef pSourceFeature As ESRI.ArcGIS.Geodatabase.IFeature, ByRef pTargetFeature As ESRI.ArcGIS.Geodatabase.IFeature)

        Try

            Dim boolFieldsFilled As Boolean
            Dim i As Integer
            Dim j As Integer
            Dim sFieldName As String

            boolFieldsFilled = False

            For i = 0 To pSourceFeature.Fields.FieldCount - 1

                sFieldName = pSourceFeature.Fields.Field(i).Name

                j = pTargetFeature.Fields.FindField(sFieldName)
                If j <> -1 Then

                    If pTargetFeature.Fields.Field(j).Type <> esriFieldType.esriFieldTypeBlob Then
                        If pTargetFeature.Fields.Field(j).Editable = True Then
                            If pTargetFeature.Fields.Field(j).CheckValue(pSourceFeature.Value(i)) = True Then
                                If IsDBNull(pSourceFeature.Value(i)) = False Then
                                    If pTargetFeature.Fields.Field(j).Domain IsNot Nothing Then
                                        ' For a coded value domain, a code whose name lookup comes
                                        ' back empty is written as 0 instead of the source value.
                                        ' For example, a source value of 9 with no name in the
                                        ' target domain becomes 0.
                                        If TypeOf pTargetFeature.Fields.Field(j).Domain Is ICodedValueDomain Then
                                            Dim strVal As String
                                            Dim strNm As String
                                            strVal = pSourceFeature.Value(i)
                                            strNm = GetNameForCode(pTargetFeature.Fields.Field(j).Domain, strVal)
                                            ' The string form of the value is assigned back into
                                            ' the source feature's field. The source feature is
                                            ' not stored here.
                                            pSourceFeature.Value(i) = strVal
                                            If strNm = "" Then
                                                pTargetFeature.Value(j) = 0
                                            Else
                                                pTargetFeature.Value(j) = pSourceFeature.Value(i)
                                            End If
                                        Else
                                            pTargetFeature.Value(j) = pSourceFeature.Value(i)
                                        End If
                                    Else
                                        pTargetFeature.Value(j) = pSourceFeature.Value(i)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            Next i



        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Returns a copy of the feature's geometry, projected into pOutSpatialRef when its own spatial
    ''' reference differs according to IsEqual. The geometry's spatial reference is used, not that
    ''' of the feature class. Returns Nothing on any exception.
    ''' </summary>
    Public Function ProjectInFeature(ByRef pOutSpatialRef As ESRI.ArcGIS.Geometry.ISpatialReference, ByRef pInFeat As ESRI.ArcGIS.Geodatabase.IFeature) As ESRI.ArcGIS.Geometry.IGeometry

        Try

            Dim pTargetClone As ESRI.ArcGIS.esriSystem.IClone
            Dim pSourceGeom As ESRI.ArcGIS.Geometry.IGeometry
            Dim pSourceSpatRef As ESRI.ArcGIS.Geometry.ISpatialReference
            Dim pSourceCloner As ESRI.ArcGIS.esriSystem.IClone

            pTargetClone = pOutSpatialRef
            pSourceGeom = pInFeat.ShapeCopy

            pSourceSpatRef = pSourceGeom.SpatialReference
            pSourceCloner = CType(pSourceSpatRef, ESRI.ArcGIS.esriSystem.IClone)


            If pTargetClone.IsEqual(pSourceCloner) = False Then
                pSourceGeom.Project(pOutSpatialRef)
            End If
            ProjectInFeature = pSourceGeom

        Catch ex As Exception
            LogError(ex.ToString)
            ProjectInFeature = Nothing
        End Try

    End Function

    ''' <summary>
    ''' Any missing argument returns Nothing rather than DBNull.
    ''' </summary>
    Public Function GetFIMTFieldValue(ByVal pFieldInfo As clsFIMTFieldInfo, ByVal pOutField As ESRI.ArcGIS.Geodatabase.IField, ByVal pInFeat As ESRI.ArcGIS.Geodatabase.IFeature, ByVal pWS As ESRI.ArcGIS.Geodatabase.IWorkspace) As Object

        Try

            Dim lGDBFldIdx As Object
            Dim lShpFldIdx As Object
            Dim lCodeFldIdx As Integer
            Dim fvTempVal As Object
            Dim sDomNm As String
            Dim pFields As IFields

            If pFieldInfo Is Nothing Then
                GetFIMTFieldValue = Nothing
                Exit Function
            End If

            If pOutField Is Nothing Then
                GetFIMTFieldValue = Nothing
                Exit Function
            End If

            If pInFeat Is Nothing Then
                GetFIMTFieldValue = Nothing
                Exit Function
            End If

            If pWS Is Nothing Then
                GetFIMTFieldValue = Nothing
                Exit Function
            End If

            pFields = pInFeat.Fields

            lGDBFldIdx = pFields.FindField(pFieldInfo.GDBFieldName)
            lShpFldIdx = pFields.FindField(pFieldInfo.ShapeFieldName)
            'Note here that the "code" field is the fimt field in the stand-alone 
            'database. It is not the coded field in the operational database.
            lCodeFldIdx = pFields.FindField(pFieldInfo.CodeFieldName)
            sDomNm = pFieldInfo.DomainName

            fvTempVal = DBNull.Value
            ' Chooses the source in this order. A code field alone gives its raw value. A shape
            ' field alone gives its value, translated through the domain when a domain name exists
            ' and the field is text. When both exist, the code value is used if it is a positive
            ' number, and otherwise the shape field logic applies. The GDB field is used only when
            ' neither of the other fields exists, and DBNull results when no field is found.
            If lCodeFldIdx > -1 And lShpFldIdx = -1 Then

                fvTempVal = pInFeat.Value(lCodeFldIdx)

            ElseIf lShpFldIdx > -1 And lCodeFldIdx = -1 Then

                If Len(sDomNm) > 0 Then
                    If pFields.Field(lShpFldIdx).Type = esriFieldType.esriFieldTypeString Then
                        Dim sVal As String
                        sVal = pInFeat.Value(lShpFldIdx)
                        fvTempVal = GetCodedVal(pWS, sDomNm, sVal)
                    Else
                        fvTempVal = pInFeat.Value(lShpFldIdx)
                    End If
                Else
                    fvTempVal = pInFeat.Value(lShpFldIdx)
                End If


            ElseIf lShpFldIdx > -1 And lCodeFldIdx > -1 Then

                'If a value exists in the code field, use 
                'it instead of the domain coded value. This
                'is to account for Other options.
                If IsNumeric(pInFeat.Value(lCodeFldIdx)) Then

                    ' For example, a code value of 7 is returned as is, while 0 or a negative
                    ' value falls back to the shape field.
                    If pInFeat.Value(lCodeFldIdx) > 0 Then
                        fvTempVal = pInFeat.Value(lCodeFldIdx)
                    Else
                        If Len(sDomNm) > 0 Then
                            If pFields.Field(lShpFldIdx).Type = esriFieldType.esriFieldTypeString Then
                                Dim sVal As String
                                sVal = pInFeat.Value(lShpFldIdx)
                                fvTempVal = GetCodedVal(pWS, sDomNm, sVal)
                            Else
                                fvTempVal = pInFeat.Value(lShpFldIdx)
                            End If
                        Else
                            fvTempVal = pInFeat.Value(lShpFldIdx)
                        End If
                    End If
                Else

                    ' A non-numeric code value, including DBNull, for which IsNumeric is False, is
                    ' passed on unchanged to the type conversion below.
                    fvTempVal = pInFeat.Value(lCodeFldIdx)
                End If

            ElseIf lGDBFldIdx > -1 Then
                fvTempVal = pInFeat.Value(lGDBFldIdx)
            End If
            ' The raw value is then converted to the output field's type. Null input stays DBNull
            ' for every type.
            If pOutField.Type = esriFieldType.esriFieldTypeString Then

                If fvTempVal Is DBNull.Value Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                ElseIf IsDBNull(fvTempVal) Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                End If

                If TypeOf fvTempVal Is String Then
                    ' An empty string counts as no value.
                    If fvTempVal = "" Then
                        GetFIMTFieldValue = DBNull.Value
                        Exit Function
                    End If

                    ' For a field named CaptureTime, any non-empty string is replaced by the
                    ' current hour and minute; at 14:05 the result is "1405".
                    If pOutField.Name = "CaptureTime" Then
                        GetFIMTFieldValue = Now.ToString("HHmm")
                        Exit Function
                    End If

                    GetFIMTFieldValue = CStr(fvTempVal)
                    Exit Function
                ElseIf TypeOf fvTempVal Is Integer Then
                    GetFIMTFieldValue = CStr(fvTempVal)
                    Exit Function
                Else
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                End If
            ElseIf pOutField.Type = esriFieldType.esriFieldTypeDouble Then

                If fvTempVal Is DBNull.Value Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                ElseIf IsDBNull(fvTempVal) Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                End If

                If IsNumeric(fvTempVal) Then
                    GetFIMTFieldValue = CDbl(fvTempVal)
                Else
                    GetFIMTFieldValue = DBNull.Value
                End If
                Exit Function
            ElseIf pOutField.Type = esriFieldType.esriFieldTypeInteger Or pOutField.Type = esriFieldType.esriFieldTypeSmallInteger Then

                If fvTempVal Is DBNull.Value Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                ElseIf IsDBNull(fvTempVal) Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                End If

                If IsNumeric(fvTempVal) Then
                    ' CInt rounds to the nearest integer with ties to even, so 2.5 becomes 2. A
                    ' value out of range throws, and the function then returns Nothing.
                    fvTempVal = CInt(fvTempVal)
                Else
                    fvTempVal = DBNull.Value
                End If

            ElseIf pOutField.Type = esriFieldType.esriFieldTypeDate Then

                If fvTempVal Is DBNull.Value Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                ElseIf IsDBNull(fvTempVal) Then
                    GetFIMTFieldValue = DBNull.Value
                    Exit Function
                End If

                If IsDate(fvTempVal) = True Then
                    ' A value that parses as a date is replaced by today's date, not by the source
                    ' date.
                    fvTempVal = Today

                Else
                    fvTempVal = DBNull.Value
                End If
            Else
                ' Output types other than text, double, integer and date always receive DBNull.
                fvTempVal = DBNull.Value
            End If

            GetFIMTFieldValue = fvTempVal

        Catch ex As Exception
            LogError(ex.ToString)
            GetFIMTFieldValue = Nothing
        End Try

    End Function


    ''' <summary>
    ''' Looks up the named domain in the workspace and returns the coded value whose string form
    ''' matches strVal, ignoring case. For example, "2" matches code 2 and returns 2 in the code's
    ''' own type. It returns 0 when the domain is missing or nothing matches. It returns Nothing
    ''' when an exception occurs, such as when the domain cannot be viewed as a coded value domain.
    ''' </summary>
    Private Function GetCodedVal(ByRef pWS As ESRI.ArcGIS.Geodatabase.IWorkspace, ByRef strDomNm As String, ByRef strVal As String) As Object

        Try

            Dim i As Integer
            Dim pCodedDom As ICodedValueDomain
            Dim pDom As IDomain
            Dim pWSDoms As IWorkspaceDomains
            Dim fvTempVal As Object
            pWSDoms = pWS
            pDom = pWSDoms.DomainByName(strDomNm)
            fvTempVal = 0
            If pDom IsNot Nothing Then
                pCodedDom = pDom
                For i = 0 To pCodedDom.CodeCount - 1
                    If UCase(CStr(pCodedDom.Value(i))) = UCase(strVal) Then
                        fvTempVal = pCodedDom.Value(i)
                        Exit For
                    End If
                Next

            End If
            GetCodedVal = fvTempVal

        Catch ex As Exception
            LogError(ex.ToString)
            GetCodedVal = Nothing
        End Try

    End Function

End Module
