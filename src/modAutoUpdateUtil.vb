' Keeps the attributes and metadata of an incident's feature layers in step with the incident info
' returned by GetIncidentInfo, and adds geometry helpers for units and an equal-area projection.
' The fire number, name and unit ID are written either onto one feature or, inside one editor
' operation, onto the features of each listed layer that has all three fields. Metadata changes go
' through UpdateMetadataXML, which sets contact, title and date XML properties and takes the
' publication date and time from the "date|time" string built by GetLastDateTime. ConvertToAlbers
' uses GetLatLon to centre a custom Albers projection on the geometry. Errors are passed to
' LogError and turned into neutral return values instead of being raised. Option Compare Text
' makes plain string comparisons in the module ignore case.
Option Compare Text

#Region " Imports "

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem

#End Region

Friend Module modAutoUpdateUtil

#Region "Update Feature Routines"
  ''' <summary>
  ''' Returns the name of the coordinate unit of the feature's projected spatial reference. For any
  ''' other spatial reference, and whenever anything throws, it returns the fixed text "Degrees", so
  ''' callers always receive a non-empty unit name.
  ''' </summary>
  Friend Function GetFeatureUnits(ByRef pFeature As IFeature) As String
        Try
            ' The feature's class is cast to IGeoDataset to reach its spatial reference; a class
            ' without that interface fails the cast and ends in the Catch, which also yields
            ' "Degrees".
            Dim pGeoDS As IGeoDataset = pFeature.Class
            Dim pProjCoord As IProjectedCoordinateSystem2

            Select Case TypeOf pGeoDS.SpatialReference Is IProjectedCoordinateSystem2
                Case True
                    pProjCoord = pGeoDS.SpatialReference
                    GetFeatureUnits = pProjCoord.CoordinateUnit.Name
                Case Else
                    GetFeatureUnits = "Degrees"
            End Select

        Catch ex As Exception
            LogError(ex.ToString)
            GetFeatureUnits = "Degrees"
        End Try

  End Function

    ''' <summary>
    ''' Projects pPoint to a WGS 1984 geographic system and passes back Y as latitude and X as
    ''' longitude through the ByRef arguments. Returns True only when projecting and reading both
    ''' succeed. The point needs a spatial reference to project from, which ConvertToAlbers assigns
    ''' before calling.
    ''' </summary>
    Friend Function GetLatLon(ByRef pPoint As IPoint, ByRef dLat As Object, ByRef dLon As Object) As Boolean
        Try
            GetLatLon = False
            Dim pSpatRefFact As ISpatialReferenceFactory2
            Dim pGeoCoordSys As IGeographicCoordinateSystem
            pSpatRefFact = New SpatialReferenceEnvironment
            pGeoCoordSys = pSpatRefFact.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            pSpatRefFact = Nothing

            ' Project changes the point object itself, so the caller's point is left in WGS 1984
            ' after the call.
            pPoint.Project(pGeoCoordSys)
            dLat = pPoint.Y
            dLon = pPoint.X

            GetLatLon = True

        Catch ex As Exception
            LogError(ex.ToString)
            ' On failure dLat and dLon keep whatever they held before, because they are written
            ' only after Project succeeds.
            GetLatLon = False
        End Try
    End Function


    ''' <summary>
    ''' Builds an Albers equal-area projection whose centre parameters come from the geometry's own
    ''' location, then projects the geometry into it, so areas and lengths measured afterwards are
    ''' in the linear unit given to Define. Returns the projected geometry, or Nothing on any error.
    ''' </summary>
    Friend Function ConvertToAlbers(ByRef pGeom As IGeometry) As IGeometry
        Try
            Dim pPoint As IPoint = Nothing
            Dim pPly As IPolygon
            Dim pArea As IArea
            Dim pEnv As IEnvelope
            Dim pPline As IPolyline
            Dim dLat As Double
            Dim dLon As Double

            ' The reference point is the envelope centroid for polygons and polylines and the
            ' point itself for points. Any other geometry type leaves pPoint Nothing, so the next
            ' line throws and the function returns Nothing.
            Select Case pGeom.GeometryType
                Case esriGeometryType.esriGeometryPolygon
                    pPly = pGeom
                    pArea = pPly.Envelope
                    pPoint = pArea.Centroid
                Case esriGeometryType.esriGeometryPoint
                    pPoint = pGeom
                Case esriGeometryType.esriGeometryPolyline
                    pPline = pGeom
                    pEnv = pPline.Envelope
                    pArea = pEnv
                    pPoint = pArea.Centroid
            End Select

            ' The reference point gets the input's spatial reference so GetLatLon knows which
            ' system to project from. If GetLatLon fails, dLat and dLon keep their initial 0 and
            ' the projection is centred on 0,0.
            pPoint.SpatialReference = pGeom.SpatialReference
            GetLatLon(pPoint, dLat, dLon)

            Dim pSRFactory As ISpatialReferenceFactory2
            Dim pPrjFact As IProjectionGEN
            Dim pGeoCoordSys As IGeographicCoordinateSystem
            Dim pLinUnit As ILinearUnit
            Dim pProjCoordSys As IProjectedCoordinateSystem
            Dim pProjCoordSysEdit As IProjectedCoordinateSystemEdit
            Dim pParam As IParameter
            Dim pParameters() As IParameter
            Dim pPrjParam As IParameter

            pSRFactory = New SpatialReferenceEnvironment
            ' The projection, the WGS 1984 base and the linear unit all come from the same
            ' SpatialReferenceEnvironment factory; the unit is picked by the numeric code passed
            ' to CreateUnit.
            pPrjFact = pSRFactory.CreateProjection(esriSRProjectionType.esriSRProjection_Albers)
            pGeoCoordSys = pSRFactory.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)
            pLinUnit = pSRFactory.CreateUnit(9001)

            'capture the projection's default parameters
            pParameters = pPrjFact.GetDefaultParameters
            ' pParam and pPrjParam are the array's own entries, so setting their Value changes
            ' what Define receives. Only entries 2 and 3 change; the rest keep their defaults. For
            ' a polygon whose envelope centroid is at longitude -120, latitude 38, entry 2 becomes
            ' -120 and entry 3 becomes 38.
            pParam = pParameters(2)
            pParam.Value = dLon
            pPrjParam = pParameters(3)
            pPrjParam.Value = dLat

            'create projected coordinate system and define its metadata
            pProjCoordSysEdit = New ProjectedCoordinateSystem
            ' Define assembles the custom system from the names, the WGS 1984 base, the linear
            ' unit, the Albers projection and the edited parameters. The editable object is then
            ' used through IProjectedCoordinateSystem for projecting.
            pProjCoordSysEdit.Define("Custom Albers Equal Area Conic", "Custom Albers Projection", "CAP", _
                "PCS-Albers; GCS-WGS84", "Custom area and perim calculation", _
                pGeoCoordSys, pLinUnit, _
                pPrjFact, pParameters)
            pProjCoordSys = pProjCoordSysEdit

            ' Project changes pGeom in place, so the caller's geometry is itself reprojected and
            ' the same object is returned.
            pGeom.Project(pProjCoordSys)

            ConvertToAlbers = pGeom
        Catch ex As Exception
            LogError(ex.ToString)
            ConvertToAlbers = Nothing
        End Try

    End Function
