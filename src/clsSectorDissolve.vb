Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Collections.Specialized

''' <summary>
''' Merges sector line pieces that share an assignment and stores each resulting part as a new
''' sector feature.
''' </summary>
Friend Class clsSectorDissolve

    ''' <summary>
    ''' Groups every sector feature by its five assignment IDs, then combines each group that has
    ''' more than one piece. Errors are logged, not rethrown.
    ''' </summary>
    Friend Sub DissolveSectorLines(ByRef MXApp As IMxApplication)
        Try
            'Summary: combines all coincident pieces of each sector into single sector lines
            Dim pFC As IFeatureClass
            Dim FeatureSearch As IFeatureCursor = Nothing
            Dim AssignmentKey As String
            Dim pSet As ISet = Nothing
            Dim pDict As New ListDictionary
            Dim pFeat As IFeature

            'get the sector feature class
            pFC = GetSectorClass(MXApp)

            'select all the sectors that have the same PerimeterID, ZoneID, BranchID, DivisionID, and SectorID
            'dissolve the sector graphics for those sectors
            If pFC.FeatureCount(Nothing) > 0 Then
                Using RC As New ESRI.ArcGIS.ADF.ComReleaser

                    ' This is paired with RecalculateSpatialIndices in the Finally, which runs
                    ' even when the class has no features or an error is logged.
                    modEditLargeFeatures.EnableLargeFeatureEditing(pFC)

                    'SEARCH THROUGH THE FC AND SEE IF ANY SHAPES NEED DISSOLVED
                    FeatureSearch = pFC.Search(Nothing, False)
                    ' The search uses a non-recycling cursor (False) because every feature it
                    ' returns is kept in a set; a recycling cursor would hand back the same object
                    ' each time. The cursor is released when the Using block ends.
                    RC.ManageLifetime(FeatureSearch)
                    'loop through every sector feature in the FC
                    pFeat = FeatureSearch.NextFeature

                    While Not (pFeat Is Nothing)

                        'get search key
                        AssignmentKey = GetAssignmentKey(pFeat)

                        'GET THE SET OF FEATURES FROM THE DICTIONARY THAT HAS THE ASSIGNMENT KEY
                        pSet = GetDictEntry(pDict, AssignmentKey)

                        'add feature to the ISet
                        'create a key consisting of PerimeterID, ZoneID, BranchID, DivisionID, SectorID
                        'add the sector feature pieces to mset
                        pSet.Add(pFeat)

                        pFeat = FeatureSearch.NextFeature
                    End While

                    'only combine sectors that have more than one piece in the SECTORSFC
                    'get the keys form the dictionary
                    Dim pKeys As System.Collections.ICollection = pDict.Keys
                    For Each PolyKey In pKeys
                        pSet = CType(pDict(PolyKey), ISet)
                        ' A sector with a single piece is left as it is and is never deleted or
                        ' recreated.
                        If pSet.Count > 1 Then
                            'run the code to combine all the sector pieces
                            CombineFeatures(pSet, pFC, PolyKey)
                        End If
                    Next
                End Using
            End If
            'clean up
            pFC = Nothing
            pDict = Nothing
            pFeat = Nothing
            pSet = Nothing


        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            Try
                modEditLargeFeatures.RecalculateSpatialIndices()
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns the set for the key, creating and storing an empty one the first time the key is
    ''' seen.
    ''' </summary>
    Private Function GetDictEntry(ByRef pDict As ListDictionary, ByRef AssignmentKey As String) As ISet
        Try
            Dim pSet As ISet = Nothing
            If pDict.Contains(AssignmentKey) = False Then
                pSet = New SetClass
                pDict.Add(AssignmentKey, pSet)
            End If

            pSet = Nothing
            ' The set stored under the key is returned, so features with the same key collect in
            ' one set.
            Return CType(pDict(AssignmentKey), ISet)
        Catch ex As Exception
            LogError(ex.ToString)
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Builds "PerimeterID;ZoneID;BranchID;DivisionID;SectorID", for example "12;0;3;4;7" when
    ''' ZoneID is null.
    ''' </summary>
    Private Function GetAssignmentKey(ByRef pFeat As IFeature) As String
        Try
            Dim pFields As IFields = pFeat.Fields
            Dim lPerimeterIDs As Integer = pFields.FindField("PerimeterID")
            Dim lBranchIDs As Integer = pFields.FindField("BranchID")
            Dim lDivisionIDs As Integer = pFields.FindField("DivisionID")
            Dim lZoneIDs As Integer = pFields.FindField("ZoneID")
            Dim lSectorIDs As Integer = pFields.FindField("SectorID")
            pFields = Nothing

            ' A null ID becomes 0, so a null ID and an ID of 0 fall into the same group and are
            ' written back as 0.
            Dim lKey As String = CStr(IIf(IsDBNull(pFeat.Value(lPerimeterIDs)), 0, pFeat.Value(lPerimeterIDs)))
            lKey = CStr(lKey & ";" & IIf(IsDBNull(pFeat.Value(lZoneIDs)), 0, pFeat.Value(lZoneIDs)))
            lKey = CStr(lKey & ";" & IIf(IsDBNull(pFeat.Value(lBranchIDs)), 0, pFeat.Value(lBranchIDs)))
            lKey = CStr(lKey & ";" & IIf(IsDBNull(pFeat.Value(lDivisionIDs)), 0, pFeat.Value(lDivisionIDs)))
            lKey = CStr(lKey & ";" & IIf(IsDBNull(pFeat.Value(lSectorIDs)), 0, pFeat.Value(lSectorIDs)))

            Return lKey
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Unions all the pieces in the set, inserts one feature per resulting part with the first
    ''' piece's metadata, and then deletes the originals.
    ''' </summary>
    Private Sub CombineFeatures(ByRef FeatureSet As ISet, ByRef SectorFC As IFeatureClass, ByRef AssignmentKey As String)
        Try
            'parse out assignment information
            Dim sAssign() As String = Split(AssignmentKey, ";", , vbTextCompare)
            Dim lBranchID As String = sAssign(2)
            Dim lDivisionID As String = sAssign(3)
            Dim lZoneID As String = sAssign(1)
            Dim lPerimID As String = sAssign(0)
            Dim lSectorID As String = sAssign(4)

            Dim pGeoColl As IGeometryCollection
            Dim pNewGeoColl As IGeometryCollection
            Dim pPolyLine As IPolyline
            Dim pNewFeat As IFeature
            Dim pFeatMetadata As clsFIMTMetadataNET
            Dim pFeat As IFeature
            Dim pOutputPolyline As IPolyline
            Dim pPostPolyline As IPolyline

            Dim pTopoOperator As ITopologicalOperator5
            Dim pRowSubtypes As IRowSubtypes

            pFeat = Nothing
            pOutputPolyline = Nothing
            pPostPolyline = Nothing
            pTopoOperator = Nothing
            pNewFeat = Nothing
            pFeatMetadata = Nothing
            FeatureSet.Reset()

            'LOOP THROUGH THE FEATURES AND COMBINE THEM INTO A MULTIPART FEATURE
            pFeat = CType(FeatureSet.Next, IFeature)
            While Not pFeat Is Nothing
                'GET THE METADATA
                If pFeatMetadata Is Nothing Then
                    pFeatMetadata = New clsFIMTMetadataNET
                    pFeatMetadata.GetFeatureMetaData(pFeat)
                End If
                'LOOP AND COMBINE FEATURES INTO ONE GEOMETRY
                If pOutputPolyline Is Nothing Then
                    pOutputPolyline = CType(pFeat.ShapeCopy, IPolyline)
                    'Define the Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)
                    ' Setting IsKnownSimple to False makes Simplify actually run instead of
                    ' trusting the flag. ShapeCopy means the stored shape of the feature is not
                    ' altered.
                    pTopoOperator.IsKnownSimple = False
                    pTopoOperator.Simplify()
                Else
                    pPostPolyline = CType(pFeat.ShapeCopy, IPolyline)

                    'Define the Topological Operator.
                    pTopoOperator = CType(pPostPolyline, ITopologicalOperator5)
                    pTopoOperator.IsKnownSimple = False
                    ' Both the running result and the incoming piece are simplified before Union,
                    ' and the result is simplified again before the next piece is added.
                    pTopoOperator.Simplify()

                    'Define another Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)
                    'local geometry is replaced with the output
                    pOutputPolyline = CType(pTopoOperator.Union(pPostPolyline), IPolyline)

                    'Redefine the Non Const Topological Operator 1.
                    'Define the Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)
                    pTopoOperator.IsKnownSimple = False
                    pTopoOperator.Simplify()
                End If
                'NEXT FEATURE
                pFeat = CType(FeatureSet.Next, IFeature)
            End While

            'ONE MULTI-PART FEATURE SHAPE, EXTRACT THE GEOMETRIES
            pGeoColl = CType(pOutputPolyline, IGeometryCollection)
            'create new features with the same metadata, parse out the parts of the multipart feature
            'INSERT A NEW FEATURE FOR EACH PART
            For i = 0 To pGeoColl.GeometryCount - 1
                ' Each part of the union becomes its own feature; for example, a union with 2
                ' parts is stored as 2 features.
                pPolyLine = New PolylineClass
                pPolyLine.SetEmpty()
                'put the parts into the new geometry
                pNewGeoColl = CType(pPolyLine, IGeometryCollection)
                ' The count of 1 adds exactly one part, so each new polyline holds a single part.
                pNewGeoColl.AddGeometries(1, pGeoColl.Geometry(i))
                'create a new feature
                pNewFeat = SectorFC.CreateFeature
                'assign the feature the metadata
                pFeatMetadata.SaveMetadata(pNewFeat)
                'add the feature
                With pNewFeat
                    .Shape = pPolyLine
                    pRowSubtypes = CType(pNewFeat, IRowSubtypes)
                    ' Defaults are set after SaveMetadata and before the assignment IDs, so the
                    ' five ID fields always end up holding the key values.
                    pRowSubtypes.InitDefaultValues()
                    'assign the feature the assignment info
                    .Value(.Fields.FindField("PerimeterID")) = lPerimID
                    .Value(.Fields.FindField("ZoneID")) = lZoneID
                    .Value(.Fields.FindField("BranchID")) = lBranchID
                    .Value(.Fields.FindField("DivisionID")) = lDivisionID
                    .Value(.Fields.FindField("SectorID")) = lSectorID
                    .Store()
                End With
            Next

            'DELETE THE FEATURES IN THE FC THAT MATCH THE SELECTION SET
            FeatureSet.Reset()
            pFeat = CType(FeatureSet.Next, IFeature)

            ' The original pieces are deleted only after every new feature is stored. If the
            ' insert loop fails, the error is logged and the original pieces remain.
            While Not pFeat Is Nothing
                pFeat.Delete()
                pFeat = CType(FeatureSet.Next, IFeature)
            End While

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' This follows the same steps as CombineFeatures, except that it deletes the originals before
    ''' inserting, and only the running union is simplified before each Union; the incoming piece
    ''' and the final result are not.
    ''' </summary>
    Private Sub zzCombineFeatures(ByRef FeatureSet As ISet, ByRef SectorFC As IFeatureClass, ByRef AssignmentKey As String)
        Try
            Dim sAssign() As String = Split(AssignmentKey, ";", , vbTextCompare)
            Dim lBranchID As String = sAssign(2)
            Dim lDivisionID As String = sAssign(3)
            Dim lZoneID As String = sAssign(1)
            Dim lPerimID As String = sAssign(0)
            Dim lSectorID As String = sAssign(4)

            Dim pGeoColl As IGeometryCollection
            Dim pNewGeoColl As IGeometryCollection
            Dim pPolyLine As IPolyline
            Dim pFeat As IFeature
            Dim pNewFeat As IFeature
            Dim pFeatMetadata As clsFIMTMetadataNET
            Dim pOutputPolyline As IPolyline
            Dim pPostPolyline As IPolyline
            Dim pRowSubtypes As IRowSubtypes
            Dim pTopoOperator As ITopologicalOperator5 = Nothing

            pOutputPolyline = Nothing
            pPostPolyline = Nothing
            pNewFeat = Nothing
            pFeatMetadata = Nothing
            FeatureSet.Reset()
            pFeat = CType(FeatureSet.Next, IFeature)
            'LOOP THROUGH THE FEATURES AND COMBINE THEM INTO A MULTIPART FEATURE
            While Not pFeat Is Nothing
                'GET THE METADATA
                If pFeatMetadata Is Nothing Then
                    pFeatMetadata = New clsFIMTMetadataNET
                    pFeatMetadata.GetFeatureMetaData(pFeat)
                End If
                'LOOP AND COMBINE FEATURES INTO ONE GEOMETRY
                If pOutputPolyline Is Nothing Then
                    pOutputPolyline = CType(pFeat.ShapeCopy, IPolyline)
                    'Define the Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)
                Else
                    pPostPolyline = CType(pFeat.ShapeCopy, IPolyline)
                    pTopoOperator.IsKnownSimple = False
                    pTopoOperator.Simplify()
                    'Define another Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)
                    'local geometry is replaced with the output
                    pOutputPolyline = CType(pTopoOperator.Union(pPostPolyline), IPolyline)
                    'Redefine the Non Const Topological Operator 1.
                    'Define the Topological Operator.
                    pTopoOperator = CType(pOutputPolyline, ITopologicalOperator5)

                End If
                'NEXT FEATURE
                pFeat = CType(FeatureSet.Next, IFeature)
            End While

            'DELETE THE FEATURES IN THE FC THAT MATCH THE SELECTION SET
            FeatureSet.Reset()
            pFeat = CType(FeatureSet.Next, IFeature)

            While Not pFeat Is Nothing
                pFeat.Delete()
                pFeat = CType(FeatureSet.Next, IFeature)
            End While

            'ONE MULTI-PART FEATURE SHAPE, EXTRACT THE GEOMETRIES
            pGeoColl = CType(pOutputPolyline, IGeometryCollection)

            'INSERT A NEW FEATURE FOR EACH PART
            For i = 0 To pGeoColl.GeometryCount - 1
                pPolyLine = New PolylineClass
                pPolyLine.SetEmpty()
                'put the parts into the new geometry
                pNewGeoColl = CType(pPolyLine, IGeometryCollection)
                pNewGeoColl.AddGeometries(1, pGeoColl.Geometry(i))
                'create a new feature
                pNewFeat = SectorFC.CreateFeature
                'assign the feature the metadata
                pFeatMetadata.SaveMetadata(pNewFeat)
                'add the feature
                With pNewFeat
                    .Shape = pPolyLine
                    pRowSubtypes = CType(pNewFeat, IRowSubtypes)
                    pRowSubtypes.InitDefaultValues()
                    'assign the feature the assignment info
                    .Value(.Fields.FindField("PerimeterID")) = lPerimID
                    .Value(.Fields.FindField("ZoneID")) = lZoneID
                    .Value(.Fields.FindField("BranchID")) = lBranchID
                    .Value(.Fields.FindField("DivisionID")) = lDivisionID
                    .Value(.Fields.FindField("SectorID")) = lSectorID
                    .Store()
                End With
            Next

            'CLEAN UP
            pPolyLine = Nothing
            pNewGeoColl = Nothing
            pRowSubtypes = Nothing
            pNewFeat = Nothing
            pTopoOperator = Nothing

            pPostPolyline = Nothing
            pOutputPolyline = Nothing
            pFeatMetadata = Nothing
            pFeat = Nothing

            pGeoColl = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

End Class
