' Stand-in for the host's object library: ESRI.ArcGIS.Geoprocessor (the geoprocessor),
' ESRI.ArcGIS.Geoprocessing (its results and values), and the tool classes of
' ESRI.ArcGIS.DataManagementTools and ESRI.ArcGIS.AnalysisTools, written from the add-in's callers.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing

Namespace ESRI.ArcGIS.Geoprocessor

    ''' <summary>A geoprocessing tool with its parameters.</summary>
    Public Interface IGPProcess
        ReadOnly Property ToolName() As String
    End Interface

    Public Class Geoprocessor
        Private ReadOnly m_environment As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_messages As New List(Of String)

        Public Property OverwriteOutput() As Boolean
        ''' <summary>
        ''' AddOutputsToMap and TemporaryMapLayers are only stored in this stub, and no output is
        ''' ever added to a map. The host's geoprocessor adds tool outputs to the map when
        ''' AddOutputsToMap is set.
        ''' </summary>
        Public Property AddOutputsToMap() As Boolean = True
        Public Property TemporaryMapLayers() As Boolean

        Public Sub SetEnvironmentValue(ByVal environmentName As String, ByVal value As Object)
            m_environment(environmentName) = value
        End Sub

        Public Function GetEnvironmentValue(ByVal environmentName As String) As Object
            Dim value As Object = Nothing
            If m_environment.TryGetValue(environmentName, value) Then Return value
            Return Nothing
        End Function

        ''' <summary>The messages of the last tool run.</summary>
        Public ReadOnly Property MessageCount() As Integer
            Get
                Return m_messages.Count
            End Get
        End Property

        Public Function GetMessage(ByVal index As Integer) As String
            Return m_messages(index)
        End Function

        ''' <summary>
        ''' Runs the tool on the stand-in's data and returns its IGeoProcessorResult, its output
        ''' the path of what it wrote; the messages tell of the run. A tool that fails throws, as
        ''' the host's geoprocessor does.
        ''' </summary>
        Public Function Execute(ByVal process As IGPProcess, ByVal trackCancel As ITrackCancel) As Object
            ' The trackCancel argument is never read in this stub, so a run cannot be cancelled.
            ' The host's geoprocessor uses the ITrackCancel it is given to let a running tool be
            ' cancelled.
            m_messages.Clear()
            m_messages.Add("Executing: " & process.ToolName)
            m_messages.Add("Start Time: " & Now.ToString("ddd MMM dd HH:mm:ss yyyy"))
            Dim result As New GeoProcessorResult()
            Try
                result.Outputs.Add(New GPString With {.Value = Tools.Run(Me, process)})
            Catch ex As Exception
                m_messages.Add("ERROR: " & ex.Message)
                m_messages.Add("Failed to execute (" & process.ToolName & ").")
                Throw New System.Runtime.InteropServices.COMException("ERROR: " & ex.Message, ex)
            End Try
            m_messages.Add("Succeeded at " & Now.ToString("ddd MMM dd HH:mm:ss yyyy"))
            result.Status = esriJobStatus.esriJobSucceeded
            Return result
        End Function

        ''' <summary>Opens a dataset from its catalog path (a feature class or table).</summary>
        Public Function Open(ByVal value As Object) As Object
            Return Tools.OpenPath(CStr(value))
        End Function
    End Class

    ''' <summary>
    ''' The tools the add-in runs, on the stand-in's geodatabases. A catalog path is a workspace
    ''' (a .mdb file, a .gdb folder or a folder of shapefiles), optionally a feature dataset, then
    ''' the dataset's name, joined by \ or /.
    ''' </summary>
    Friend Module Tools

        Public Function Run(ByVal gp As Geoprocessor, ByVal process As IGPProcess) As String
            If TypeOf process Is ESRI.ArcGIS.AnalysisTools.Clip Then Return Clip(gp, DirectCast(process, ESRI.ArcGIS.AnalysisTools.Clip))
            If TypeOf process Is ESRI.ArcGIS.DataManagementTools.AddField Then Return AddField(DirectCast(process, ESRI.ArcGIS.DataManagementTools.AddField))
            If TypeOf process Is ESRI.ArcGIS.DataManagementTools.CalculateField Then Return CalculateField(DirectCast(process, ESRI.ArcGIS.DataManagementTools.CalculateField))
            If TypeOf process Is ESRI.ArcGIS.DataManagementTools.Statistics Then Return Statistics(gp, DirectCast(process, ESRI.ArcGIS.DataManagementTools.Statistics))
            ' Only Clip, Add Field, Calculate Field and Statistics can run in this stub, and any
            ' other tool throws here. The host's geoprocessor runs the tools of its system
            ' toolboxes.
            Throw New NotSupportedException("Tool not available: " & process.ToolName)
        End Function

        ' ------------------------------------------------------------ paths

        Private Function Parts(ByVal path As String) As String()
            Return path.Split({"\"c, "/"c}, StringSplitOptions.None)
        End Function

        ''' <summary>The workspace that the path starts with, and the names after it.</summary>
        Private Function SplitPath(ByVal path As String, ByRef rest As List(Of String)) As ESRI.ArcGIS.Geodatabase.IWorkspace
            Dim p = Parts(path)
            For n As Integer = p.Length - 1 To 1 Step -1
                Dim head As String = String.Join("/", p, 0, n)
                If head.Length = 0 Then Continue For
                Dim factory As ESRI.ArcGIS.Geodatabase.IWorkspaceFactory = Nothing
                If head.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.File.Exists(head) Then
                    factory = New ESRI.ArcGIS.DataSourcesGDB.AccessWorkspaceFactory()
                ElseIf head.EndsWith(".gdb", StringComparison.OrdinalIgnoreCase) AndAlso IO.Directory.Exists(head) Then
                    factory = New ESRI.ArcGIS.DataSourcesGDB.FileGDBWorkspaceFactory()
                ElseIf IO.Directory.Exists(head) Then
                    factory = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory()
                End If
                If factory IsNot Nothing Then
                    rest = New List(Of String)(p.Skip(n))
                    Return factory.OpenFromFile(head, 0)
                End If
            Next
            Throw New ArgumentException("Dataset " & path & " does not exist or is not supported")
        End Function

        ''' <summary>A shapefile or dBASE file is known by its name without the extension.</summary>
        Private Function DatasetName(ByVal name As String) As String
            Dim ext As String = IO.Path.GetExtension(name)
            If ext.Equals(".shp", StringComparison.OrdinalIgnoreCase) OrElse ext.Equals(".dbf", StringComparison.OrdinalIgnoreCase) Then Return IO.Path.GetFileNameWithoutExtension(name)
            Return name
        End Function

        Public Function OpenPath(ByVal path As String) As Object
            Dim rest As List(Of String) = Nothing
            Dim ws As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = SplitPath(path, rest)
            Return ws.OpenTable(DatasetName(rest(rest.Count - 1)))
        End Function

        ''' <summary>The table a tool parameter names: a layer, a table or feature class, or a path.</summary>
        Private Function TableOf(ByVal value As Object) As ESRI.ArcGIS.Geodatabase.ITable
            If TypeOf value Is ESRI.ArcGIS.Carto.IFeatureLayer Then Return CType(DirectCast(value, ESRI.ArcGIS.Carto.IFeatureLayer).FeatureClass, ESRI.ArcGIS.Geodatabase.ITable)
            If TypeOf value Is ESRI.ArcGIS.Geodatabase.ITable Then Return DirectCast(value, ESRI.ArcGIS.Geodatabase.ITable)
            Return CType(OpenPath(CStr(value)), ESRI.ArcGIS.Geodatabase.ITable)
        End Function

        Private Function PathOf(ByVal table As ESRI.ArcGIS.Geodatabase.ITable) As String
            Dim ds = CType(table, ESRI.ArcGIS.Geodatabase.IDataset)
            Return ds.Workspace.PathName & "\" & ds.Name
        End Function

        ''' <summary>
        ''' Makes an empty table or feature class at the path, replacing one of that name when the
        ''' geoprocessor may overwrite outputs.
        ''' </summary>
        Private Function CreateOutput(ByVal gp As Geoprocessor, ByVal path As String, ByVal fields As ESRI.ArcGIS.Geodatabase.IFields, ByVal shapeField As String) As ESRI.ArcGIS.Geodatabase.ITable
            Dim rest As List(Of String) = Nothing
            Dim ws = SplitPath(path, rest)
            Dim fws = CType(ws, ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)
            Dim name As String = DatasetName(rest(rest.Count - 1))
            Dim existing As ESRI.ArcGIS.Geodatabase.ITable = Nothing
            Try
                existing = fws.OpenTable(name)
            Catch ex As System.Runtime.InteropServices.COMException
            End Try
            If existing IsNot Nothing Then
                If Not gp.OverwriteOutput Then Throw New InvalidOperationException(path & " already exists.")
                CType(existing, ESRI.ArcGIS.Geodatabase.IDataset).Delete()
            End If
            If shapeField Is Nothing Then Return fws.CreateTable(name, fields, Nothing, Nothing, "")
            If rest.Count > 1 Then
                Return CType(fws.OpenFeatureDataset(rest(rest.Count - 2)).CreateFeatureClass(name, fields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, shapeField, ""), ESRI.ArcGIS.Geodatabase.ITable)
            End If
            Return CType(DirectCast(ws, ESRI.ArcGIS.Geodatabase.Workspace).CreateFeatureClass(name, fields, Nothing, Nothing, ESRI.ArcGIS.Geodatabase.esriFeatureType.esriFTSimple, shapeField, ""), ESRI.ArcGIS.Geodatabase.ITable)
        End Function

        Private Function Rows(ByVal table As ESRI.ArcGIS.Geodatabase.ITable) As List(Of ESRI.ArcGIS.Geodatabase.IRow)
            Dim result As New List(Of ESRI.ArcGIS.Geodatabase.IRow)
            Dim cursor = table.Search(Nothing, False)
            Dim row = cursor.NextRow()
            While row IsNot Nothing
                result.Add(row)
                row = cursor.NextRow()
            End While
            Return result
        End Function

        ' ------------------------------------------------------------ the tools

        ''' <summary>
        ''' Clip: each input feature cut to the union of the clip features, with its attributes,
        ''' into a new feature class in the output coordinate system (the environment's factory
        ''' code) or the input's.
        ''' </summary>
        Private Function Clip(ByVal gp As Geoprocessor, ByVal tool As ESRI.ArcGIS.AnalysisTools.Clip) As String
            Dim input = CType(TableOf(tool.in_features), ESRI.ArcGIS.Geodatabase.IFeatureClass)
            Dim clipper = CType(TableOf(tool.clip_features), ESRI.ArcGIS.Geodatabase.IFeatureClass)
            Dim inputSR = CType(input, ESRI.ArcGIS.Geodatabase.IGeoDataset).SpatialReference
            Dim outSR As ESRI.ArcGIS.Geometry.ISpatialReference = inputSR
            Dim code As Object = gp.GetEnvironmentValue("outputCoordinateSystem")
            If code IsNot Nothing AndAlso CInt(code) > 0 Then
                Dim env As New ESRI.ArcGIS.Geometry.SpatialReferenceEnvironment()
                Try
                    outSR = env.CreateProjectedCoordinateSystem(CInt(code))
                Catch ex As ArgumentException
                    outSR = env.CreateGeographicCoordinateSystem(CInt(code))
                End Try
            End If

            Dim area As ESRI.ArcGIS.Geometry.ITopologicalOperator = Nothing
            For Each row In Rows(CType(clipper, ESRI.ArcGIS.Geodatabase.ITable))
                Dim shape = CType(CType(row, ESRI.ArcGIS.Geodatabase.IFeature).ShapeCopy, ESRI.ArcGIS.Geometry.IGeometry)
                If shape Is Nothing Then Continue For
                shape.Project(outSR)
                area = If(area Is Nothing, CType(shape, ESRI.ArcGIS.Geometry.ITopologicalOperator), CType(area.Union(shape), ESRI.ArcGIS.Geometry.ITopologicalOperator))
            Next

            Dim fields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = New ESRI.ArcGIS.Geodatabase.FieldsClass()
            Dim shapeName As String = input.ShapeFieldName
            For i As Integer = 0 To input.Fields.FieldCount - 1
                Dim f = CType(CType(input.Fields.Field(i), ESRI.ArcGIS.esriSystem.IClone).Clone(), ESRI.ArcGIS.Geodatabase.IFieldEdit)
                If f.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then
                    Dim def As ESRI.ArcGIS.Geodatabase.IGeometryDefEdit = New ESRI.ArcGIS.Geodatabase.GeometryDefClass()
                    def.GeometryType = input.ShapeType
                    def.SpatialReference = outSR
                    f.GeometryDef = def
                End If
                fields.AddField(f)
            Next
            Dim output = CType(CreateOutput(gp, CStr(tool.out_feature_class), fields, shapeName), ESRI.ArcGIS.Geodatabase.IFeatureClass)

            Dim dimension = If(input.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolygon, ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry2Dimension,
                            If(input.ShapeType = ESRI.ArcGIS.Geometry.esriGeometryType.esriGeometryPolyline, ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry1Dimension, ESRI.ArcGIS.Geometry.esriGeometryDimension.esriGeometry0Dimension))
            If area IsNot Nothing Then
                For Each row In Rows(CType(input, ESRI.ArcGIS.Geodatabase.ITable))
                    Dim shape = CType(CType(row, ESRI.ArcGIS.Geodatabase.IFeature).ShapeCopy, ESRI.ArcGIS.Geometry.IGeometry)
                    If shape Is Nothing Then Continue For
                    shape.Project(outSR)
                    Dim part = CType(CType(shape, ESRI.ArcGIS.Geometry.ITopologicalOperator).Intersect(CType(area, ESRI.ArcGIS.Geometry.IGeometry), dimension), ESRI.ArcGIS.Geometry.GeometryBase)
                    If part Is Nothing OrElse part.ToNts().IsEmpty Then Continue For
                    Dim feature = output.CreateFeature()
                    For i As Integer = 0 To row.Fields.FieldCount - 1
                        Dim f = row.Fields.Field(i)
                        If f.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID OrElse f.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeGeometry Then Continue For
                        ' The output's fields are the input's in order (a shapefile's names cut).
                        feature.Value(i) = row.Value(i)
                    Next
                    feature.Shape = part
                    feature.Store()
                Next
            End If
            Return PathOf(CType(output, ESRI.ArcGIS.Geodatabase.ITable))
        End Function

        Private Function FieldType(ByVal name As String) As ESRI.ArcGIS.Geodatabase.esriFieldType
            Select Case name.ToUpperInvariant()
                Case "TEXT" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeString
                Case "FLOAT" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSingle
                Case "DOUBLE" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                Case "SHORT" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeSmallInteger
                Case "LONG" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
                Case "DATE" : Return ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDate
            End Select
            Throw New ArgumentException("Invalid field type: " & name)
        End Function

        ''' <summary>Add Field: a field of the type named (TEXT, FLOAT, DOUBLE, SHORT, LONG, DATE).</summary>
        Private Function AddField(ByVal tool As ESRI.ArcGIS.DataManagementTools.AddField) As String
            Dim table = TableOf(tool.in_table)
            ' Only the name and type are set in this stub, and only six type keywords are
            ' accepted. The host's Add Field tool also takes length, precision, scale, alias and
            ' nullability, and further types such as BLOB, GUID and RASTER.
            Dim field As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
            field.Name = CStr(tool.field_name)
            field.Type = FieldType(CStr(tool.field_type))
            If table.FindField(field.Name) >= 0 Then Throw New InvalidOperationException("Field " & field.Name & " already exists.")
            table.AddField(field)
            Return PathOf(table)
        End Function

        ''' <summary>
        ''' Calculate Field: the expressions of the shape's area in a unit, !shape.area@UNIT! (PYTHON),
        ''' the area in the coordinate system's units converted by its metres per unit.
        ''' </summary>
        Private Function CalculateField(ByVal tool As ESRI.ArcGIS.DataManagementTools.CalculateField) As String
            Dim table = TableOf(tool.in_table)
            ' This stub evaluates no expression language: it accepts only the shape-area pattern
            ' and never reads expression_type. The host's Calculate Field evaluates VB or Python
            ' expressions of any kind.
            Dim m = System.Text.RegularExpressions.Regex.Match(CStr(tool.expression).Trim(), "^!shape\.area(@(\w+))?!$", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Throw New ArgumentException("Invalid expression " & CStr(tool.expression))
            Dim unit As String = m.Groups(2).Value.ToUpperInvariant()
            Dim squareMetresPer As Double
            Select Case unit
                Case "" : squareMetresPer = 0
                Case "ACRES" : squareMetresPer = 4046.8564224
                Case "HECTARES" : squareMetresPer = 10000
                Case "SQUAREMETERS" : squareMetresPer = 1
                Case "SQUAREKILOMETERS" : squareMetresPer = 1000000.0
                Case Else : Throw New ArgumentException("Invalid expression " & CStr(tool.expression))
            End Select
            Dim target As Integer = table.FindField(CStr(tool.field))
            If target < 0 Then Throw New ArgumentException("Field " & CStr(tool.field) & " does not exist.")
            For Each row In Rows(table)
                Dim shape = CType(row, ESRI.ArcGIS.Geodatabase.IFeature).Shape
                Dim value As Double = CType(shape, ESRI.ArcGIS.Geometry.IArea).Area
                If squareMetresPer > 0 Then
                    Dim pcs = TryCast(shape.SpatialReference, ESRI.ArcGIS.Geometry.IProjectedCoordinateSystem)
                    If pcs Is Nothing Then Throw New InvalidOperationException("Area units need a projected coordinate system.")
                    Dim perUnit As Double = pcs.CoordinateUnit.MetersPerUnit
                    value = value * perUnit * perUnit / squareMetresPer
                End If
                row.Value(target) = value
                row.Store()
            Next
            Return PathOf(table)
        End Function

        ''' <summary>
        ''' Statistics: one row per value of the case field, in order, with FREQUENCY and SUM_field
        ''' for each "field SUM" of the statistics fields.
        ''' </summary>
        Private Function Statistics(ByVal gp As Geoprocessor, ByVal tool As ESRI.ArcGIS.DataManagementTools.Statistics) As String
            Dim input = TableOf(tool.in_table)
            Dim sums As New List(Of String)
            For Each item In CStr(tool.statistics_fields).Split(";"c)
                Dim words = item.Trim().Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                ' Only SUM is accepted in this stub. The host's Statistics tool also computes
                ' MEAN, MIN, MAX, RANGE, STD, COUNT, FIRST and LAST.
                If words.Length <> 2 OrElse Not words(1).Equals("SUM", StringComparison.OrdinalIgnoreCase) Then Throw New ArgumentException("Statistics field not supported: " & item)
                If input.FindField(words(0)) < 0 Then Throw New ArgumentException("Field " & words(0) & " does not exist.")
                sums.Add(input.Fields.Field(input.FindField(words(0))).Name)
            Next
            Dim caseName As String = CStr(tool.case_field)
            Dim caseIndex As Integer = If(String.IsNullOrEmpty(caseName), -1, input.FindField(caseName))
            If Not String.IsNullOrEmpty(caseName) AndAlso caseIndex < 0 Then Throw New ArgumentException("Field " & caseName & " does not exist.")

            Dim fields As ESRI.ArcGIS.Geodatabase.IFieldsEdit = New ESRI.ArcGIS.Geodatabase.FieldsClass()
            Dim oid As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
            oid.Name = "OBJECTID"
            oid.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeOID
            fields.AddField(oid)
            If caseIndex >= 0 Then
                Dim f = CType(CType(input.Fields.Field(caseIndex), ESRI.ArcGIS.esriSystem.IClone).Clone(), ESRI.ArcGIS.Geodatabase.IField)
                fields.AddField(f)
            End If
            Dim frequency As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
            frequency.Name = "FREQUENCY"
            frequency.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeInteger
            fields.AddField(frequency)
            For Each name In sums
                Dim f As ESRI.ArcGIS.Geodatabase.IFieldEdit = New ESRI.ArcGIS.Geodatabase.FieldClass()
                f.Name = "SUM_" & name
                f.Type = ESRI.ArcGIS.Geodatabase.esriFieldType.esriFieldTypeDouble
                fields.AddField(f)
            Next

            Dim groups As New SortedDictionary(Of String, List(Of ESRI.ArcGIS.Geodatabase.IRow))(StringComparer.Ordinal)
            Dim keys As New Dictionary(Of String, Object)
            For Each row In Rows(input)
                Dim value As Object = If(caseIndex >= 0, row.Value(caseIndex), "")
                Dim key As String = If(IsDBNull(value), "", Convert.ToString(value, Globalization.CultureInfo.InvariantCulture))
                If Not groups.ContainsKey(key) Then
                    groups(key) = New List(Of ESRI.ArcGIS.Geodatabase.IRow)
                    keys(key) = value
                End If
                groups(key).Add(row)
            Next

            Dim output = CreateOutput(gp, CStr(tool.out_table), fields, Nothing)
            For Each group In groups
                Dim outRow = output.CreateRow()
                If caseIndex >= 0 Then outRow.Value(1) = keys(group.Key)
                outRow.Value(output.FindField("FREQUENCY")) = group.Value.Count
                For Each name In sums
                    Dim total As Double = 0
                    Dim i As Integer = input.FindField(name)
                    For Each row In group.Value
                        If Not IsDBNull(row.Value(i)) Then total += Convert.ToDouble(row.Value(i))
                    Next
                    outRow.Value(output.FindField("SUM_" & name)) = total
                Next
                outRow.Store()
            Next
            Return PathOf(output)
        End Function

    End Module

End Namespace

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGPValue
        Function GetAsText() As String
    End Interface

    Public Interface IGeoProcessorResult
        ReadOnly Property Status() As esriJobStatus
        Function GetOutput(ByVal index As Integer) As IGPValue
    End Interface

    ''' <summary>A value given as text (a path, a number, a word).</summary>
    Public Class GPString
        Implements IGPValue

        Public Property Value() As String = ""

        Public Function GetAsText() As String Implements IGPValue.GetAsText
            Return Value
        End Function
    End Class

    ''' <summary>The result of one tool run: its status and its output values.</summary>
    Public Class GeoProcessorResult
        Implements IGeoProcessorResult

        Private ReadOnly m_outputs As New List(Of IGPValue)

        Public Property Status() As esriJobStatus Implements IGeoProcessorResult.Status

        Public ReadOnly Property Outputs() As List(Of IGPValue)
            Get
                Return m_outputs
            End Get
        End Property

        Public Function GetOutput(ByVal index As Integer) As IGPValue Implements IGeoProcessorResult.GetOutput
            Return m_outputs(index)
        End Function
    End Class

End Namespace

Namespace ESRI.ArcGIS.DataManagementTools

    ''' <summary>Add Field: adds a field of the given type to a table or feature class.</summary>
    Public Class AddField
        Implements ESRI.ArcGIS.Geoprocessor.IGPProcess

        Public Property in_table() As Object
        Public Property field_name() As Object
        Public Property field_type() As Object

        Public ReadOnly Property ToolName() As String Implements ESRI.ArcGIS.Geoprocessor.IGPProcess.ToolName
            Get
                Return "AddField"
            End Get
        End Property
    End Class

    ''' <summary>Calculate Field: sets a field from an expression on every row.</summary>
    Public Class CalculateField
        Implements ESRI.ArcGIS.Geoprocessor.IGPProcess

        Public Property in_table() As Object
        Public Property field() As Object
        Public Property expression() As Object
        Public Property expression_type() As Object

        Public ReadOnly Property ToolName() As String Implements ESRI.ArcGIS.Geoprocessor.IGPProcess.ToolName
            Get
                Return "CalculateField"
            End Get
        End Property
    End Class

    ''' <summary>Statistics: summary statistics of fields, grouped by a case field, into a table.</summary>
    Public Class Statistics
        Implements ESRI.ArcGIS.Geoprocessor.IGPProcess

        Public Property in_table() As Object
        Public Property out_table() As Object
        Public Property statistics_fields() As Object
        Public Property case_field() As Object

        Public ReadOnly Property ToolName() As String Implements ESRI.ArcGIS.Geoprocessor.IGPProcess.ToolName
            Get
                Return "Statistics"
            End Get
        End Property
    End Class

End Namespace

Namespace ESRI.ArcGIS.AnalysisTools

    ''' <summary>Clip: the input features cut to the clip features, written to a new feature class.</summary>
    Public Class Clip
        Implements ESRI.ArcGIS.Geoprocessor.IGPProcess

        Public Property in_features() As Object
        Public Property clip_features() As Object
        Public Property out_feature_class() As Object

        Public ReadOnly Property ToolName() As String Implements ESRI.ArcGIS.Geoprocessor.IGPProcess.ToolName
            Get
                Return "Clip"
            End Get
        End Property
    End Class

End Namespace