#End Region


#Region "Update Fire Number and Name Routines"
     ''' <summary>
     ''' Writes the current incident number, name and unit ID onto one feature's Fire_Num, Fire_Name
     ''' and Unit_ID fields, skipping any field the feature lacks. It only sets values; storing the
     ''' feature and any edit operation are up to the caller.
     ''' </summary>
     Friend Sub UpdateFireNameNumber(ByRef pApp As IApplication, ByRef pFeature As IFeature)
        Try
            Dim iFireIdx As Integer
            Dim iNameIdx As Integer
            Dim iUnitIdx As Integer
            iFireIdx = pFeature.Fields.FindField("Fire_Num")
            iNameIdx = pFeature.Class.FindField("Fire_Name")
            iUnitIdx = pFeature.Class.FindField("Unit_ID")
            ' The method returns early when both the number field and the name field are missing,
            ' so a feature that has Unit_ID but neither of the other two is left unchanged.
            If iFireIdx = -1 And iNameIdx = -1 Then Exit Sub

            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()

            With pIncInfo
                'update fire number or name or both
                If iFireIdx <> -1 Then pFeature.Value(iFireIdx) = .IncidentNumber
                If iNameIdx <> -1 Then pFeature.Value(iNameIdx) = .IncidentName
                If iUnitIdx <> -1 Then pFeature.Value(iUnitIdx) = .IncidentUnitId
            End With

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
      
    End Sub

    ''' <summary>
    ''' Stamps the incident number, name and unit ID onto every feature of each incident layer whose
    ''' class has all three fields, inside a single editor operation, then shows a message with the
    ''' total. Returns the number of features updated, or 0 after an error aborts the operation.
    ''' </summary>
    Friend Function UpdateFireNameNumberAllLayers(ByRef pApp As IApplication) As Short
        Dim bEditing As Boolean = False
        Dim iFeatureCount As Integer
        Dim iFireIdx As Integer
        Dim iNameIdx As Integer
        Dim iUnitIdx As Integer
        Dim pEditor As IEditor = Nothing

        Try

            Dim pFeatureLayer As IFeatureLayer = Nothing
            Dim pFeatureClass As IFeatureClass
            Dim pFeatureCur As IFeatureCursor
            Dim pFeature As IFeature


            'get incident info from extension
            pEditor = GetEditor()
            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()
            ' LayerDict maps keys to clsFIMTLayerInfo entries, and each entry's CurrentLayer gives
            ' the feature layer to update.
            Dim pDict As Dictionary(Of String, clsFIMTLayerInfo) = pIncInfo.LayerDict

            pFeatureCur = Nothing

            ' With an empty dictionary, no edit operation is started and nothing is written, but
            ' the message still reports 0 features.
            If pDict.Count > 0 Then
                ' One operation wraps the updates of all layers. A failure in any layer is rolled
                ' back by AbortOperation in the Catch, and a successful run is undone as a single
                ' step.
                pEditor.StartOperation()
                bEditing = True
                Dim colKey As ICollection = pDict.Keys
                Dim pKey As Object
                Dim pLayerInfo As clsFIMTLayerInfo

                For Each pKey In colKey
                    pLayerInfo = pDict.Item(pKey)
                    pFeatureLayer = pLayerInfo.CurrentLayer
                    pFeatureClass = pFeatureLayer.FeatureClass
                    'get the fire_num/fire_name/unit_ID field index
                    iFireIdx = pFeatureClass.FindField("Fire_Num")
                    iNameIdx = pFeatureClass.FindField("Fire_Name")
                    iUnitIdx = pFeatureClass.FindField("Unit_ID")
                    ' A layer is updated only when all three fields exist; layers missing any of
                    ' them are skipped without a message.
                    If iFireIdx > -1 And iNameIdx > -1 And iUnitIdx > -1 Then

                        ' The ComReleaser frees the managed cursor and feature COM objects when
                        ' the Using block ends, so each layer's cursor is released before the next
                        ' layer opens one.
                        Using pRelComRel As New ESRI.ArcGIS.ADF.ComReleaser
                            Dim bAdded As Boolean = False
                            ' A Nothing filter selects all rows, and True asks for a recycling
                            ' cursor, which hands back the same feature object on each
                            ' NextFeature. That is why the feature is registered with the releaser
                            ' only once, guarded by bAdded.
                            pFeatureCur = pFeatureClass.Update(Nothing, True)
                            If Not pFeatureCur Is Nothing Then pRelComRel.ManageLifetime(pFeatureCur)

                            pFeature = pFeatureCur.NextFeature()
                            If Not pFeature Is Nothing Then
                                Do While Not pFeature Is Nothing
                                    If Not bAdded Then
                                        bAdded = True
                                        pRelComRel.ManageLifetime(pFeature)
                                    End If

                                    'update fire number or name or both
                                    If iFireIdx <> -1 Then pFeature.Value(iFireIdx) = pIncInfo.IncidentNumber
                                    If iNameIdx <> -1 Then pFeature.Value(iNameIdx) = pIncInfo.IncidentName
                                    If iUnitIdx <> -1 Then pFeature.Value(iUnitIdx) = pIncInfo.IncidentUnitId
                                    ' UpdateFeature writes the changed values back through the
                                    ' update cursor; without it, the assignments above would not
                                    ' be stored.
                                    pFeatureCur.UpdateFeature(pFeature)
                                    ' The count runs across all layers; for example, 120 features
                                    ' in one layer and 30 in another give 150.
                                    iFeatureCount += 1

                                    pFeature = pFeatureCur.NextFeature()
                                Loop
                            End If
                        End Using
                    End If
                Next

            End If

            ' bEditing is cleared right after StopOperation, so the Catch won't abort an operation
            ' that has already been stopped if the message box or the return throws.
            If bEditing Then pEditor.StopOperation("Auto Update Names NumbersOperation")
            bEditing = False
            pFeatureCur = Nothing

            MsgBox("The 'Fire Number' field has been successfully updated for" _
  & vbNewLine & "all features(" & CStr(iFeatureCount) _
  & ") in incident number '" & pIncInfo.IncidentNumber & "'.", _
  MsgBoxStyle.Information, "Incident Number-" & pIncInfo.IncidentNumber)

            ' The Integer count is narrowed to Short here, capped at Short.MaxValue so that a
            ' larger count does not overflow.
            Return CShort(Math.Min(iFeatureCount, CInt(Short.MaxValue)))

        Catch ex As Exception
            LogError(ex.ToString)
            ' Only an operation this method started is aborted; an error in GetEditor or
            ' GetIncidentInfo leaves bEditing False.
            If bEditing Then
                If Not pEditor Is Nothing Then
                    pEditor.AbortOperation()
                End If
            End If
            Return 0
        End Try
    End Function


#End Region

#Region "Update Layer Metadata"
    ''' <summary>
    ''' Finds the incident layer whose name matches the feature class's alias name, ignoring case,
    ''' and refreshes the metadata of that layer's data source from the incident info. Only the
    ''' first matching layer is updated; if no layer matches, nothing changes.
    ''' </summary>
    Friend Sub UpdateLayerMetadata(ByRef pApp As IApplication, ByRef pFeature As IFeature)
        Dim pDataLayer As IDataLayer
        Dim pFeatureClass As IFeatureClass
        Dim pFeatureLayer As IFeatureLayer
        Dim pName As IName
        Dim pMD As IMetadata
        Dim pNewPropSet As IPropertySet


        Try

            'get all the layers of the incident
            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()
            Dim pDict As Dictionary(Of String, clsFIMTLayerInfo) = pIncInfo.LayerDict

            pFeatureClass = pFeature.Class

            Dim sName As String = pFeatureClass.AliasName
            pFeatureLayer = Nothing
            pDataLayer = Nothing

            If pDict.Count > 0 Then
                Dim colKey As ICollection = pDict.Keys
                Dim pKey As Object
                Dim pLayerInfo As clsFIMTLayerInfo

                For Each pKey In colKey
                    pLayerInfo = pDict.Item(pKey)
                    pFeatureLayer = pLayerInfo.CurrentLayer

                    'find source name
                    If UCase(pFeatureLayer.Name) = UCase(sName) Then
                        pDataLayer = pFeatureLayer
                        pName = pDataLayer.DataSourceName
                        ' The data source name object is used directly as IMetadata, so the
                        ' metadata read and written here belongs to the dataset behind the layer,
                        ' not to the layer itself.
                        pMD = pName

                        pNewPropSet = UpdateMetadataXML(pMD, pFeatureLayer, pIncInfo)
                        ' The property set is assigned back only when it differs from the stored
                        ' metadata. Synchronize with esriMSAAlways then runs every time, whether
                        ' or not anything changed.
                        If Not pNewPropSet.IsEqual(pMD.Metadata) Then
                            pMD.Metadata = pNewPropSet
                        End If
                        pMD.Synchronize(esriMetadataSyncAction.esriMSAAlways, 1)
                        Exit For
                    End If
                Next
            End If


            pFeatureLayer = Nothing
            pDataLayer = Nothing
            Exit Sub

        Catch ex As Exception
            LogError(ex.ToString)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Applies the same metadata refresh as UpdateLayerMetadata to every incident layer whose name
    ''' doesn't contain "Anno". Returns the number of layers processed, not features, or 0 after an
    ''' error; layers processed before the error keep their new metadata.
    ''' </summary>
    Friend Function UpdateLayerMetadataAllLayers(ByRef pApp As IApplication) As Short
        Dim pDataLayer As IDataLayer
        Dim pFeatureLayer As IFeatureLayer
        Dim pName As IName
        Dim pMD As IMetadata
        Dim pNewPropSet As IPropertySet
        Dim iFeatureCount As Short

        Try
            'get all the layers of the incident
            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()
            Dim pDict As Dictionary(Of String, clsFIMTLayerInfo) = pIncInfo.LayerDict
            iFeatureCount = 0

            pFeatureLayer = Nothing
            pDataLayer = Nothing

            If pDict.Count > 0 Then
                Dim colKey As ICollection = pDict.Keys
                Dim pKey As Object
                Dim pLayerInfo As clsFIMTLayerInfo

                For Each pKey In colKey
                    pLayerInfo = pDict.Item(pKey)
                    pFeatureLayer = pLayerInfo.CurrentLayer
                    ' InStr returns 0 when the text is absent, so < 1 keeps only layers with no
                    ' "Anno" anywhere in their name. CompareMethod.Text makes the test ignore
                    ' case, so a name containing "ANNO" or "anno" is skipped too.
                    If InStr(pFeatureLayer.Name, "Anno", CompareMethod.Text) < 1 Then
                        pDataLayer = pFeatureLayer
                        pName = pDataLayer.DataSourceName
                        pMD = pName

                        pNewPropSet = UpdateMetadataXML(pMD, pFeatureLayer, pIncInfo)
                        If Not pNewPropSet.IsEqual(pMD.Metadata) Then
                            pMD.Metadata = pNewPropSet
                        End If
                        pMD.Synchronize(esriMetadataSyncAction.esriMSAAlways, 1)
                        iFeatureCount += 1

                    End If
                Next
            End If

            pDataLayer = Nothing
            pFeatureLayer = Nothing

            Return iFeatureCount

        Catch ex As Exception
            LogError(ex.ToString)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Writes the incident's name, unit ID, number, contact, agency, phone and email into fixed
    ''' metadata XML paths, adds publication and time-period values from GetLastDateTime, and
    ''' returns the edited property set. Every SetPropertyX call uses esriXSPAAddOrReplace, so
    ''' existing elements are overwritten and missing ones are created.
    ''' </summary>
    Private Function UpdateMetadataXML(ByRef pMD As IMetadata, ByRef pLayer As ILayer, ByRef pIncInfo As IIncidentInfo) As IPropertySet
        Try
            'FINAL metadata change recs 7/1/2005
            'Name these FINAL date format ccyymmdd ie.20040319
            'time hhmi
            '======================================
            '  Item # 1 - Title of Dataset Name XML
            '======================================
            'Update Metadata with incident info ie.-fire_name::unit_id::fire_num
            'idinfo/datacred
            'idinfo/citation/citeinfo/title
            '======================================================================================
            '  Item # 2 - Modified Date and Modified Time XML Fields - Update existing metadata
            '======================================================================================
            'idinfo/citation/citeinfo/pubdate(s)
            'idinfo/citation/citeinfo/pubtime(s)
            'idinfo/timeperd/timeinfo/sngdate/caldate
            'idinfo/timeperd/timeinfo/sngdate/time(s)
            '======================================================
            '  Item # 2a - Metadata Information XML Fields
            '======================================================
            'metainfo/metc/cntinfo(s)
            'metainfo/metd

            Dim pNewPropSet As IPropertySet = pMD.Metadata
            ' The property set is edited through IXmlPropertySet to reach SetPropertyX, and this
            ' same object is what the function returns.
            Dim pXMLPropSet As IXmlPropertySet
            Dim pFeatureLayer As IFeatureLayer


            'set the xml properties (unitid/fire_num/firename)
            pXMLPropSet = pNewPropSet
            With pXMLPropSet '<arcmap location>ArcGIS\Template\Metadata\Template.xml
                ' datacred and the citation title both get the incident name, unit ID and number
                ' joined with "::". For example, the name Ridge, unit XX-YYY and number 0042 give
                ' "Ridge::XX-YYY::0042".
                .SetPropertyX("idinfo/datacred", pIncInfo.IncidentName & "::" & pIncInfo.IncidentUnitId _
                & "::" & pIncInfo.IncidentNumber, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/ptcontac/cntinfo/cntperp/cntper", pIncInfo.IncidentContact, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/ptcontac/cntinfo/cntperp/cntorg", pIncInfo.IncidentAgency, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/ptcontac/cntinfo/cntpos", "GIS Specialist", esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/ptcontac/cntinfo/cntvoice", pIncInfo.IncidentPhone, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/ptcontac/cntinfo/cntemail", pIncInfo.IncidentEmail, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/citation/citeinfo/title", pIncInfo.IncidentName & "::" & pIncInfo.IncidentUnitId _
                & "::" & pIncInfo.IncidentNumber, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("idinfo/citation/citeinfo/origin", pIncInfo.IncidentContact & " - " _
                & pIncInfo.IncidentAgency, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)


                'pubdate and pubtime
                Dim sDateTime As String
                ' GetLastDateTime takes an IFeatureLayer, so the layer is cast here; the later
                ' assignment puts the same layer back into the ByRef pLayer.
                pFeatureLayer = pLayer
                sDateTime = GetLastDateTime(pFeatureLayer, pIncInfo.IncidentWorkspace)

                pLayer = pFeatureLayer
                ' The string is split at the first "|". For an 8-character date followed by
                ' "|1430", InStr returns 9, so Left keeps the 8 date characters and Right keeps 13
                ' − 9 = 4 characters, "1430". The date goes to pubdate and caldate, and the time
                ' goes to pubtime and time.
                If sDateTime.Length > 0 Then
                    .SetPropertyX("idinfo/citation/citeinfo/pubdate", Left(sDateTime, InStr(sDateTime, "|", CompareMethod.Text) - 1), esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/citation/citeinfo/pubtime", Right(sDateTime, Len(sDateTime) - InStr(sDateTime, "|", CompareMethod.Text)), esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/timeperd/timeinfo/sngdate/caldate", Left(sDateTime, InStr(sDateTime, "|", CompareMethod.Text) - 1), esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/timeperd/timeinfo/sngdate/time", Right(sDateTime, Len(sDateTime) - InStr(sDateTime, "|", CompareMethod.Text)), esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                Else
                    ' An empty string, which GetLastDateTime returns for annotation or after an
                    ' error, puts a single space into all four date and time elements.
                    .SetPropertyX("idinfo/citation/citeinfo/pubdate", " ", esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/citation/citeinfo/pubtime", " ", esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/timeperd/timeinfo/sngdate/caldate", " ", esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                    .SetPropertyX("idinfo/timeperd/timeinfo/sngdate/time", " ", esriXmlPropertyType.esriXPTDefault, _
                    esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)
                End If

                '============================
                '  Update MetaInfo Section
                '============================
                .SetPropertyX("metainfo/metc/cntinfo/cntorgp/cntper", pIncInfo.IncidentContact, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                ' The metadata contact section gets the same contact, agency, phone and email as
                ' the point of contact above, with the fixed position text "GIS Specialist".
                .SetPropertyX("metainfo/metc/cntinfo/cntorgp/cntorg", pIncInfo.IncidentAgency, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("metainfo/metc/cntinfo/cntpos", "GIS Specialist", esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("metainfo/metc/cntinfo/cntvoice", pIncInfo.IncidentPhone, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

                .SetPropertyX("metainfo/metc/cntinfo/cntemail", pIncInfo.IncidentEmail, esriXmlPropertyType.esriXPTDefault, _
                esriXmlSetPropertyAction.esriXSPAAddOrReplace, False)

            End With

            UpdateMetadataXML = pNewPropSet

        Catch ex As Exception
            LogError(ex.ToString)
            ' On error, the stored metadata is read from pMD again and returned, so callers always
            ' get a property set to compare against pMD.Metadata.
            UpdateMetadataXML = pMD.Metadata
        End Try
    End Function


    ''' <summary>
    ''' Returns the newest CaptureDate and CaptureTime of the layer's feature class as
    ''' "yyyyMMdd|time". It falls back to the current date and an HHmm time when no row matches or
    ''' the newest CaptureDate is null. It returns "" for annotation classes and on errors, which
    ''' UpdateMetadataXML treats as having no date.
    ''' </summary>
    Private Function GetLastDateTime(ByRef pFL As IFeatureLayer, ByRef pWS As IWorkspace) As String
        'this function returns the capture date and time from a given layer
        'expecting the capturedate and capturetime fields to be populated
        Try
            Dim pTable As ITable
            Dim pCursor As ICursor
            Dim pSortCursor As ITableSort
            Dim pQueryFltr As IQueryFilter
            Dim pFeatureClass As IFeatureClass
            Dim pRow As IRow
            Dim sDateTime As String
            Dim sWSType As String
            Dim iRowCount As Integer

            'get workspace type(shape file/personal gdb)
            sWSType = pWS.WorkspaceFactory.WorkspaceDescription(False)

            pTable = Nothing
            pFeatureClass = pFL.FeatureClass
            'make sure that we do not try to update annotation
            If pFeatureClass.FeatureType = esriFeatureType.esriFTAnnotation Then
                GetLastDateTime = ""
                Exit Function
            End If

            pTable = pFeatureClass
            If pTable Is Nothing Then
                GetLastDateTime = ""
                LogError("pFC/pTab is null at modAutoUpdateUtil.GetLastDateTime()")
                Exit Function
            End If

            sDateTime = ""
            pSortCursor = New TableSort
            pQueryFltr = New QueryFilter
            pQueryFltr.SubFields = "CaptureDate, CaptureTime"
            ' Personal geodatabases take bracketed field names and the * wildcard, while other
            ' workspaces take a double-quoted field name and %. Either way, the filter matches
            ' rows whose CaptureTime holds any value, so rows with a null CaptureTime are left
            ' out.
            If sWSType = "Personal Geodatabase" Then
                pQueryFltr.WhereClause = "[CaptureTime] LIKE " & Chr(34) & "*" & Chr(34)
            Else
                pQueryFltr.WhereClause = Chr(34) & "CaptureTime" & Chr(34) & " LIKE '%'"
            End If

            With pSortCursor
                .Fields = "CaptureDate, CaptureTime"
                ' Both fields sort descending, date first, so the first row of the sorted cursor
                ' holds the latest date and, within that date, the latest time.
                .Ascending("CaptureDate") = False
                .Ascending("CaptureTime") = False
                .QueryFilter = pQueryFltr
                .Table = pTable
            End With

            Try
                'are there any records
                iRowCount = pTable.RowCount(Nothing)
                ' RowCount with Nothing counts all rows, not just filtered ones. Sorting runs only
                ' when there is more than one row, and any failure while counting or sorting is
                ' ignored so the method still reads from the cursor below.
                If iRowCount > 1 Then pSortCursor.Sort(Nothing)
            Catch
            End Try

            pCursor = Nothing
            pCursor = pSortCursor.Rows
            pRow = pCursor.NextRow
            If Not pRow Is Nothing Then
                'get the latest date/time(i.e.last modified) 
                If IsDBNull(pRow.Value(pRow.Fields.FindField("CaptureDate"))) Then
                    ' Today becomes text in ccyymmdd format, e.g. "20040319", while the
                    ' time is HHmm, e.g. 14:30 gives "1430". This branch also applies when
                    ' CaptureDate is null, even if CaptureTime is set.
                    sDateTime = Today.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "|" & Now.ToString("HHmm")
                Else
                    ' CaptureDate is converted with CDate and formatted as yyyyMMdd with the
                    ' invariant culture, while CaptureTime is appended as stored. For example, a
                    ' stored time of 1430 gives the 8-digit date, then "|", then "1430".
                    sDateTime = CDate(pRow.Value(pRow.Fields.FindField("CaptureDate"))).ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "|" _
                    & pRow.Value(pRow.Fields.FindField("CaptureTime"))
                End If
            Else
                'get todays date/time
                sDateTime = Today.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture) & "|" & Now.ToString("HHmm")
            End If

            'clear VB6 references
            pCursor = Nothing
            pTable = Nothing

            GetLastDateTime = sDateTime
            Exit Function
        Catch ex As Exception
            LogError(ex.ToString)
            GetLastDateTime = ""
            Exit Function
        End Try
    End Function
#End Region

End Module
