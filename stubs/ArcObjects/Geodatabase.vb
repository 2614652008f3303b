' Stand-in for the host's object library: namespace ESRI.ArcGIS.Geodatabase.
' A workspace is a System.Data.DataSet (saved as DataSet XML with its schema); tables and feature
' classes are DataTables, rows wrap DataRows, where-clauses run on DataView.RowFilter.
Imports System.Data
Imports System.IO
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display

Namespace ESRI.ArcGIS.Geodatabase

    ' ---------------------------------------------------------------- enums

    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
        esriFieldTypeBlob = 8
    End Enum

    Public Enum esriFeatureType
        esriFTSimple = 1
        esriFTAnnotation = 11
    End Enum

    Public Enum esriDatasetType
        esriDTAny = 1
        esriDTFeatureDataset = 4
        esriDTFeatureClass = 5
        esriDTTable = 10
    End Enum

    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelTouches = 4
        esriSpatialRelWithin = 7
        esriSpatialRelContains = 8
    End Enum

    Public Enum esriSearchOrder
        esriSearchOrderSpatial = 0
        esriSearchOrderAttribute = 1
    End Enum

    Public Enum esriSchemaLock
        esriSharedSchemaLock = 1
        esriExclusiveSchemaLock = 2
    End Enum

    Public Enum esriWorkspacePropertyGroupType
        esriWorkspacePropertyGroup = 0
    End Enum

    Public Enum esriMetadataSyncAction
        esriMSAAccessed = 0
        esriMSAAlways = 1
    End Enum

    ' ---------------------------------------------------------------- interfaces: fields, domains

    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property AliasName As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property Domain As IDomain
        ReadOnly Property GeometryDef As IGeometryDef
        ReadOnly Property Editable As Boolean
        ReadOnly Property IsNullable As Boolean
        ReadOnly Property DefaultValue As Object
        Function CheckValue(ByVal Value As Object) As Boolean
    End Interface

    Public Interface IFieldEdit
        Inherits IField
        Shadows Property Name As String
        Shadows Property Type As esriFieldType
        Shadows Property GeometryDef As IGeometryDef
        Shadows Property IsNullable As Boolean
    End Interface

    Public Interface IFieldEdit2
        Inherits IFieldEdit
    End Interface

    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(ByVal Index As Integer) As IField
        Function FindField(ByVal Name As String) As Integer
        Function FindFieldByAliasName(ByVal Name As String) As Integer
    End Interface

    Public Interface IFieldsEdit
        Inherits IFields
        Shadows Property FieldCount As Integer
        Shadows Property Field(ByVal Index As Integer) As IField
        Sub AddField(ByVal Field As IField)
    End Interface

    Public Interface IGeometryDef
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property SpatialReference As ISpatialReference
        ReadOnly Property GridCount As Integer
        ReadOnly Property GridSize(ByVal Index As Integer) As Double
    End Interface

    Public Interface IGeometryDefEdit
        Inherits IGeometryDef
        Shadows Property GeometryType As esriGeometryType
        Shadows Property SpatialReference As ISpatialReference
        Shadows Property GridCount As Integer
        Shadows Property GridSize(ByVal Index As Integer) As Double
    End Interface

    Public Interface IDomain
        Property Name As String
    End Interface

    Public Interface ICodedValueDomain
        ReadOnly Property CodeCount As Integer
        ReadOnly Property Name(ByVal Index As Integer) As String
        ReadOnly Property Value(ByVal Index As Integer) As Object
    End Interface

    Public Interface IEnumDomain
        Function [Next]() As IDomain
        Sub Reset()
    End Interface

    Public Interface IWorkspaceDomains
        ReadOnly Property Domains As IEnumDomain
        ReadOnly Property DomainByName(ByVal DomainName As String) As IDomain
        Function AddDomain(ByVal Domain As IDomain) As Integer
    End Interface

    Public Interface IFieldChecker
        Property InputWorkspace As IWorkspace
        Property ValidateWorkspace As IWorkspace
        Sub Validate(ByVal Fields As IFields, ByRef Error_ As IEnumFieldError, ByRef FixedFields As IFields)
    End Interface

    Public Interface IEnumFieldError
    End Interface

    ' ---------------------------------------------------------------- interfaces: rows and cursors

    Public Interface IRowBuffer
        Property Value(ByVal Index As Integer) As Object
        ReadOnly Property Fields As IFields
    End Interface

    Public Interface IRow
        Inherits IRowBuffer
        ReadOnly Property OID As Integer
        Sub Store()
        Sub Delete()
    End Interface

    Public Interface IObject
        Inherits IRow
        ReadOnly Property [Class] As IObjectClass
    End Interface

    Public Interface IFeatureBuffer
        Inherits IRowBuffer
        Property Shape As IGeometry
    End Interface

    Public Interface IFeature
        Inherits IObject
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
        ReadOnly Property FeatureType As esriFeatureType
    End Interface

    Public Interface IFeatureChanges
        ReadOnly Property ShapeChanged As Boolean
        ReadOnly Property OriginalShape As IGeometry
    End Interface

    Public Interface IRowSubtypes
        Sub InitDefaultValues()
    End Interface

    Public Interface ICursor
        ReadOnly Property Fields As IFields
        Function FindField(ByVal Name As String) As Integer
        Function NextRow() As IRow
        Function InsertRow(ByVal Buffer As IRowBuffer) As Object
        Sub Flush()
    End Interface

    Public Interface IFeatureCursor
        ReadOnly Property Fields As IFields
        Function FindField(ByVal Name As String) As Integer
        Function NextFeature() As IFeature
        Function InsertFeature(ByVal Buffer As IFeatureBuffer) As Object
        Sub UpdateFeature(ByVal Feature As IFeature)
        Sub Flush()
    End Interface

    Public Interface IEnumFeature
        Function [Next]() As IFeature
        Sub Reset()
    End Interface

    Public Interface IEnumIDs
        Function [Next]() As Integer
        Sub Reset()
    End Interface

    Public Interface IQueryFilter
        Property WhereClause As String
        Property SubFields As String
    End Interface

    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property GeometryField As String
        Property SpatialRel As esriSpatialRelEnum
        Property SearchOrder As esriSearchOrder
    End Interface

    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        ReadOnly Property IDs As IEnumIDs
        Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor)
    End Interface

    ' The host's library exposes Ascending's setter also as a method (callers use both forms).
    Public Interface ITableSortSetter
        Sub set_Ascending(ByVal Field As String, ByVal value As Boolean)
    End Interface

    Public Interface ITableSort
        Inherits ITableSortSetter
        Property Fields As String
        Shadows Property Ascending(ByVal Field As String) As Boolean
        Property QueryFilter As IQueryFilter
        Property Table As ITable
        ReadOnly Property Rows As ICursor
        Sub Sort(ByVal TrackCancel As ITrackCancel)
    End Interface

    ' ---------------------------------------------------------------- interfaces: classes, tables

    Public Interface IClass
        ReadOnly Property Fields As IFields
        ReadOnly Property OIDFieldName As String
        ReadOnly Property CLSID As UID
        ReadOnly Property EXTCLSID As UID
        ReadOnly Property Extension As Object
        Function FindField(ByVal Name As String) As Integer
        Sub AddField(ByVal Field As IField)
    End Interface

    Public Interface ITable
        Inherits IClass
        Function CreateRow() As IRow
        Function CreateRowBuffer() As IRowBuffer
        Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor
        Function Insert(ByVal UseBuffering As Boolean) As ICursor
        Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer
        Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter)
    End Interface

    Public Interface IObjectClass
        Inherits IClass
        ReadOnly Property AliasName As String
    End Interface

    Public Interface IFeatureClass
        Inherits IObjectClass
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property FeatureType As esriFeatureType
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property FeatureClassID As Integer
        ReadOnly Property FeatureDataset As IFeatureDataset
        Function CreateFeature() As IFeature
        Function GetFeature(ByVal ID As Integer) As IFeature
        Function CreateFeatureBuffer() As IFeatureBuffer
        Function FeatureCount(ByVal QueryFilter As IQueryFilter) As Integer
        Function Search(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Update(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor
        Function Insert(ByVal UseBuffering As Boolean) As IFeatureCursor
    End Interface

    Public Interface ISubtypes
        ReadOnly Property HasSubtype As Boolean
        ReadOnly Property DefaultSubtypeCode As Integer
    End Interface

    Public Interface IClassSchemaEdit
        Sub AlterAliasName(ByVal Name As String)
        Sub AlterModelName(ByVal Name As String)
    End Interface

    Public Interface IModelInfo
        Property ModelName As String
    End Interface

    Public Interface ISchemaLock
        Sub ChangeSchemaLock(ByVal SchemaLock As esriSchemaLock)
    End Interface

    Public Interface IFeatureClassLoad
        Property LoadOnlyMode As Boolean
    End Interface

    Public Interface IMetadata
        Property Metadata As IPropertySet
        Sub Synchronize(ByVal Action As esriMetadataSyncAction, ByVal Interval As Integer)
    End Interface

    Public Interface IMetadataEdit
    End Interface

    Public Interface IAnnoClass
        ReadOnly Property SymbolCollection As ISymbolCollection
    End Interface

    Public Interface IObjectClassDescription
        ReadOnly Property RequiredFields As IFields
    End Interface

    Public Interface IFeatureClassDescription
        ReadOnly Property ShapeFieldName As String
    End Interface

    ' ---------------------------------------------------------------- interfaces: datasets, workspaces

    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property Type As esriDatasetType
        ReadOnly Property Category As String
        ReadOnly Property Workspace As IWorkspace
        ReadOnly Property FullName As IName
        ReadOnly Property Subsets As IEnumDataset
        Function CanRename() As Boolean
        Sub Rename(ByVal Name As String)
        Sub Delete()
        Function Copy(ByVal CopyName As String, ByVal CopyWorkspace As IWorkspace) As IDataset
    End Interface

    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface

    Public Interface IGeoDatasetSchemaEdit
        ReadOnly Property CanAlterSpatialReference As Boolean
        Sub AlterSpatialReference(ByVal SpatialReference As ISpatialReference)
    End Interface

    Public Interface IFeatureDataset
        Inherits IDataset
        Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
    End Interface

    Public Interface IEnumDataset
        Function [Next]() As IDataset
        Sub Reset()
    End Interface

    Public Interface IDatasetName
        Property Name As String
        Property WorkspaceName As IWorkspaceName
    End Interface

    Public Interface IEnumDatasetName
    End Interface

    Public Interface IFeatureClassName
    End Interface

    Public Interface IWorkspaceName
        Property PathName As String
        Property WorkspaceFactoryProgID As String
        Property ConnectionProperties As IPropertySet
    End Interface

    Public Interface IWorkspace
        ReadOnly Property PathName As String
        ReadOnly Property ConnectionProperties As IPropertySet
        ReadOnly Property WorkspaceFactory As IWorkspaceFactory
        ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset
    End Interface

    Public Interface IFeatureWorkspace
        Function OpenTable(ByVal Name As String) As ITable
        Function OpenFeatureClass(ByVal Name As String) As IFeatureClass
        Function OpenFeatureDataset(ByVal Name As String) As IFeatureDataset
        Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal ConfigKeyword As String) As ITable
        Function CreateFeatureDataset(ByVal Name As String, ByVal SpatialReference As ISpatialReference) As IFeatureDataset
    End Interface

    Public Interface IWorkspaceFactory
        ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String
        Function Create(ByVal Path As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName
        Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace
        Function OpenFromFile(ByVal FileName As String, ByVal hWnd As Integer) As IWorkspace
        Function IsWorkspace(ByVal FileName As String) As Boolean
    End Interface

    Public Interface IWorkspaceEdit
        Sub StartEditing(ByVal WithUndoRedo As Boolean)
        Sub StopEditing(ByVal SaveEdits As Boolean)
        Sub StartEditOperation()
        Sub StopEditOperation()
        Function IsBeingEdited() As Boolean
    End Interface

    Public Interface ITransactions
        Sub StartTransaction()
        Sub CommitTransaction()
        Sub AbortTransaction()
        Function InTransaction() As Boolean
    End Interface

    Public Interface IDatabaseCompact
        Function CanCompact() As Boolean
        Sub Compact()
    End Interface

    Public Interface IWorkspaceProperty
        ReadOnly Property IsSupported As Boolean
        ReadOnly Property PropertyValue As Object
    End Interface

    Public Interface IWorkspaceProperties
        ReadOnly Property [Property](ByVal PropertyGroup As esriWorkspacePropertyGroupType, ByVal PropertyType As Integer) As IWorkspaceProperty
    End Interface

    Public Interface IFeatureDataConverter
        Function ConvertFeatureClass(ByVal InputDatasetName As IFeatureClassName, ByVal InputQueryFilter As IQueryFilter, ByVal OutputFDatasetName As IFeatureDatasetName, ByVal OutputFClassName As IFeatureClassName, ByVal OutputGeometryDef As IGeometryDef, ByVal OutputFields As IFields, ByVal ConfigKey As String, ByVal FlushInterval As Integer, ByVal ParentHWND As Integer) As IEnumInvalidObject
    End Interface

    Public Interface IFeatureDatasetName
    End Interface

    Public Interface IEnumInvalidObject
    End Interface

    ' ---------------------------------------------------------------- fields, domains

    Public Class FieldClass
        Implements IFieldEdit2, IClone
        Private mName As String = ""
        Private mAlias As String = ""
        Private mLength As Integer = 50

        Public Property Name As String Implements IFieldEdit.Name, IField.Name
            Get
                Return mName
            End Get
            Set(ByVal value As String)
                mName = value
            End Set
        End Property
        Public Property AliasName As String Implements IField.AliasName
            Get
                Return If(String.IsNullOrEmpty(mAlias), mName, mAlias)
            End Get
            Set(ByVal value As String)
                mAlias = value
            End Set
        End Property
        Public Property Type As esriFieldType = esriFieldType.esriFieldTypeString Implements IFieldEdit.Type, IField.Type
        Public Property Length As Integer
            Get
                Return If(Type = esriFieldType.esriFieldTypeString, mLength, 0)
            End Get
            Set(ByVal value As Integer)
                mLength = value
            End Set
        End Property
        Public Property Domain As IDomain Implements IField.Domain
        Public Property GeometryDef As IGeometryDef Implements IFieldEdit.GeometryDef, IField.GeometryDef
        Public Property Editable As Boolean = True Implements IField.Editable
        Public Property IsNullable As Boolean = True Implements IFieldEdit.IsNullable, IField.IsNullable
        Public Property DefaultValue As Object Implements IField.DefaultValue

        ' True when the value fits the field's type (and domain, for a coded-value domain).
        Public Function CheckValue(ByVal Value As Object) As Boolean Implements IField.CheckValue
            If Value Is Nothing OrElse TypeOf Value Is DBNull Then Return IsNullable
            If Type = esriFieldType.esriFieldTypeGeometry Then Return TypeOf Value Is IGeometry
            If Type = esriFieldType.esriFieldTypeOID Then Return False
            Dim v As Object
            Try
                v = Convert.ChangeType(Value, GdbUtil.ColumnType(Type), Globalization.CultureInfo.CurrentCulture)
            Catch
                Return False
            End Try
            If Type = esriFieldType.esriFieldTypeString AndAlso Length > 0 AndAlso CStr(v).Length > Length Then Return False
            Dim cv As ICodedValueDomain = TryCast(Domain, ICodedValueDomain)
            If cv IsNot Nothing Then
                For i As Integer = 0 To cv.CodeCount - 1
                    If Object.Equals(Convert.ChangeType(cv.Value(i), v.GetType()), v) Then Return True
                Next
                Return False
            End If
            Return True
        End Function

        Public Function Clone() As IClone Implements IClone.Clone
            Dim f As New FieldClass
            f.mName = mName : f.mAlias = mAlias : f.mLength = mLength
            f.Type = Type : f.Domain = Domain : f.Editable = Editable
            f.IsNullable = IsNullable : f.DefaultValue = DefaultValue
            If TypeOf GeometryDef Is GeometryDefClass Then
                f.GeometryDef = DirectCast(GeometryDef, GeometryDefClass).Clone()
            Else
                f.GeometryDef = GeometryDef
            End If
            Return f
        End Function
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Dim o As FieldClass = TryCast(other, FieldClass)
            Return o IsNot Nothing AndAlso o.Name = Name AndAlso o.Type = Type AndAlso o.Length = Length AndAlso o.Domain Is Domain
        End Function
    End Class

    Public Class Field
        Inherits FieldClass
    End Class

    Public Class FieldsClass
        Implements IFieldsEdit, IClone
        Private ReadOnly mList As New List(Of IField)

        Public Property FieldCount As Integer Implements IFieldsEdit.FieldCount, IFields.FieldCount
            Get
                Return mList.Count
            End Get
            Set(ByVal value As Integer)
                While mList.Count < value
                    mList.Add(Nothing)
                End While
                While mList.Count > value
                    mList.RemoveAt(mList.Count - 1)
                End While
            End Set
        End Property
        Public Property Field(ByVal Index As Integer) As IField Implements IFieldsEdit.Field, IFields.Field
            Get
                Return mList(Index)
            End Get
            Set(ByVal value As IField)
                If Index = mList.Count Then mList.Add(value) Else mList(Index) = value
            End Set
        End Property
        Public Sub AddField(ByVal Field As IField) Implements IFieldsEdit.AddField
            mList.Add(Field)
        End Sub
        Public Function FindField(ByVal Name As String) As Integer Implements IFields.FindField
            For i As Integer = 0 To mList.Count - 1
                If mList(i) IsNot Nothing AndAlso String.Equals(mList(i).Name, Name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Function FindFieldByAliasName(ByVal Name As String) As Integer Implements IFields.FindFieldByAliasName
            For i As Integer = 0 To mList.Count - 1
                If mList(i) IsNot Nothing AndAlso String.Equals(mList(i).AliasName, Name, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function
        Public Function Clone() As IClone Implements IClone.Clone
            Dim c As New FieldsClass
            For Each f As IField In mList
                c.mList.Add(If(TypeOf f Is FieldClass, DirectCast(DirectCast(f, FieldClass).Clone(), IField), f))
            Next
            Return c
        End Function
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Dim o As FieldsClass = TryCast(other, FieldsClass)
            If o Is Nothing OrElse o.mList.Count <> mList.Count Then Return False
            For i As Integer = 0 To mList.Count - 1
                If Not DirectCast(mList(i), IClone).IsEqual(DirectCast(o.mList(i), IClone)) Then Return False
            Next
            Return True
        End Function
    End Class

    Public Class Fields
        Inherits FieldsClass
    End Class

    Public Class GeometryDefClass
        Implements IGeometryDefEdit
        Private ReadOnly mGrid As New List(Of Double)
        Public Property GeometryType As esriGeometryType Implements IGeometryDefEdit.GeometryType, IGeometryDef.GeometryType
        Public Property SpatialReference As ISpatialReference Implements IGeometryDefEdit.SpatialReference, IGeometryDef.SpatialReference
        Public Property GridCount As Integer Implements IGeometryDefEdit.GridCount, IGeometryDef.GridCount
            Get
                Return mGrid.Count
            End Get
            Set(ByVal value As Integer)
                While mGrid.Count < value : mGrid.Add(0) : End While
                While mGrid.Count > value : mGrid.RemoveAt(mGrid.Count - 1) : End While
            End Set
        End Property
        Public Property GridSize(ByVal Index As Integer) As Double Implements IGeometryDefEdit.GridSize, IGeometryDef.GridSize
            Get
                Return mGrid(Index)
            End Get
            Set(ByVal value As Double)
                mGrid(Index) = value
            End Set
        End Property
        Public Function Clone() As GeometryDefClass
            Dim g As New GeometryDefClass With {.GeometryType = GeometryType, .SpatialReference = SpatialReference}
            g.mGrid.AddRange(mGrid)
            Return g
        End Function
    End Class

    Public Class GeometryDef
        Inherits GeometryDefClass
    End Class

    Public Class CodedValueDomainClass
        Implements IDomain, ICodedValueDomain, IClone
        Private ReadOnly mCodes As New List(Of KeyValuePair(Of Object, String))

        Public Property Name As String = "" Implements IDomain.Name
        Public Property Description As String = ""
        Public Property FieldType As esriFieldType = esriFieldType.esriFieldTypeSmallInteger
        Public ReadOnly Property CodeCount As Integer Implements ICodedValueDomain.CodeCount
            Get
                Return mCodes.Count
            End Get
        End Property
        Public ReadOnly Property CodeName(ByVal Index As Integer) As String Implements ICodedValueDomain.Name
            Get
                Return mCodes(Index).Value
            End Get
        End Property
        Public ReadOnly Property Value(ByVal Index As Integer) As Object Implements ICodedValueDomain.Value
            Get
                Return mCodes(Index).Key
            End Get
        End Property
        Public Sub AddCode(ByVal Value As Object, ByVal Name As String)
            mCodes.Add(New KeyValuePair(Of Object, String)(Value, Name))
        End Sub
        Public Function Clone() As IClone Implements IClone.Clone
            Dim d As New CodedValueDomainClass With {.Name = Name, .Description = Description, .FieldType = FieldType}
            d.mCodes.AddRange(mCodes)
            Return d
        End Function
        Public Function IsEqual(ByVal other As IClone) As Boolean Implements IClone.IsEqual
            Dim o As CodedValueDomainClass = TryCast(other, CodedValueDomainClass)
            Return o IsNot Nothing AndAlso o.Name = Name AndAlso o.mCodes.SequenceEqual(mCodes)
        End Function
    End Class

    Public Class CodedValueDomain
        Inherits CodedValueDomainClass
    End Class

    Public Class EnumDomain
        Implements IEnumDomain
        Private ReadOnly mItems As List(Of IDomain)
        Private mPos As Integer
        Public Sub New(ByVal items As IEnumerable(Of IDomain))
            mItems = New List(Of IDomain)(items)
        End Sub
        Public Function [Next]() As IDomain Implements IEnumDomain.Next
            If mPos >= mItems.Count Then Return Nothing
            mPos += 1
            Return mItems(mPos - 1)
        End Function
        Public Sub Reset() Implements IEnumDomain.Reset
            mPos = 0
        End Sub
    End Class

    Public Class FieldChecker
        Implements IFieldChecker
        Public Property InputWorkspace As IWorkspace Implements IFieldChecker.InputWorkspace
        Public Property ValidateWorkspace As IWorkspace Implements IFieldChecker.ValidateWorkspace

        ' Copies the fields; names that are not valid identifiers get their bad characters replaced.
        Public Sub Validate(ByVal Fields As IFields, ByRef Error_ As IEnumFieldError, ByRef FixedFields As IFields) Implements IFieldChecker.Validate
            Dim outFields As New FieldsClass
            For i As Integer = 0 To Fields.FieldCount - 1
                Dim src As IField = Fields.Field(i)
                Dim f As FieldClass = If(TypeOf src Is FieldClass, DirectCast(DirectCast(src, FieldClass).Clone(), FieldClass), GdbUtil.CopyField(src))
                Dim chars() As Char = f.Name.ToCharArray()
                For j As Integer = 0 To chars.Length - 1
                    If Not (Char.IsLetterOrDigit(chars(j)) OrElse chars(j) = "_"c) Then chars(j) = "_"c
                Next
                f.Name = New String(chars)
                outFields.AddField(f)
            Next
            ' No field errors are ever reported and only characters are replaced, so reserved
            ' words, duplicate names and names too long for the target pass unchanged, whereas the
            ' host's checker fixes those as well and lists each fix in the error enumeration.
            Error_ = Nothing
            FixedFields = outFields
        End Sub
    End Class

    ' Copies a feature class (all features, or those the filter selects) into a new feature class.
    Public Class FeatureDataConverterClass
        Implements IFeatureDataConverter
        Public Function ConvertFeatureClass(ByVal InputDatasetName As IFeatureClassName, ByVal InputQueryFilter As IQueryFilter, ByVal OutputFDatasetName As IFeatureDatasetName, ByVal OutputFClassName As IFeatureClassName, ByVal OutputGeometryDef As IGeometryDef, ByVal OutputFields As IFields, ByVal ConfigKey As String, ByVal FlushInterval As Integer, ByVal ParentHWND As Integer) As IEnumInvalidObject Implements IFeatureDataConverter.ConvertFeatureClass
            Dim source As FeatureClass = DirectCast(DirectCast(InputDatasetName, TableName).Open(), FeatureClass)
            Dim outName As TableName = DirectCast(OutputFClassName, TableName)
            Dim target As Workspace = DirectCast(DirectCast(outName.WorkspaceName, WorkspaceName).Open(), Workspace)
            Dim fields As IFields = If(OutputFields, source.Fields)
            Dim dsName As String = If(OutputFDatasetName Is Nothing, "", DirectCast(OutputFDatasetName, TableName).Name)
            Dim dest As FeatureClass = DirectCast(target.CreateClass(outName.Name, fields, source.FeatureType, source.ShapeFieldName, dsName), FeatureClass)
            ' Features are not projected here: coordinates are copied as they are and only the new
            ' class's spatial reference is set, whereas the host's converter projects each feature
            ' into the output geometry definition's reference.
            target.SetSpatialReference(dest.Name, If(OutputGeometryDef IsNot Nothing AndAlso OutputGeometryDef.SpatialReference IsNot Nothing, OutputGeometryDef.SpatialReference, source.SpatialReference))
            dest.Data.ExtendedProperties(GdbUtil.PropShapeType) = CStr(CInt(source.ShapeType))
            For Each r As DataRow In source.SelectRows(InputQueryFilter, Nothing)
                Dim nr As DataRow = dest.Data.NewRow()
                For i As Integer = 0 To fields.FieldCount - 1
                    Dim f As IField = fields.Field(i)
                    If f.Type = esriFieldType.esriFieldTypeOID Then Continue For
                    Dim si As Integer = source.Data.Columns.IndexOf(f.Name)
                    If si < 0 AndAlso i < source.Data.Columns.Count Then si = i
                    If si >= 0 Then nr(f.Name) = r(si)
                Next
                dest.AddNewRow(nr)
            Next
            target.Changed()
            ' No invalid features are ever reported, and ConfigKey, FlushInterval and ParentHWND
            ' are ignored, whereas the host returns the features it failed to convert.
            Return Nothing
        End Function
    End Class

    Public Class FeatureDataConverter
        Inherits FeatureDataConverterClass
    End Class

    ' ---------------------------------------------------------------- filters, sort, selection

    Public Class QueryFilterClass
        Implements IQueryFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
        Public Property SubFields As String = "*" Implements IQueryFilter.SubFields
    End Class

    Public Class QueryFilter
        Inherits QueryFilterClass
    End Class

    Public Class SpatialFilterClass
        Implements ISpatialFilter
        Public Property WhereClause As String = "" Implements IQueryFilter.WhereClause
        Public Property SubFields As String = "*" Implements IQueryFilter.SubFields
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property GeometryField As String = "" Implements ISpatialFilter.GeometryField
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        Public Property SearchOrder As esriSearchOrder = esriSearchOrder.esriSearchOrderAttribute Implements ISpatialFilter.SearchOrder
    End Class

    Public Class SpatialFilter
        Inherits SpatialFilterClass
    End Class

    Public Class TableSortClass
        Implements ITableSort
        Private ReadOnly mAscending As New Dictionary(Of String, Boolean)(StringComparer.OrdinalIgnoreCase)
        Private mSorted As List(Of DataRow)

        Public Property Fields As String = "" Implements ITableSort.Fields
        Public Property Ascending(ByVal Field As String) As Boolean Implements ITableSort.Ascending
            Get
                Dim b As Boolean
                Return Not mAscending.TryGetValue(Field.Trim(), b) OrElse b
            End Get
            Set(ByVal value As Boolean)
                mAscending(Field.Trim()) = value
            End Set
        End Property
        Private Sub SetAscending(ByVal Field As String, ByVal value As Boolean) Implements ITableSortSetter.set_Ascending
            Ascending(Field) = value
        End Sub
        Public Property QueryFilter As IQueryFilter Implements ITableSort.QueryFilter
        Public Property Table As ITable Implements ITableSort.Table

        Public Sub Sort(ByVal TrackCancel As ITrackCancel) Implements ITableSort.Sort
            Dim t As Table = GdbUtil.AsTable(Table)
            Dim keys As New List(Of String)
            For Each f As String In Fields.Split(","c)
                Dim n As String = f.Trim()
                If n.Length = 0 OrElse t.Data.Columns.IndexOf(n) < 0 Then Continue For
                keys.Add("[" & t.Data.Columns(n).ColumnName & "]" & If(Ascending(n), " ASC", " DESC"))
            Next
            mSorted = t.SelectRows(QueryFilter, String.Join(", ", keys))
        End Sub

        Public ReadOnly Property Rows As ICursor Implements ITableSort.Rows
            Get
                Dim t As Table = GdbUtil.AsTable(Table)
                If mSorted Is Nothing Then Sort(Nothing)
                Return New GdbCursor(t, mSorted, False)
            End Get
        End Property
    End Class

    Public Class TableSort
        Inherits TableSortClass
    End Class

    Public Class EnumIDs
        Implements IEnumIDs
        Private ReadOnly mIds As List(Of Integer)
        Private mPos As Integer
        Public Sub New(ByVal ids As IEnumerable(Of Integer))
            mIds = New List(Of Integer)(ids)
        End Sub
        ' Returns -1 past the end, as the host does.
        Public Function [Next]() As Integer Implements IEnumIDs.Next
            If mPos >= mIds.Count Then Return -1
            mPos += 1
            Return mIds(mPos - 1)
        End Function
        Public Sub Reset() Implements IEnumIDs.Reset
            mPos = 0
        End Sub
    End Class

    Public Class EnumFeature
        Implements IEnumFeature
        Private ReadOnly mItems As List(Of IFeature)
        Private mPos As Integer
        Public Sub New(ByVal items As IEnumerable(Of IFeature))
            mItems = New List(Of IFeature)(items)
        End Sub
        Public Function [Next]() As IFeature Implements IEnumFeature.Next
            If mPos >= mItems.Count Then Return Nothing
            mPos += 1
            Return mItems(mPos - 1)
        End Function
        Public Sub Reset() Implements IEnumFeature.Reset
            mPos = 0
        End Sub
    End Class

    ' A set of object ids of one table (what a layer's selection holds).
    Public Class SelectionSet
        Implements ISelectionSet
        Private ReadOnly mTable As Table
        Private ReadOnly mIds As New List(Of Integer)
        Public Sub New(ByVal table As ITable)
            mTable = GdbUtil.AsTable(table)
        End Sub
        Public ReadOnly Property Target As ITable
            Get
                Return mTable
            End Get
        End Property
        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return mIds.Count
            End Get
        End Property
        Public ReadOnly Property IDs As IEnumIDs Implements ISelectionSet.IDs
            Get
                Return New EnumIDs(mIds)
            End Get
        End Property
        Public Sub Add(ByVal OID As Integer)
            If Not mIds.Contains(OID) Then mIds.Add(OID)
        End Sub
        Public Sub Clear()
            mIds.Clear()
        End Sub
        Public Sub Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Dim rows As New List(Of DataRow)
            Dim wanted As New HashSet(Of Integer)(mIds)
            For Each r As DataRow In mTable.SelectRows(QueryFilter, Nothing)
                If wanted.Contains(mTable.RowOID(r)) Then rows.Add(r)
            Next
            Cursor = New GdbCursor(mTable, rows, False)
        End Sub
    End Class

    ' ---------------------------------------------------------------- rows

    ' A row of a table (wraps a DataRow; a detached DataRow is a row buffer).
    Public Class Row
        Implements IRow, IObject, IRowSubtypes
        Friend ReadOnly mTable As Table
        Friend ReadOnly mRow As DataRow

        Friend Sub New(ByVal table As Table, ByVal row As DataRow)
            mTable = table
            mRow = row
        End Sub

        Public ReadOnly Property DataRow As DataRow
            Get
                Return mRow
            End Get
        End Property

        Public Property Value(ByVal Index As Integer) As Object Implements IRowBuffer.Value
            Get
                Return mRow(Index)
            End Get
            Set(ByVal value As Object)
                SetValue(Index, value)
            End Set
        End Property

        Protected Overridable Sub SetValue(ByVal Index As Integer, ByVal value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                mRow(Index) = DBNull.Value
            Else
                Dim col As DataColumn = mRow.Table.Columns(Index)
                If col.DataType Is GetType(Object) OrElse col.DataType Is value.GetType() Then
                    mRow(Index) = value
                ElseIf col.DataType Is GetType(String) Then
                    mRow(Index) = CStr(value)
                ElseIf TypeOf value Is String AndAlso CStr(value).Length = 0 Then
                    mRow(Index) = DBNull.Value
                Else
                    mRow(Index) = Convert.ChangeType(value, col.DataType, Globalization.CultureInfo.CurrentCulture)
                End If
            End If
        End Sub

        Public ReadOnly Property Fields As IFields Implements IRowBuffer.Fields
            Get
                Return mTable.Fields
            End Get
        End Property
        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return mTable.RowOID(mRow)
            End Get
        End Property
        Public ReadOnly Property HasOID As Boolean
            Get
                Return mTable.HasOID
            End Get
        End Property
        Public ReadOnly Property Table As ITable
            Get
                Return mTable
            End Get
        End Property
        Public ReadOnly Property [Class] As IObjectClass Implements IObject.Class
            Get
                Return TryCast(mTable, IObjectClass)
            End Get
        End Property

        ' A row from CreateRow or CreateFeature has its object id already; its first Store creates it.
        Friend NotStored As Boolean

        ' A row buffer (CreateRowBuffer, still detached) is no row of the table: only an insert
        ' cursor writes it, and storing it writes nothing.
        Public Overridable Sub Store() Implements IRow.Store
            If mRow.RowState = DataRowState.Detached Then Return
            Dim created As Boolean = NotStored
            NotStored = False
            ESRI.ArcGIS.Editor.EditorClass.RowEdited(Me, mTable.Owner, created, False)
            mTable.Owner.Changed()
        End Sub

        Public Sub Delete() Implements IRow.Delete
            If mRow.RowState = DataRowState.Detached OrElse mRow.RowState = DataRowState.Deleted Then Return
            ESRI.ArcGIS.Editor.EditorClass.RowEdited(Me, mTable.Owner, False, True)
            mRow.Delete()
            mTable.Owner.Changed()
        End Sub

        Public Property SubtypeCode As Integer

        ' Sets every field that has a default value in the schema to that value.
        Public Sub InitDefaultValues() Implements IRowSubtypes.InitDefaultValues
            For Each col As DataColumn In mRow.Table.Columns
                Dim d As Object = col.ExtendedProperties(GdbUtil.PropDefault)
                If d IsNot Nothing AndAlso Not (TypeOf d Is String AndAlso CStr(d).Length = 0 AndAlso col.DataType IsNot GetType(String)) Then
                    SetValue(col.Ordinal, d)
                End If
            Next
        End Sub
    End Class

    Public Class Feature
        Inherits Row
        Implements IFeature, IFeatureBuffer, IFeatureChanges
        Private mOriginal As IGeometry
        Private mShapeChanged As Boolean


        Friend Sub New(ByVal table As Table, ByVal row As DataRow)
            MyBase.New(table, row)
            mOriginal = Shape
        End Sub

        Private ReadOnly Property ShapeIndex As Integer
            Get
                Return mRow.Table.Columns.IndexOf(DirectCast(mTable, FeatureClass).ShapeFieldName)
            End Get
        End Property

        Public Property Shape As IGeometry Implements IFeature.Shape, IFeatureBuffer.Shape
            Get
                Dim i As Integer = ShapeIndex
                If i < 0 OrElse mRow.RowState = DataRowState.Deleted Then Return Nothing
                ' A shape given without a spatial reference is in that of its class.
                Dim g As IGeometry = TryCast(mRow(i), IGeometry)
                If g IsNot Nothing AndAlso g.SpatialReference Is Nothing Then g.SpatialReference = DirectCast(mTable, FeatureClass).SpatialReference
                Return g

            End Get
            Set(ByVal value As IGeometry)
                SetValue(ShapeIndex, value)
            End Set
        End Property

        Protected Overrides Sub SetValue(ByVal Index As Integer, ByVal value As Object)
            MyBase.SetValue(Index, value)
            If Index = ShapeIndex Then mShapeChanged = True
        End Sub

        ''' <summary>Once stored (and the edit events told), the stored shape is the original one.</summary>
        Public Overrides Sub Store()
            MyBase.Store()
            mOriginal = Shape
            mShapeChanged = False
        End Sub


        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return GdbUtil.CopyGeometry(Shape)
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope
            Get
                Dim g As IGeometry = Shape
                If g Is Nothing Then Return Nothing
                Return g.Envelope
            End Get
        End Property
        Public ReadOnly Property FeatureType As esriFeatureType Implements IFeature.FeatureType
            Get
                Return DirectCast(mTable, FeatureClass).FeatureType
            End Get
        End Property
        Public ReadOnly Property ShapeChanged As Boolean Implements IFeatureChanges.ShapeChanged
            Get
                Return mShapeChanged
            End Get
        End Property
        Public ReadOnly Property OriginalShape As IGeometry Implements IFeatureChanges.OriginalShape
            Get
                Return mOriginal
            End Get
        End Property
    End Class

    ' Search, update and insert cursor over the rows of one table.
    Public Class GdbCursor
        Implements ICursor, IFeatureCursor
        Private ReadOnly mTable As Table
        Private ReadOnly mRows As List(Of DataRow)
        Private ReadOnly mInsert As Boolean
        Private mPos As Integer
        Private mCurrent As DataRow

        Friend Sub New(ByVal table As Table, ByVal rows As List(Of DataRow), ByVal insert As Boolean)
            mTable = table
            mRows = If(rows, New List(Of DataRow))
            mInsert = insert
        End Sub

        Public ReadOnly Property Fields As IFields Implements ICursor.Fields, IFeatureCursor.Fields
            Get
                Return mTable.Fields
            End Get
        End Property
        Public Function FindField(ByVal Name As String) As Integer Implements ICursor.FindField, IFeatureCursor.FindField
            Return mTable.FindField(Name)
        End Function

        Public Function NextRow() As IRow Implements ICursor.NextRow
            While mPos < mRows.Count
                mCurrent = mRows(mPos)
                mPos += 1
                If mCurrent.RowState <> DataRowState.Deleted AndAlso mCurrent.RowState <> DataRowState.Detached Then
                    Return mTable.WrapRow(mCurrent)
                End If
            End While
            mCurrent = Nothing
            Return Nothing
        End Function
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return TryCast(NextRow(), IFeature)
        End Function

        Public Function InsertRow(ByVal Buffer As IRowBuffer) As Object Implements ICursor.InsertRow
            Dim dr As DataRow = mTable.Data.NewRow()
            For i As Integer = 0 To mTable.Data.Columns.Count - 1
                If i = mTable.Data.Columns.IndexOf(mTable.OIDFieldName) Then Continue For
                Dim v As Object = Buffer.Value(i)
                dr(i) = If(v Is Nothing, DBNull.Value, v)
            Next
            mTable.AddNewRow(dr)
            mTable.Owner.Changed()
            Return mTable.RowOID(dr)
        End Function
        Public Function InsertFeature(ByVal Buffer As IFeatureBuffer) As Object Implements IFeatureCursor.InsertFeature
            Return InsertRow(Buffer)
        End Function

        Public Sub UpdateRow(ByVal Row As IRow)
            If mCurrent Is Nothing Then Throw New InvalidOperationException("No current row")
            If TypeOf Row Is Row AndAlso DirectCast(Row, Row).mRow IsNot mCurrent Then
                For i As Integer = 0 To mTable.Data.Columns.Count - 1
                    If i <> mTable.Data.Columns.IndexOf(mTable.OIDFieldName) Then mCurrent(i) = Row.Value(i)
                Next
            End If
            mTable.Owner.Changed()
        End Sub
        Public Sub UpdateFeature(ByVal Feature As IFeature) Implements IFeatureCursor.UpdateFeature
            UpdateRow(Feature)
        End Sub
        Public Sub DeleteRow()
            If mCurrent Is Nothing Then Throw New InvalidOperationException("No current row")
            mCurrent.Delete()
            mCurrent = Nothing
            mTable.Owner.Changed()
        End Sub
        Public Sub DeleteFeature()
            DeleteRow()
        End Sub
        Public Sub Flush() Implements ICursor.Flush, IFeatureCursor.Flush
            mTable.Owner.Changed()
        End Sub
    End Class

    ' ---------------------------------------------------------------- tables, feature classes

    ' A table of a workspace: wraps a DataTable whose ExtendedProperties hold the schema facts.
    Public Class Table
        Implements ITable, IDataset, IObjectClass, IClassSchemaEdit, IModelInfo, ISchemaLock, ISubtypes, IMetadata
        Friend ReadOnly Owner As Workspace
        Public ReadOnly Property Data As DataTable

        Friend Sub New(ByVal owner As Workspace, ByVal data As DataTable)
            Me.Owner = owner
            Me.Data = data
        End Sub

        Friend Function Prop(ByVal key As String) As String
            Dim v As Object = Data.ExtendedProperties(key)
            Return If(v Is Nothing, "", CStr(v))
        End Function

        ' --- IClass
        Public ReadOnly Property Fields As IFields Implements IClass.Fields
            Get
                Dim fs As New FieldsClass
                For Each c As DataColumn In Data.Columns
                    fs.AddField(GdbUtil.FieldFromColumn(c, Owner))
                Next
                Return fs
            End Get
        End Property
        Public ReadOnly Property HasOID As Boolean
            Get
                Return OIDFieldName.Length > 0
            End Get
        End Property
        Public ReadOnly Property OIDFieldName As String Implements IClass.OIDFieldName
            Get
                Return Prop(GdbUtil.PropOIDField)
            End Get
        End Property
        ''' <summary>
        ''' Both are Nothing here for every class, whereas the host gives the UID of the row class
        ''' each object class was created with, and of its extension class where one is registered;
        ''' CreateTable and CreateFeatureClass ignore the UIDs they are given.
        ''' </summary>
        Public ReadOnly Property CLSID As UID Implements IClass.CLSID
            Get
                Return Nothing
            End Get
        End Property
        Public ReadOnly Property EXTCLSID As UID Implements IClass.EXTCLSID
            Get
                Return Nothing
            End Get
        End Property
        Public Property Extension As Object Implements IClass.Extension
        Public Function FindField(ByVal Name As String) As Integer Implements IClass.FindField
            If Name Is Nothing Then Return -1
            Return Data.Columns.IndexOf(Name.Trim())
        End Function
        Public Sub AddField(ByVal Field As IField) Implements IClass.AddField
            GdbUtil.AddColumn(Data, Field)
            Owner.MarkDirty(Name)
            Owner.Changed()
        End Sub

        ' --- IObjectClass
        Public ReadOnly Property ObjectClassID As Integer
            Get
                ' This is the table's position among the DataSet's tables plus one, with system
                ' tables counted, so it changes when an earlier table is deleted, whereas the host
                ' gives each registered class a fixed ID and -1 to one that is not registered,
                ' such as a shapefile.
                Return Owner.Data.Tables.IndexOf(Data) + 1
            End Get
        End Property
        Public ReadOnly Property AliasName As String Implements IObjectClass.AliasName
            Get
                Dim a As String = Prop(GdbUtil.PropAlias)
                Return If(a.Length = 0, Data.TableName, a)
            End Get
        End Property

        ' --- rows
        Friend Function RowOID(ByVal r As DataRow) As Integer
            Dim n As String = OIDFieldName
            If n.Length = 0 Then Return -1
            Dim v As Object = If(r.RowState = DataRowState.Deleted, r(n, DataRowVersion.Original), r(n))
            Return If(TypeOf v Is DBNull, -1, CInt(v))
        End Function

        Friend Overridable Function WrapRow(ByVal r As DataRow) As Row
            Return New Row(Me, r)
        End Function

        ' Adds a detached row, giving it the next object id.
        Friend Sub AddNewRow(ByVal r As DataRow)
            Dim n As String = OIDFieldName
            If n.Length > 0 Then
                Dim max As Integer = 0
                For Each x As DataRow In Data.Rows
                    Dim v As Object = If(x.RowState = DataRowState.Deleted, x(n, DataRowVersion.Original), x(n))
                    If Not TypeOf v Is DBNull AndAlso CInt(v) > max Then max = CInt(v)
                Next
                r(n) = max + 1
            End If
            Data.Rows.Add(r)
        End Sub

        Friend Function FindRow(ByVal oid As Integer) As DataRow
            For Each r As DataRow In Data.Rows
                If r.RowState <> DataRowState.Deleted AndAlso RowOID(r) = oid Then Return r
            Next
            Return Nothing
        End Function

        ' Rows matching the filter (where clause on DataView.RowFilter, then the spatial test), in sort order.
        Friend Function SelectRows(ByVal filter As IQueryFilter, ByVal sort As String) As List(Of DataRow)
            Dim where As String = If(filter Is Nothing, "", GdbUtil.TranslateWhere(filter.WhereClause, Data))
            Dim view As New DataView(Data, where, If(sort, ""), DataViewRowState.CurrentRows)
            Dim result As New List(Of DataRow)
            Dim sf As ISpatialFilter = TryCast(filter, ISpatialFilter)
            Dim shapeIdx As Integer = -1
            If sf IsNot Nothing AndAlso sf.Geometry IsNot Nothing AndAlso TypeOf Me Is FeatureClass Then
                shapeIdx = Data.Columns.IndexOf(DirectCast(Me, FeatureClass).ShapeFieldName)
            End If
            For Each rv As DataRowView In view
                If shapeIdx >= 0 Then
                    Dim g As IGeometry = TryCast(rv.Row(shapeIdx), IGeometry)
                    If g Is Nothing OrElse Not GdbUtil.SpatialTest(sf.SpatialRel, sf.Geometry, g) Then Continue For
                End If
                result.Add(rv.Row)
            Next
            Return result
        End Function

        Public Function CreateRow() As IRow Implements ITable.CreateRow
            Dim r As DataRow = Data.NewRow()
            AddNewRow(r)
            Dim row As Row = WrapRow(r)
            row.NotStored = True
            Return row

        End Function
        ''' <summary>
        ''' A missing object id throws ArgumentException here, whereas the host's GetRow and
        ''' GetFeature throw a COMException, so a caller that catches only COMException sees the two
        ''' differently.
        ''' </summary>
        Public Function GetRow(ByVal OID As Integer) As IRow
            Dim r As DataRow = FindRow(OID)
            If r Is Nothing Then Throw New ArgumentException("No row with object id " & OID & " in " & Data.TableName)
            Return WrapRow(r)
        End Function
        Public Function CreateRowBuffer() As IRowBuffer Implements ITable.CreateRowBuffer
            Return WrapRow(Data.NewRow())
        End Function
        ''' <summary>
        ''' Recycling is ignored: each NextRow wraps its row in a new object, whereas the host's
        ''' recycling cursor hands back one object that each call refills.
        ''' </summary>
        Public Function Search(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Search
            Return New GdbCursor(Me, SelectRows(QueryFilter, Nothing), False)
        End Function
        Public Function Update(ByVal QueryFilter As IQueryFilter, ByVal Recycling As Boolean) As ICursor Implements ITable.Update
            Return New GdbCursor(Me, SelectRows(QueryFilter, Nothing), False)
        End Function
        ''' <summary>
        ''' UseBuffering is ignored: InsertRow adds each row and saves at once, so Flush only saves
        ''' again, whereas the host's buffered cursor may hold rows until its buffer fills or Flush
        ''' is called.
        ''' </summary>
        Public Function Insert(ByVal UseBuffering As Boolean) As ICursor Implements ITable.Insert
            Return New GdbCursor(Me, Nothing, True)
        End Function
        Public Function RowCount(ByVal QueryFilter As IQueryFilter) As Integer Implements ITable.RowCount
            Return SelectRows(QueryFilter, Nothing).Count
        End Function
        Public Sub DeleteSearchedRows(ByVal QueryFilter As IQueryFilter) Implements ITable.DeleteSearchedRows
            For Each r As DataRow In SelectRows(QueryFilter, Nothing)
                r.Delete()
            Next
            Owner.Changed()
        End Sub

        ' --- IDataset
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Data.TableName
            End Get
        End Property
        Public Overridable ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTTable
            End Get
        End Property
        Public Overridable ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return Owner.CategoryPrefix & " Table"
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Owner
            End Get
        End Property
        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return MakeName()
            End Get
        End Property
        Protected Overridable Function MakeName() As Object
            Return New TableName(Name, Owner.MakeWorkspaceName(), Type)
        End Function
        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Return New EnumDataset(New List(Of IDataset))
            End Get
        End Property
        Public Function CanRename() As Boolean Implements IDataset.CanRename
            Return True
        End Function
        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            Owner.RenameTable(Me, Name)
        End Sub
        Public Function CanDelete() As Boolean
            Return True
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Owner.DeleteTable(Me)
        End Sub
        Public Function CanCopy() As Boolean
            Return True
        End Function
        Public Function Copy(ByVal CopyName As String, ByVal CopyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Return DirectCast(CopyWorkspace, Workspace).CopyTableFrom(Me, CopyName)
        End Function

        ' --- schema edits
        Public Sub AlterAliasName(ByVal Name As String) Implements IClassSchemaEdit.AlterAliasName
            Data.ExtendedProperties(GdbUtil.PropAlias) = Name
            Owner.Changed()
        End Sub
        Public Sub AlterModelName(ByVal Name As String) Implements IClassSchemaEdit.AlterModelName
            ModelName = Name
        End Sub
        Public Property ModelName As String Implements IModelInfo.ModelName
            Get
                Return Prop(GdbUtil.PropModel)
            End Get
            Set(ByVal value As String)
                Data.ExtendedProperties(GdbUtil.PropModel) = value
                Owner.Changed()
            End Set
        End Property
        ''' <summary>
        ''' Empty here: no lock is taken or checked, whereas the host's call fails when another user
        ''' holds a lock that conflicts with the one asked for.
        ''' </summary>
        Public Sub ChangeSchemaLock(ByVal SchemaLock As esriSchemaLock) Implements ISchemaLock.ChangeSchemaLock
        End Sub
        ''' <summary>
        ''' No class has subtypes here, so HasSubtype is always False and DefaultSubtypeCode is
        ''' always 0, whereas the host reads both from the class's subtype definition.
        ''' </summary>
        Public ReadOnly Property HasSubtype As Boolean Implements ISubtypes.HasSubtype
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property DefaultSubtypeCode As Integer Implements ISubtypes.DefaultSubtypeCode
            Get
                Return 0
            End Get
        End Property

        ' --- metadata: an XML property set, saved as its XML text; each get returns a new copy
        Public Property Metadata As IPropertySet Implements IMetadata.Metadata
            Get
                Dim ps As New XmlPropertySet()
                Dim x As String = Prop(GdbUtil.PropMetadata)
                If x.Length > 0 Then ps.SetXml(x)
                Return ps
            End Get
            Set(ByVal value As IPropertySet)
                Dim x As XmlPropertySet = TryCast(value, XmlPropertySet)
                Data.ExtendedProperties(GdbUtil.PropMetadata) = If(x Is Nothing, "", x.GetXml())
                Owner.Changed()
            End Set
        End Property
        ''' <summary>
        ''' Empty here, so the stored metadata never picks up the dataset's properties, whereas the
        ''' host's Synchronize writes them into the metadata.
        ''' </summary>
        Public Sub Synchronize(ByVal Action As esriMetadataSyncAction, ByVal Interval As Integer) Implements IMetadata.Synchronize
        End Sub
        Public ReadOnly Property CanEditMetadata As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class FeatureClass
        Inherits Table
        Implements IFeatureClass, IGeoDataset, IGeoDatasetSchemaEdit, IFeatureClassLoad

        Friend Sub New(ByVal owner As Workspace, ByVal data As DataTable)
            MyBase.New(owner, data)
        End Sub

        Friend Overrides Function WrapRow(ByVal r As DataRow) As Row
            Return New Feature(Me, r)
        End Function

        Public Overrides ReadOnly Property Type As esriDatasetType
            Get
                Return esriDatasetType.esriDTFeatureClass
            End Get
        End Property
        Public Overrides ReadOnly Property Category As String
            Get
                Return Owner.CategoryPrefix & " Feature Class"
            End Get
        End Property
        Protected Overrides Function MakeName() As Object
            Return New FeatureClassName With {.Name = Name, .WorkspaceName = Owner.MakeWorkspaceName(), .ShapeType = ShapeType, .ShapeFieldName = ShapeFieldName}
        End Function

        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Dim s As String = Prop(GdbUtil.PropShapeType)
                Return If(s.Length = 0, CType(0, esriGeometryType), CType(CInt(s), esriGeometryType))
            End Get
        End Property
        Public ReadOnly Property FeatureType As esriFeatureType Implements IFeatureClass.FeatureType
            Get
                Dim s As String = Prop(GdbUtil.PropFeatureType)
                Return If(s.Length = 0, esriFeatureType.esriFTSimple, CType(CInt(s), esriFeatureType))
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return Prop(GdbUtil.PropShapeField)
            End Get
        End Property
        Public ReadOnly Property FeatureClassID As Integer Implements IFeatureClass.FeatureClassID
            Get
                Return ObjectClassID
            End Get
        End Property
        Public ReadOnly Property FeatureDataset As IFeatureDataset Implements IFeatureClass.FeatureDataset
            Get
                Dim n As String = Prop(GdbUtil.PropFeatureDataset)
                Return If(n.Length = 0, Nothing, Owner.OpenFeatureDataset(n))
            End Get
        End Property

        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Return DirectCast(CreateRow(), IFeature)
        End Function
        Public Function GetFeature(ByVal ID As Integer) As IFeature Implements IFeatureClass.GetFeature
            Return DirectCast(GetRow(ID), IFeature)
        End Function
        Public Function CreateFeatureBuffer() As IFeatureBuffer Implements IFeatureClass.CreateFeatureBuffer
            Return DirectCast(CreateRowBuffer(), IFeatureBuffer)
        End Function
        Public Function FeatureCount(ByVal QueryFilter As IQueryFilter) As Integer Implements IFeatureClass.FeatureCount
            Return RowCount(QueryFilter)
        End Function
        Public Shadows Function Search(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return DirectCast(MyBase.Search(Filter, Recycling), IFeatureCursor)
        End Function
        Public Shadows Function Update(ByVal Filter As IQueryFilter, ByVal Recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Update
            Return DirectCast(MyBase.Update(Filter, Recycling), IFeatureCursor)
        End Function
        Public Shadows Function Insert(ByVal UseBuffering As Boolean) As IFeatureCursor Implements IFeatureClass.Insert
            Return DirectCast(MyBase.Insert(UseBuffering), IFeatureCursor)
        End Function

        ' --- IGeoDataset: the spatial reference object (kept in memory; the feature dataset's if none set)
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Dim sr As ISpatialReference = Owner.GetSpatialReference(Name)
                If sr Is Nothing AndAlso Prop(GdbUtil.PropFeatureDataset).Length > 0 Then sr = Owner.GetSpatialReference(Prop(GdbUtil.PropFeatureDataset))
                Return sr
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope
            Get
                Return GdbUtil.ExtentOf(Shapes(), SpatialReference)
            End Get
        End Property
        Friend Iterator Function Shapes() As IEnumerable(Of IGeometry)
            Dim i As Integer = Data.Columns.IndexOf(ShapeFieldName)
            If i < 0 Then Return
            For Each r As DataRow In Data.Rows
                If r.RowState <> DataRowState.Deleted AndAlso TypeOf r(i) Is IGeometry Then Yield DirectCast(r(i), IGeometry)
            Next
        End Function
        Public ReadOnly Property CanAlterSpatialReference As Boolean Implements IGeoDatasetSchemaEdit.CanAlterSpatialReference
            Get
                Return True
            End Get
        End Property
        Public Sub AlterSpatialReference(ByVal SpatialReference As ISpatialReference) Implements IGeoDatasetSchemaEdit.AlterSpatialReference
            Owner.SetSpatialReference(Name, SpatialReference)
        End Sub
        ''' <summary>
        ''' A plain flag here with no effect on inserts, whereas in the host load-only mode puts off
        ''' index upkeep until it is turned off.
        ''' </summary>
        Public Property LoadOnlyMode As Boolean Implements IFeatureClassLoad.LoadOnlyMode
    End Class

    ' The extension object of an annotation class: its text symbols.
    ' Saved as text in the class's ExtendedProperties (GdbUtil.SymbolsToText); one object while open.
    Public Class AnnoClass
        Implements IAnnoClass, ESRI.ArcGIS.Carto.IAnnotationClassExtension
        Private ReadOnly mTable As Table
        Private mSymbols As ISymbolCollection
        Friend Sub New(ByVal table As Table)
            mTable = table
        End Sub
        Public Property SymbolCollection As ISymbolCollection Implements IAnnoClass.SymbolCollection
            Get
                If mSymbols Is Nothing Then mSymbols = GdbUtil.TextToSymbols(mTable.Prop(GdbUtil.PropAnnoSymbols))
                Return mSymbols
            End Get
            Set(ByVal value As ISymbolCollection)
                mSymbols = value
                mTable.Data.ExtendedProperties(GdbUtil.PropAnnoSymbols) = GdbUtil.SymbolsToText(value)
                mTable.Owner.Changed()
            End Set
        End Property
        Public ReadOnly Property Symbol(ByVal SymbolID As Integer) As ISymbol Implements ESRI.ArcGIS.Carto.IAnnotationClassExtension.Symbol
            Get
                Return CType(SymbolCollection, ISymbolCollection2).Symbol(SymbolID)
            End Get
        End Property
    End Class

    Public Class FeatureDataset
        Implements IFeatureDataset, IGeoDataset
        Private ReadOnly mOwner As Workspace
        Private ReadOnly mName As String

        Friend Sub New(ByVal owner As Workspace, ByVal name As String)
            mOwner = owner
            mName = name
        End Sub
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTFeatureDataset
            End Get
        End Property
        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return mOwner.CategoryPrefix & " Feature Dataset"
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return mOwner
            End Get
        End Property
        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return CObj(New TableName(mName, mOwner.MakeWorkspaceName(), esriDatasetType.esriDTFeatureDataset))
            End Get
        End Property
        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Dim l As New List(Of IDataset)
                For Each t As Table In mOwner.AllTables()
                    If t.Prop(GdbUtil.PropFeatureDataset) = mName Then l.Add(t)
                Next
                Return New EnumDataset(l)
            End Get
        End Property
        ''' <summary>
        ''' CanRename and CanDelete are False and Rename and Delete throw NotImplementedException
        ''' here, whereas the host can rename and delete a feature dataset together with the feature
        ''' classes in it.
        ''' </summary>
        Public Function CanRename() As Boolean Implements IDataset.CanRename
            Return False
        End Function
        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            Throw New NotImplementedException("FeatureDataset.Rename")
        End Sub
        Public Function CanDelete() As Boolean
            Return False
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Throw New NotImplementedException("FeatureDataset.Delete")
        End Sub
        Public Function CanCopy() As Boolean
            Return False
        End Function
        Public Function Copy(ByVal CopyName As String, ByVal CopyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Throw New NotImplementedException("FeatureDataset.Copy")
        End Function
        Public Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass Implements IFeatureDataset.CreateFeatureClass
            Return mOwner.CreateClass(Name, Fields, FeatureType, ShapeFieldName, mName)
        End Function
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return mOwner.GetSpatialReference(mName)
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope
            Get
                Dim l As New List(Of IGeometry)
                For Each t As Table In mOwner.AllTables()
                    If t.Prop(GdbUtil.PropFeatureDataset) = mName AndAlso TypeOf t Is FeatureClass Then l.AddRange(DirectCast(t, FeatureClass).Shapes())
                Next
                Return GdbUtil.ExtentOf(l, SpatialReference)
            End Get
        End Property
    End Class

    Public Class EnumDataset
        Implements IEnumDataset
        Private ReadOnly mItems As List(Of IDataset)
        Private mPos As Integer
        Public Sub New(ByVal items As IEnumerable(Of IDataset))
            mItems = New List(Of IDataset)(items)
        End Sub
        Public Function [Next]() As IDataset Implements IEnumDataset.Next
            If mPos >= mItems.Count Then Return Nothing
            mPos += 1
            Return mItems(mPos - 1)
        End Function
        Public Sub Reset() Implements IEnumDataset.Reset
            mPos = 0
        End Sub
    End Class

    ' ---------------------------------------------------------------- names

    ' Name object of a table or feature dataset. (Implements esriSystem.IName once that has members.)
    Public Class TableName
        Implements IDatasetName, IName, IMetadata
        Public Sub New()
        End Sub
        Friend Sub New(ByVal name As String, ByVal ws As IWorkspaceName, ByVal type As esriDatasetType)
            Me.Name = name
            WorkspaceName = ws
            mType = type
        End Sub
        Protected mType As esriDatasetType = esriDatasetType.esriDTTable
        Public Property Name As String Implements IDatasetName.Name
        Public Property WorkspaceName As IWorkspaceName Implements IDatasetName.WorkspaceName
        Public ReadOnly Property Type As esriDatasetType
            Get
                Return mType
            End Get
        End Property
        Public Overridable Function Open() As Object Implements IName.Open
            Dim ws As Workspace = DirectCast(DirectCast(WorkspaceName, WorkspaceName).Open(), Workspace)
            Select Case mType
                Case esriDatasetType.esriDTFeatureDataset : Return ws.OpenFeatureDataset(Name)
                Case esriDatasetType.esriDTFeatureClass : Return ws.OpenFeatureClass(Name)
                Case Else : Return ws.OpenTable(Name)
            End Select
        End Function
        ' --- IMetadata: that of the named table
        Public Property Metadata As IPropertySet Implements IMetadata.Metadata
            Get
                Return DirectCast(Open(), IMetadata).Metadata
            End Get
            Set(ByVal value As IPropertySet)
                DirectCast(Open(), IMetadata).Metadata = value
            End Set
        End Property
        Public Sub Synchronize(ByVal Action As esriMetadataSyncAction, ByVal Interval As Integer) Implements IMetadata.Synchronize
            DirectCast(Open(), IMetadata).Synchronize(Action, Interval)
        End Sub
    End Class

    Public Class FeatureClassName
        Inherits TableName
        Implements IFeatureClassName
        Public Sub New()
            mType = esriDatasetType.esriDTFeatureClass
        End Sub
        Public Property FeatureDatasetName As IDatasetName
        Public Property ShapeType As esriGeometryType
        Public Property ShapeFieldName As String = "SHAPE"
    End Class

    ' Name object of a workspace. (Implements esriSystem.IName once that has members.)
    Public Class WorkspaceName
        Implements IWorkspaceName, IName
        Public Property PathName As String = "" Implements IWorkspaceName.PathName
        Public Property WorkspaceFactoryProgID As String = "" Implements IWorkspaceName.WorkspaceFactoryProgID

        ' A property set with DATABASE = PathName (esriSystem.PropertySet, filled late-bound).
        Public Property ConnectionProperties As IPropertySet Implements IWorkspaceName.ConnectionProperties
            Get
                If mProps IsNot Nothing Then Return mProps
                Dim ps As Object = New PropertySet()
                ps.SetProperty("DATABASE", PathName)
                Return ps
            End Get
            Set(ByVal value As IPropertySet)
                mProps = value
            End Set
        End Property
        Private mProps As IPropertySet

        Public ReadOnly Property WorkspaceFactory As IWorkspaceFactory
            Get
                Return GdbUtil.FactoryFromProgID(WorkspaceFactoryProgID)
            End Get
        End Property
        Public Function Open() As Object Implements IName.Open
            Return WorkspaceFactory.OpenFromFile(PathName, 0)
        End Function
    End Class

    ' ---------------------------------------------------------------- workspace

    Public Enum GdbWorkspaceKind
        PersonalGeodatabase
        FileGeodatabase
        Shapefiles
    End Enum

    ' A workspace: a DataSet with the schema facts in ExtendedProperties, saved as DataSet XML.
    ' Personal geodatabase X.mdb = that file; file geodatabase X.gdb = a folder holding it.
    Public Class Workspace
        Implements IWorkspace, IFeatureWorkspace, IWorkspaceDomains, IWorkspaceEdit, ITransactions, IDatabaseCompact, IWorkspaceProperties, IDataset

        Public ReadOnly Property Data As DataSet
        Public ReadOnly Property Kind As GdbWorkspaceKind
        Private ReadOnly mPath As String
        Private ReadOnly mFactory As IWorkspaceFactory
        Private ReadOnly mTables As New Dictionary(Of DataTable, Table)
        Private ReadOnly mDomains As New List(Of IDomain)
        Private ReadOnly mSpatialRefs As New Dictionary(Of String, ISpatialReference)(StringComparer.OrdinalIgnoreCase)
        Private mEditing As Boolean
        Private mLoading As Boolean
        Private ReadOnly mDirty As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        ' A table whose file must be written whole at the next save (shapefiles: new schema or system).
        Friend Sub MarkDirty(ByVal name As String)
            If Kind = GdbWorkspaceKind.Shapefiles Then mDirty.Add(name)
        End Sub

        Friend Sub New(ByVal path As String, ByVal kind As GdbWorkspaceKind, ByVal factory As IWorkspaceFactory)
            mPath = path
            Me.Kind = kind
            mFactory = factory
            Data = New DataSet(IO.Path.GetFileNameWithoutExtension(path))
        End Sub

        ' File that holds the DataSet XML.
        Public ReadOnly Property DataFile As String
            Get
                Select Case Kind
                    Case GdbWorkspaceKind.FileGeodatabase : Return IO.Path.Combine(mPath, GdbUtil.FileGdbDataFile)
                    Case GdbWorkspaceKind.PersonalGeodatabase : Return mPath
                    Case Else : Return Nothing
                End Select
            End Get
        End Property

        Friend ReadOnly Property CategoryPrefix As String
            Get
                Select Case Kind
                    Case GdbWorkspaceKind.FileGeodatabase : Return "File Geodatabase"
                    Case GdbWorkspaceKind.PersonalGeodatabase : Return "Personal Geodatabase"
                    Case Else : Return "Shapefile"
                End Select
            End Get
        End Property

        ' --- load / save
        Friend Sub Load()
            mLoading = True
            Try
                If Kind = GdbWorkspaceKind.Shapefiles Then
                    Data.Tables.Clear()
                    mSpatialRefs.Clear()
                    mTables.Clear()
                    For Each f As String In Directory.GetFiles(mPath, "*.shp")
                        Data.Tables.Add(DataSourcesFile.ShapefileIO.Read(f))
                    Next
                    Data.AcceptChanges()
                    Return
                End If
                mSpatialRefs.Clear()
                mTables.Clear()
                GdbUtil.ReadDataSet(Data, DataFile, Function(dt) DirectCast(Wrap(dt), FeatureClass).SpatialReference)
                mDomains.Clear()
                mDomains.AddRange(GdbUtil.ReadDomains(Data))
            Finally
                mLoading = False
            End Try
        End Sub

        Public Sub Save()
            If Kind = GdbWorkspaceKind.Shapefiles Then
                ' each new or changed shapefile is written whole
                For Each t As Table In AllTables()
                    If TypeOf t Is FeatureClass AndAlso (mDirty.Contains(t.Name) OrElse t.Data.GetChanges() IsNot Nothing) Then
                        DataSourcesFile.ShapefileIO.Write(DirectCast(t, FeatureClass), mPath)
                    End If
                Next
                mDirty.Clear()
                Data.AcceptChanges()
                Return
            End If
            Data.AcceptChanges()
            GdbUtil.WriteDataSet(Data, mDomains, DataFile)
        End Sub

        ' Called after every change: outside an edit session changes are written at once.
        Friend Sub Changed()
            If mLoading OrElse mEditing OrElse mInTransaction Then Return
            Save()
        End Sub

        Friend Function AllTables() As List(Of Table)
            Dim l As New List(Of Table)
            For Each dt As DataTable In Data.Tables
                If Not GdbUtil.IsSystemTable(dt) Then l.Add(Wrap(dt))
            Next
            Return l
        End Function

        Friend Function Wrap(ByVal dt As DataTable) As Table
            Dim t As Table = Nothing
            If Not mTables.TryGetValue(dt, t) Then
                If CStr(dt.ExtendedProperties(GdbUtil.PropKind)) = "FeatureClass" Then
                    t = New FeatureClass(Me, dt)
                Else
                    t = New Table(Me, dt)
                End If
                If CStr(dt.ExtendedProperties(GdbUtil.PropFeatureType)) = CStr(CInt(esriFeatureType.esriFTAnnotation)) Then
                    t.Extension = New AnnoClass(t)
                End If
                mTables(dt) = t
            End If
            Return t
        End Function

        Friend ReadOnly Property FeatureDatasetNames As List(Of String)
            Get
                Dim s As String = CStr(Data.ExtendedProperties(GdbUtil.PropFeatureDatasets))
                Dim l As New List(Of String)
                If Not String.IsNullOrEmpty(s) Then l.AddRange(s.Split("|"c))
                Return l
            End Get
        End Property

        ' Spatial references by table or feature dataset name: saved as text (GdbUtil.SpatialRefToText) in
        ' the table's or the DataSet's ExtendedProperties; one object per name while the workspace is open.
        Friend Function GetSpatialReference(ByVal name As String) As ISpatialReference
            Dim sr As ISpatialReference = Nothing
            If mSpatialRefs.TryGetValue(name, sr) Then Return sr
            Dim s As String
            If Data.Tables.Contains(name) AndAlso Not FeatureDatasetNames.Contains(name) Then
                s = CStr(Data.Tables(name).ExtendedProperties(GdbUtil.PropSpatialRef))
            Else
                s = CStr(Data.ExtendedProperties(GdbUtil.DatasetSpatialRefKey(name)))
            End If
            sr = GdbUtil.TextToSpatialRef(s)
            mSpatialRefs(name) = sr
            Return sr
        End Function
        Friend Sub SetSpatialReference(ByVal name As String, ByVal sr As ISpatialReference)
            mSpatialRefs(name) = sr
            If Data.Tables.Contains(name) AndAlso Not FeatureDatasetNames.Contains(name) Then
                Data.Tables(name).ExtendedProperties(GdbUtil.PropSpatialRef) = GdbUtil.SpatialRefToText(sr)
                MarkDirty(name)
            Else
                Data.ExtendedProperties(GdbUtil.DatasetSpatialRefKey(name)) = GdbUtil.SpatialRefToText(sr)
            End If
            ' geometries already stored take the new system
            If Data.Tables.Contains(name) Then
                Dim t As Table = Wrap(Data.Tables(name))
                If TypeOf t Is FeatureClass Then
                    Dim i As Integer = t.Data.Columns.IndexOf(DirectCast(t, FeatureClass).ShapeFieldName)
                    If i >= 0 Then
                        For Each r As DataRow In t.Data.Rows
                            If r.RowState <> DataRowState.Deleted AndAlso TypeOf r(i) Is IGeometry Then DirectCast(r(i), IGeometry).SpatialReference = sr
                        Next
                    End If
                End If
            End If
            Changed()
        End Sub

        Friend Function MakeWorkspaceName() As WorkspaceName
            Return New WorkspaceName With {.PathName = mPath, .WorkspaceFactoryProgID = GdbUtil.ProgIDOf(mFactory)}
        End Function

        ' --- IWorkspace
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return mPath
            End Get
        End Property
        Public ReadOnly Property ConnectionProperties As IPropertySet Implements IWorkspace.ConnectionProperties
            Get
                Return MakeWorkspaceName().ConnectionProperties
            End Get
        End Property
        Public ReadOnly Property WorkspaceFactory As IWorkspaceFactory Implements IWorkspace.WorkspaceFactory
            Get
                Return mFactory
            End Get
        End Property
        Public ReadOnly Property IsDirectory As Boolean
            Get
                Return Kind <> GdbWorkspaceKind.PersonalGeodatabase
            End Get
        End Property
        Public ReadOnly Property Datasets(ByVal DatasetType As esriDatasetType) As IEnumDataset Implements IWorkspace.Datasets
            Get
                Dim l As New List(Of IDataset)
                If DatasetType = esriDatasetType.esriDTAny OrElse DatasetType = esriDatasetType.esriDTFeatureDataset Then
                    For Each n As String In FeatureDatasetNames
                        l.Add(OpenFeatureDataset(n))
                    Next
                End If
                For Each t As Table In AllTables()
                    If t.Prop(GdbUtil.PropFeatureDataset).Length > 0 Then Continue For
                    If DatasetType = esriDatasetType.esriDTAny OrElse t.Type = DatasetType Then l.Add(t)
                Next
                Return New EnumDataset(l)
            End Get
        End Property

        ' --- IFeatureWorkspace
        Private Function FindTable(ByVal name As String) As DataTable
            Dim i As Integer = Data.Tables.IndexOf(name)
            If i < 0 OrElse GdbUtil.IsSystemTable(Data.Tables(i)) Then
                Throw New System.Runtime.InteropServices.COMException("The table was not found: " & name, &H80040351)
            End If
            Return Data.Tables(i)
        End Function
        Public Function OpenTable(ByVal Name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Return Wrap(FindTable(Name))
        End Function
        Public Function OpenFeatureClass(ByVal Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Dim t As Table = Wrap(FindTable(Name))
            If Not TypeOf t Is FeatureClass Then Throw New System.Runtime.InteropServices.COMException("Not a feature class: " & Name)
            Return DirectCast(t, FeatureClass)
        End Function
        Private ReadOnly mFeatureDatasets As New Dictionary(Of String, FeatureDataset)(StringComparer.OrdinalIgnoreCase)
        Public Function OpenFeatureDataset(ByVal Name As String) As IFeatureDataset Implements IFeatureWorkspace.OpenFeatureDataset
            Dim n As String = FeatureDatasetNames.Find(Function(x) String.Equals(x, Name, StringComparison.OrdinalIgnoreCase))
            If n Is Nothing Then Throw New System.Runtime.InteropServices.COMException("The feature dataset was not found: " & Name)
            Dim fd As FeatureDataset = Nothing
            If Not mFeatureDatasets.TryGetValue(n, fd) Then
                fd = New FeatureDataset(Me, n)
                mFeatureDatasets(n) = fd
            End If
            Return fd
        End Function
        Public Function CreateTable(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal ConfigKeyword As String) As ITable Implements IFeatureWorkspace.CreateTable
            Return CreateClass(Name, Fields, Nothing, Nothing, "")
        End Function
        Public Function CreateFeatureClass(ByVal Name As String, ByVal Fields As IFields, ByVal CLSID As UID, ByVal EXTCLSID As UID, ByVal FeatureType As esriFeatureType, ByVal ShapeFieldName As String, ByVal ConfigKeyword As String) As IFeatureClass
            Return DirectCast(CreateClass(Name, Fields, FeatureType, ShapeFieldName, ""), IFeatureClass)
        End Function
        Public Function CreateFeatureDataset(ByVal Name As String, ByVal SpatialReference As ISpatialReference) As IFeatureDataset Implements IFeatureWorkspace.CreateFeatureDataset
            Dim l As List(Of String) = FeatureDatasetNames
            If l.Exists(Function(x) String.Equals(x, Name, StringComparison.OrdinalIgnoreCase)) Then
                Throw New System.Runtime.InteropServices.COMException("Feature dataset already exists: " & Name)
            End If
            l.Add(Name)
            Data.ExtendedProperties(GdbUtil.PropFeatureDatasets) = String.Join("|", l)
            SetSpatialReference(Name, SpatialReference)
            Return OpenFeatureDataset(Name)
        End Function

        ' Creates a table (featureType Nothing) or a feature class from the fields.
        Friend Function CreateClass(ByVal name As String, ByVal fields As IFields, ByVal featureType As Object, ByVal shapeFieldName As String, ByVal featureDataset As String) As Table
            If Data.Tables.Contains(name) Then Throw New System.Runtime.InteropServices.COMException("Table already exists: " & name)
            Dim dt As New DataTable(name)
            Dim sr As ISpatialReference = Nothing
            Dim shapeType As Integer = 0
            For i As Integer = 0 To fields.FieldCount - 1
                Dim f As IField = fields.Field(i)
                If f Is Nothing Then Continue For
                GdbUtil.AddColumn(dt, f)
                If f.Type = esriFieldType.esriFieldTypeOID Then dt.ExtendedProperties(GdbUtil.PropOIDField) = f.Name
                If f.Type = esriFieldType.esriFieldTypeGeometry AndAlso f.GeometryDef IsNot Nothing Then
                    sr = f.GeometryDef.SpatialReference
                    shapeType = CInt(f.GeometryDef.GeometryType)
                End If
            Next
            If featureType IsNot Nothing Then
                dt.ExtendedProperties(GdbUtil.PropKind) = "FeatureClass"
                dt.ExtendedProperties(GdbUtil.PropFeatureType) = CStr(CInt(featureType))
                dt.ExtendedProperties(GdbUtil.PropShapeField) = shapeFieldName
                dt.ExtendedProperties(GdbUtil.PropShapeType) = CStr(shapeType)
                If sr Is Nothing AndAlso featureDataset.Length > 0 Then sr = GetSpatialReference(featureDataset)
                dt.ExtendedProperties(GdbUtil.PropSpatialRef) = GdbUtil.SpatialRefToText(sr)
                mSpatialRefs(name) = sr
            Else
                dt.ExtendedProperties(GdbUtil.PropKind) = "Table"
            End If
            dt.ExtendedProperties(GdbUtil.PropFeatureDataset) = featureDataset
            dt.ExtendedProperties(GdbUtil.PropAlias) = name
            Data.Tables.Add(dt)
            MarkDirty(name)
            Changed()
            Return Wrap(dt)
        End Function

        Friend Function CopyTableFrom(ByVal source As Table, ByVal name As String) As Table
            Dim dt As DataTable = source.Data.Copy()
            dt.TableName = name
            dt.ExtendedProperties(GdbUtil.PropFeatureDataset) = ""
            Data.Tables.Add(dt)
            MarkDirty(name)
            If TypeOf source Is FeatureClass Then
                SetSpatialReference(name, DirectCast(source, FeatureClass).SpatialReference)
            Else
                Changed()
            End If
            Return Wrap(dt)
        End Function

        Friend Sub RenameTable(ByVal t As Table, ByVal name As String)
            Dim sr As ISpatialReference = GetSpatialReference(t.Name)
            mSpatialRefs.Remove(t.Name)
            If Kind = GdbWorkspaceKind.Shapefiles Then DataSourcesFile.ShapefileIO.Rename(mPath, t.Name, name)
            If mDirty.Remove(t.Name) Then mDirty.Add(name)
            t.Data.TableName = name
            t.Data.ExtendedProperties(GdbUtil.PropAlias) = name
            mSpatialRefs(name) = sr
            Changed()
        End Sub

        Friend Sub DeleteTable(ByVal t As Table)
            mSpatialRefs.Remove(t.Name)
            mDirty.Remove(t.Name)
            If Kind = GdbWorkspaceKind.Shapefiles Then DataSourcesFile.ShapefileIO.Remove(mPath, t.Name)
            Data.Tables.Remove(t.Data)
            mTables.Remove(t.Data)
            Changed()
        End Sub

        ' --- IWorkspaceDomains
        Public ReadOnly Property Domains As IEnumDomain Implements IWorkspaceDomains.Domains
            Get
                Return New EnumDomain(mDomains)
            End Get
        End Property
        Public ReadOnly Property DomainByName(ByVal DomainName As String) As IDomain Implements IWorkspaceDomains.DomainByName
            Get
                Return mDomains.Find(Function(d) String.Equals(d.Name, DomainName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public Function AddDomain(ByVal Domain As IDomain) As Integer Implements IWorkspaceDomains.AddDomain
            If DomainByName(Domain.Name) IsNot Nothing Then Throw New System.Runtime.InteropServices.COMException("Domain already exists: " & Domain.Name)
            mDomains.Add(Domain)
            Changed()
            Return mDomains.Count - 1
        End Function

        ' --- IWorkspaceEdit: RejectChanges undoes an edit session that is not saved
        Public Sub StartEditing(ByVal WithUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            ' WithUndoRedo is ignored and StopEditOperation drops the snapshot, so only the
            ' operation still open can be undone, through AbortEditOperation, whereas the host
            ' with undo/redo keeps each finished operation for undo and redo.
            Data.AcceptChanges()
            mEditing = True
        End Sub
        Public Sub StopEditing(ByVal SaveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            mEditing = False
            If SaveEdits Then Save() Else Data.RejectChanges()
        End Sub
        ' The rows of every table when the edit operation began, with their values (Nothing for
        ' a row already deleted): what AbortEditOperation goes back to.
        Private mOperation As Dictionary(Of DataRow, Object())
        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
            mOperation = New Dictionary(Of DataRow, Object())
            For Each dt As DataTable In Data.Tables
                For Each r As DataRow In dt.Rows
                    mOperation(r) = If(r.RowState = DataRowState.Deleted, Nothing, r.ItemArray)
                Next
            Next
        End Sub
        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
            mOperation = Nothing
        End Sub
        ''' <summary>Undoes the operation: rows added since it began go, rows deleted come back, changed values are set back.</summary>
        Public Sub AbortEditOperation()
            If mOperation Is Nothing Then Return
            For Each dt As DataTable In Data.Tables
                For Each r As DataRow In dt.Rows.Cast(Of DataRow)().ToList()
                    Dim before As Object() = Nothing
                    If Not mOperation.TryGetValue(r, before) Then
                        dt.Rows.Remove(r)
                    ElseIf before IsNot Nothing Then
                        If r.RowState = DataRowState.Deleted Then r.RejectChanges()
                        If Not r.ItemArray.SequenceEqual(before) Then r.ItemArray = before
                    End If
                Next
            Next
            ' A row added earlier in the session and deleted in the operation has left its table.
            For Each kv In mOperation
                If kv.Key.RowState = DataRowState.Detached AndAlso kv.Value IsNot Nothing Then
                    kv.Key.Table.Rows.Add(kv.Key)
                    kv.Key.ItemArray = kv.Value
                End If
            Next
            mOperation = Nothing
            Changed()
        End Sub

        Public Function IsBeingEdited() As Boolean Implements IWorkspaceEdit.IsBeingEdited
            Return mEditing
        End Function

        ' --- ITransactions
        Private mInTransaction As Boolean
        Public Sub StartTransaction() Implements ITransactions.StartTransaction
            mInTransaction = True
        End Sub
        Public Sub CommitTransaction() Implements ITransactions.CommitTransaction
            mInTransaction = False
            Changed()
        End Sub
        ''' <summary>
        ''' Only the flag is cleared: changes made during the transaction stay in the DataSet and
        ''' are written at the next save, whereas the host's AbortTransaction rolls them back.
        ''' </summary>
        Public Sub AbortTransaction() Implements ITransactions.AbortTransaction
            mInTransaction = False
        End Sub
        Public Function InTransaction() As Boolean Implements ITransactions.InTransaction
            Return mInTransaction
        End Function

        ' --- IDatabaseCompact: rewriting the file is all there is to compact
        Public Function CanCompact() As Boolean Implements IDatabaseCompact.CanCompact
            Return Kind <> GdbWorkspaceKind.Shapefiles AndAlso Not mEditing
        End Function
        Public Sub Compact() Implements IDatabaseCompact.Compact
            Save()
        End Sub

        ' --- IWorkspaceProperties: 1 = can edit, 2 = is read-only
        Public ReadOnly Property [Property](ByVal PropertyGroup As esriWorkspacePropertyGroupType, ByVal PropertyType As Integer) As IWorkspaceProperty Implements IWorkspaceProperties.Property
            Get
                Dim ro As Boolean = False
                Dim f As String = DataFile
                If f IsNot Nothing AndAlso File.Exists(f) Then ro = (File.GetAttributes(f) And FileAttributes.ReadOnly) <> 0
                Select Case PropertyType
                    Case 1 : Return New WorkspaceProperty(True, Not ro)
                    Case 2 : Return New WorkspaceProperty(True, ro)
                    Case Else : Return New WorkspaceProperty(False, Nothing)
                End Select
            End Get
        End Property

        ' --- IDataset
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileName(mPath)
            End Get
        End Property
        Public ReadOnly Property Type As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTAny
            End Get
        End Property
        Public ReadOnly Property Category As String Implements IDataset.Category
            Get
                Return CategoryPrefix
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property
        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return CObj(MakeWorkspaceName())
            End Get
        End Property
        Public ReadOnly Property Subsets As IEnumDataset Implements IDataset.Subsets
            Get
                Return Datasets(esriDatasetType.esriDTAny)
            End Get
        End Property
        Public Function CanRename() As Boolean Implements IDataset.CanRename
            Return False
        End Function
        Public Sub Rename(ByVal Name As String) Implements IDataset.Rename
            Throw New NotImplementedException("Workspace.Rename")
        End Sub
        Public Function CanDelete() As Boolean
            Return False
        End Function
        Public Sub Delete() Implements IDataset.Delete
            Throw New NotImplementedException("Workspace.Delete")
        End Sub
        Public Function CanCopy() As Boolean
            Return False
        End Function
        Public Function Copy(ByVal CopyName As String, ByVal CopyWorkspace As IWorkspace) As IDataset Implements IDataset.Copy
            Throw New NotImplementedException("Workspace.Copy")
        End Function
    End Class

    Public Class WorkspaceProperty
        Implements IWorkspaceProperty
        Public Sub New(ByVal supported As Boolean, ByVal value As Object)
            IsSupported = supported
            PropertyValue = value
        End Sub
        Public ReadOnly Property IsSupported As Boolean Implements IWorkspaceProperty.IsSupported
        Public ReadOnly Property PropertyValue As Object Implements IWorkspaceProperty.PropertyValue
    End Class

    ' Shared work of the three workspace factories. One Workspace object per path, as the host does.
    Public MustInherit Class WorkspaceFactoryBase
        Implements IWorkspaceFactory
        Private Shared ReadOnly sOpen As New Dictionary(Of String, Workspace)(StringComparer.OrdinalIgnoreCase)

        Friend MustOverride ReadOnly Property Kind As GdbWorkspaceKind
        Friend MustOverride ReadOnly Property ProgID As String
        Protected MustOverride ReadOnly Property Extension As String
        Public MustOverride ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String Implements IWorkspaceFactory.WorkspaceDescription

        Public Function Create(ByVal Path As String, ByVal Name As String, ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspaceName Implements IWorkspaceFactory.Create
            Dim full As String = IO.Path.Combine(Path, Name)
            If Extension.Length > 0 AndAlso Not full.EndsWith(Extension, StringComparison.OrdinalIgnoreCase) Then full &= Extension
            ' ConnectionProperties and hWnd are ignored, and a geodatabase already at that path is
            ' overwritten with an empty one, whereas the host's Create fails when the workspace
            ' already exists.
            Dim ws As New Workspace(full, Kind, Me)
            Select Case Kind
                Case GdbWorkspaceKind.FileGeodatabase
                    Directory.CreateDirectory(full)
                    ws.Save()
                Case GdbWorkspaceKind.PersonalGeodatabase
                    ws.Save()
                Case Else
                    Directory.CreateDirectory(full)
            End Select
            SyncLock sOpen
                sOpen.Remove(IO.Path.GetFullPath(full).TrimEnd(IO.Path.DirectorySeparatorChar, "\"c))
            End SyncLock
            Return New WorkspaceName With {.PathName = full, .WorkspaceFactoryProgID = ProgID}
        End Function

        Public Function Open(ByVal ConnectionProperties As IPropertySet, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.Open
            Dim path As Object = CObj(ConnectionProperties).GetProperty("DATABASE")
            Return OpenFromFile(CStr(path), hWnd)
        End Function

        Public Function OpenFromFile(ByVal FileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            If Not IsWorkspace(FileName) Then Throw New System.Runtime.InteropServices.COMException("Not a workspace: " & FileName)
            Dim key As String = IO.Path.GetFullPath(FileName).TrimEnd(IO.Path.DirectorySeparatorChar, "\"c)
            SyncLock sOpen
                Dim ws As Workspace = Nothing
                If Not sOpen.TryGetValue(key, ws) Then
                    ' The folder's path without the separator it may end with ("...\ShapeTemplates\").
                    ws = New Workspace(key, Kind, Me)
                    ws.Load()
                    sOpen(key) = ws
                End If
                Return ws
            End SyncLock
        End Function

        Public Function IsWorkspace(ByVal FileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            If String.IsNullOrEmpty(FileName) Then Return False
            Select Case Kind
                ' Any existing file counts as a personal geodatabase here, whereas the host checks
                ' that the file holds one.
                Case GdbWorkspaceKind.PersonalGeodatabase : Return File.Exists(FileName)
                Case GdbWorkspaceKind.FileGeodatabase : Return File.Exists(IO.Path.Combine(FileName, GdbUtil.FileGdbDataFile))
                Case Else : Return Directory.Exists(FileName)
            End Select
        End Function
    End Class

    ' ---------------------------------------------------------------- helpers

    ' Schema facts in the DataSet (written as msprop: attributes by WriteXml with the schema):
    '   DataSet:    GdbFeatureDatasets = "incident|history" (names joined with |)
    '   DataTable:  GdbKind = Table|FeatureClass, GdbFeatureDataset, GdbAlias, GdbModel, GdbOIDField,
    '               GdbShapeField, GdbShapeType (esriGeometryType), GdbFeatureType (esriFeatureType)
    '   DataColumn: GdbFieldType (esriFieldType), GdbLength, GdbDomain, GdbDefault, GdbEditable; Caption = alias
    '   Table GDB_Domains: DomainName, Description, FieldType, Code, CodeName (one row per coded value)
    '   Shape column: geometry objects in memory, WKT text in the file.
    Friend Module GdbUtil
        Public Const PropKind As String = "GdbKind"
        Public Const PropFeatureDataset As String = "GdbFeatureDataset"
        Public Const PropFeatureDatasets As String = "GdbFeatureDatasets"
        Public Const PropAlias As String = "GdbAlias"
        Public Const PropModel As String = "GdbModel"
        Public Const PropFeatureType As String = "GdbFeatureType"
        Public Const PropShapeType As String = "GdbShapeType"
        Public Const PropShapeField As String = "GdbShapeField"
        Public Const PropOIDField As String = "GdbOIDField"
        Public Const PropFieldType As String = "GdbFieldType"
        Public Const PropLength As String = "GdbLength"
        Public Const PropDomain As String = "GdbDomain"
        Public Const PropDefault As String = "GdbDefault"
        Public Const PropEditable As String = "GdbEditable"
        Public Const DomainsTable As String = "GDB_Domains"
        Public Const FileGdbDataFile As String = "gdb.xml"
        Public Const PropSpatialRef As String = "GdbSpatialRef"
        Public Const PropMetadata As String = "GdbMetadata"
        Public Const PropAnnoSymbols As String = "GdbAnnoSymbols"

        ' Dataset-level key of a feature dataset's spatial reference.
        Public Function DatasetSpatialRefKey(ByVal name As String) As String
            Return PropSpatialRef & "_" & Xml.XmlConvert.EncodeLocalName(name)
        End Function


        Public Function IsSystemTable(ByVal dt As DataTable) As Boolean
            Return dt.TableName.StartsWith("GDB_", StringComparison.OrdinalIgnoreCase)
        End Function

        Public Function AsTable(ByVal t As ITable) As Table
            If TypeOf t Is Table Then Return DirectCast(t, Table)
            Throw New NotImplementedException("Table source of type " & If(t Is Nothing, "Nothing", t.GetType().Name))
        End Function

        Public Function ColumnType(ByVal t As esriFieldType) As Type
            Select Case t
                Case esriFieldType.esriFieldTypeSmallInteger : Return GetType(Short)
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeOID : Return GetType(Integer)
                Case esriFieldType.esriFieldTypeSingle : Return GetType(Single)
                Case esriFieldType.esriFieldTypeDouble : Return GetType(Double)
                Case esriFieldType.esriFieldTypeDate : Return GetType(DateTime)
                Case esriFieldType.esriFieldTypeBlob : Return GetType(Byte())
                Case esriFieldType.esriFieldTypeGeometry : Return GetType(Object)
                Case Else : Return GetType(String)
            End Select
        End Function

        Public Sub AddColumn(ByVal dt As DataTable, ByVal f As IField)
            Dim c As New DataColumn(f.Name, ColumnType(f.Type))
            c.Caption = f.AliasName
            c.AllowDBNull = True
            c.ExtendedProperties(PropFieldType) = CStr(CInt(f.Type))
            If f.Type = esriFieldType.esriFieldTypeString Then c.ExtendedProperties(PropLength) = CStr(FieldLength(f))
            If Not f.Editable Then c.ExtendedProperties(PropEditable) = "False"
            If f.Domain IsNot Nothing Then c.ExtendedProperties(PropDomain) = f.Domain.Name
            If f.DefaultValue IsNot Nothing AndAlso Not TypeOf f.DefaultValue Is DBNull Then c.ExtendedProperties(PropDefault) = Convert.ToString(f.DefaultValue, Globalization.CultureInfo.InvariantCulture)
            dt.Columns.Add(c)
        End Sub

        Public Function FieldFromColumn(ByVal c As DataColumn, ByVal ws As Workspace) As FieldClass
            Dim f As New FieldClass
            f.Name = c.ColumnName
            f.AliasName = c.Caption
            Dim t As Object = c.ExtendedProperties(PropFieldType)
            f.Type = If(t Is Nothing, esriFieldType.esriFieldTypeString, CType(CInt(t), esriFieldType))
            Dim l As Object = c.ExtendedProperties(PropLength)
            If l IsNot Nothing Then f.Length = CInt(l)
            Dim e As Object = c.ExtendedProperties(PropEditable)
            f.Editable = f.Type <> esriFieldType.esriFieldTypeOID AndAlso (e Is Nothing OrElse CBool(e))
            Dim d As Object = c.ExtendedProperties(PropDomain)
            If d IsNot Nothing AndAlso ws IsNot Nothing Then f.Domain = ws.DomainByName(CStr(d))
            Dim dv As Object = c.ExtendedProperties(PropDefault)
            If dv IsNot Nothing AndAlso c.DataType IsNot GetType(String) AndAlso c.DataType IsNot GetType(Object) AndAlso CStr(dv).Length > 0 Then
                Try
                    dv = Convert.ChangeType(CStr(dv), c.DataType, Globalization.CultureInfo.InvariantCulture)
                Catch ex As FormatException
                End Try
            End If
            f.DefaultValue = dv
            If f.Type = esriFieldType.esriFieldTypeGeometry Then
                Dim t2 As DataTable = c.Table
                Dim gd As New GeometryDefClass
                Dim st As Object = t2.ExtendedProperties(PropShapeType)
                If st IsNot Nothing AndAlso CStr(st).Length > 0 Then gd.GeometryType = CType(CInt(st), esriGeometryType)
                If ws IsNot Nothing Then gd.SpatialReference = ws.GetSpatialReference(t2.TableName)
                f.GeometryDef = gd
            End If
            Return f
        End Function

        Public Function FieldLength(ByVal f As IField) As Integer
            Dim fc As FieldClass = TryCast(f, FieldClass)
            Return If(fc Is Nothing, If(f.Type = esriFieldType.esriFieldTypeString, 255, 0), fc.Length)
        End Function

        Public Function CopyField(ByVal src As IField) As FieldClass
            Return New FieldClass With {.Name = src.Name, .AliasName = src.AliasName, .Type = src.Type, .Length = FieldLength(src), .Domain = src.Domain,
                                        .GeometryDef = src.GeometryDef, .Editable = src.Editable, .IsNullable = src.IsNullable, .DefaultValue = src.DefaultValue}
        End Function

        ' Rewrites the two where-clause dialects for DataView.RowFilter: "Field" -> [Field] (a double-quoted
        ' name of a column), any other double-quoted text -> a single-quoted literal, '%' -> '*' inside literals.
        Public Function TranslateWhere(ByVal where As String, ByVal dt As DataTable) As String
            ' Only quoting and % are rewritten, so the rest must be DataView.RowFilter syntax: an
            ' underscore in a LIKE pattern is a plain character here and SQL functions that
            ' RowFilter lacks throw, whereas the host hands the clause to the data source's SQL
            ' engine.
            If String.IsNullOrEmpty(where) Then Return ""
            Dim sb As New Text.StringBuilder
            Dim i As Integer = 0
            While i < where.Length
                Dim ch As Char = where(i)
                If ch = """"c OrElse ch = "'"c Then
                    Dim j As Integer = where.IndexOf(ch, i + 1)
                    If j < 0 Then j = where.Length
                    Dim inner As String = where.Substring(i + 1, Math.Max(0, j - i - 1))
                    If ch = """"c AndAlso dt.Columns.Contains(inner) Then
                        sb.Append("[").Append(inner).Append("]")
                    Else
                        sb.Append("'").Append(inner.Replace("'", "''").Replace("%", "*")).Append("'")
                    End If
                    i = j + 1
                Else
                    sb.Append(ch)
                    i += 1
                End If
            End While
            Return sb.ToString()
        End Function

        ' filterGeometry <rel> featureGeometry, in the host's sense (Contains: the filter geometry contains
        ' the feature), through the geometry's relational operator; Intersects on NetTopologySuite.
        Public Function SpatialTest(ByVal rel As esriSpatialRelEnum, ByVal filterGeom As IGeometry, ByVal featureGeom As IGeometry) As Boolean
            Dim op As IRelationalOperator = DirectCast(filterGeom, IRelationalOperator)
            Select Case rel
                Case esriSpatialRelEnum.esriSpatialRelTouches : Return op.Touches(featureGeom)
                Case esriSpatialRelEnum.esriSpatialRelWithin : Return op.Within(featureGeom)
                Case esriSpatialRelEnum.esriSpatialRelContains : Return op.Contains(featureGeom)
                Case Else : Return GeometryOps.ToNts(filterGeom).Intersects(GeometryOps.ToNts(featureGeom))
            End Select
        End Function

        ' A copy through IClone where the geometry has it, else rebuilt from its NetTopologySuite form.
        Public Function CopyGeometry(ByVal g As IGeometry) As IGeometry
            If g Is Nothing Then Return Nothing
            Dim c As IClone = TryCast(g, IClone)
            If c IsNot Nothing Then Return DirectCast(c.Clone(), IGeometry)
            Return GeometryOps.FromNts(GeometryOps.ToNts(g), g.GeometryType, g.SpatialReference)
        End Function

        ' Geometry <-> WKT text for the saved file.
        Public Function GeometryToText(ByVal g As Object) As String
            If g Is Nothing OrElse TypeOf g Is DBNull Then Return Nothing
            Dim n As NetTopologySuite.Geometries.Geometry = GeometryOps.ToNts(DirectCast(g, IGeometry))
            Return New NetTopologySuite.IO.WKTWriter().Write(n)
        End Function
        Public Function TextToGeometry(ByVal s As String, ByVal shapeType As esriGeometryType, ByVal sr As ISpatialReference) As IGeometry
            If String.IsNullOrEmpty(s) Then Return Nothing
            Dim n As NetTopologySuite.Geometries.Geometry = New NetTopologySuite.IO.WKTReader().Read(s)
            If shapeType = esriGeometryType.esriGeometryNull Then
                Select Case n.OgcGeometryType
                    Case NetTopologySuite.Geometries.OgcGeometryType.Point : shapeType = esriGeometryType.esriGeometryPoint
                    Case NetTopologySuite.Geometries.OgcGeometryType.MultiPoint : shapeType = esriGeometryType.esriGeometryMultipoint
                    Case NetTopologySuite.Geometries.OgcGeometryType.LineString, NetTopologySuite.Geometries.OgcGeometryType.MultiLineString : shapeType = esriGeometryType.esriGeometryPolyline
                    Case NetTopologySuite.Geometries.OgcGeometryType.Polygon, NetTopologySuite.Geometries.OgcGeometryType.MultiPolygon : shapeType = esriGeometryType.esriGeometryPolygon
                End Select
            End If
            Return GeometryOps.FromNts(n, shapeType, sr)
        End Function

        ' Union of the envelopes of the geometries; an empty envelope when there are none.
        Public Function ExtentOf(ByVal geoms As IEnumerable(Of IGeometry), ByVal sr As ISpatialReference) As IEnvelope
            Dim e As New NetTopologySuite.Geometries.Envelope()
            For Each g As IGeometry In geoms
                If g Is Nothing Then Continue For
                Dim ge As IEnvelope = g.Envelope
                Dim x0 As Double = ge.XMin, y0 As Double = ge.YMin
                If Double.IsNaN(x0) OrElse Double.IsNaN(y0) Then Continue For
                e.ExpandToInclude(x0, y0)
                e.ExpandToInclude(x0 + ge.Width, y0 + ge.Height)
            Next
            Dim env As New EnvelopeClass()
            If Not e.IsNull Then env.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            env.SpatialReference = sr
            Return env
        End Function

        ' Spatial reference <-> text: the factory code; for a defined projected system
        ' "PCS;name;gcs code;unit code;projection code;parameter=value;..."; "" for none or unknown.
        Public Function SpatialRefToText(ByVal sr As ISpatialReference) As String
            Dim b As SpatialReferenceBase = TryCast(sr, SpatialReferenceBase)
            If b Is Nothing Then Return ""
            If b.FactoryCode > 0 Then Return CStr(b.FactoryCode)
            Dim pcs As ProjectedCoordinateSystemClass = TryCast(b, ProjectedCoordinateSystemClass)
            If pcs Is Nothing OrElse pcs.Projection Is Nothing OrElse pcs.GeographicCoordinateSystem Is Nothing Then Return ""
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim parts As New List(Of String) From {"PCS", pcs.Name, CStr(pcs.GeographicCoordinateSystem.FactoryCode),
                                                   CStr(DirectCast(pcs.CoordinateUnit, ISpatialReferenceInfo).FactoryCode), CStr(pcs.Projection.FactoryCode)}
            Dim getters As New Dictionary(Of String, Func(Of Double)) From {
                {"False_Easting", Function() pcs.FalseEasting}, {"False_Northing", Function() pcs.FalseNorthing},
                {"Central_Meridian", Function() pcs.GetCentralLongitude()}, {"Scale_Factor", Function() pcs.ScaleFactor},
                {"Standard_Parallel_1", Function() pcs.StandardParallel1}, {"Standard_Parallel_2", Function() pcs.StandardParallel2},
                {"Latitude_Of_Origin", Function() pcs.LatitudeOfOrigin}}
            For Each kv As KeyValuePair(Of String, Func(Of Double)) In getters
                Try
                    parts.Add(kv.Key & "=" & kv.Value.Invoke().ToString("R", inv))
                Catch ex As InvalidOperationException
                    ' the projection has no such parameter
                End Try
            Next
            Return String.Join(";", parts)
        End Function
        Public Function TextToSpatialRef(ByVal s As String) As ISpatialReference
            If String.IsNullOrEmpty(s) Then Return Nothing
            Dim code As Integer
            If Integer.TryParse(s, code) Then
                If code >= 4000 AndAlso code < 5000 Then Return SpatialReferences.Geographic(code)
                Return SpatialReferences.Projected(code)
            End If
            Dim p() As String = s.Split(";"c)
            If p.Length < 5 OrElse p(0) <> "PCS" Then Return Nothing
            Dim proj As IProjection = SpatialReferences.Projection(CInt(p(4)))
            Dim values As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase)
            For i As Integer = 5 To p.Length - 1
                Dim kv() As String = p(i).Split("="c)
                values(kv(0)) = Double.Parse(kv(1), Globalization.CultureInfo.InvariantCulture)
            Next
            Dim params() As IParameter = DirectCast(proj, IProjectionGEN).GetDefaultParameters()
            For Each prm As IParameter In params
                If values.ContainsKey(prm.Name) Then prm.Value = values(prm.Name)
            Next
            Dim pcs As New ProjectedCoordinateSystemClass()
            pcs.Define(p(1), "", "", "", "", SpatialReferences.Geographic(CInt(p(2))), DirectCast(SpatialReferences.Unit(CInt(p(3))), ILinearUnit), proj, params)
            Return pcs
        End Function

        ' Text symbols of an annotation class <-> "font;size;bold;italic;underline;symbol size" joined by |.
        ' Built late-bound on the display stand-in's TextSymbol and SymbolCollection.
        Public Function SymbolsToText(ByVal sc As Object) As String
            If sc Is Nothing Then Return ""
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim l As New List(Of String)
            For i As Integer = 0 To CInt(sc.Count) - 1
                Dim ts As Object = sc.Symbol(i)
                Dim f As stdole.IFontDisp = DirectCast(ts.Font, stdole.IFontDisp)
                l.Add(String.Join(";", f.Name, f.Size.ToString(inv), CStr(f.Bold), CStr(f.Italic), CStr(f.Underline), CDbl(ts.Size).ToString("R", inv)))
            Next
            Return String.Join("|", l)
        End Function
        Public Function TextToSymbols(ByVal s As String) As ISymbolCollection
            If String.IsNullOrEmpty(s) Then Return Nothing
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim sc As Object = New ESRI.ArcGIS.Display.SymbolCollection()
            Dim n As Integer = 0
            For Each item As String In s.Split("|"c)
                Dim p() As String = item.Split(";"c)
                Dim f As New stdole.StdFont With {.Name = p(0), .Size = Decimal.Parse(p(1), inv), .Bold = CBool(p(2)), .Italic = CBool(p(3)), .Underline = CBool(p(4))}
                Dim ts As Object = New ESRI.ArcGIS.Display.TextSymbol()
                ts.Font = f
                ts.Size = Double.Parse(p(5), inv)
                n += 1
                Dim id As Object = Nothing
                sc.AddSymbol(ts, "Symbol " & n, id)
            Next
            Return DirectCast(sc, ISymbolCollection)
        End Function

        Public Function FactoryFromProgID(ByVal progId As String) As IWorkspaceFactory
            Select Case progId
                Case "esriDataSourcesGDB.FileGDBWorkspaceFactory", "esriDataSourcesGDB.FileGDBWorkspaceFactory.1"
                    Return New DataSourcesGDB.FileGDBWorkspaceFactory()
                Case "esriDataSourcesFile.ShapefileWorkspaceFactory", "esriDataSourcesFile.ShapefileWorkspaceFactory.1"
                    Return New DataSourcesFile.ShapefileWorkspaceFactory()
                Case Else
                    Return New DataSourcesGDB.AccessWorkspaceFactory()
            End Select
        End Function

        Public Function ProgIDOf(ByVal f As IWorkspaceFactory) As String
            Dim b As WorkspaceFactoryBase = TryCast(f, WorkspaceFactoryBase)
            Return If(b Is Nothing, "", b.ProgID)
        End Function

        ' Shape columns: geometry objects in memory, WKT text in the file.
        Private Function ShapeColumns(ByVal ds As DataSet) As List(Of DataColumn)
            Dim l As New List(Of DataColumn)
            For Each dt As DataTable In ds.Tables
                Dim n As Object = dt.ExtendedProperties(PropShapeField)
                If n IsNot Nothing AndAlso dt.Columns.Contains(CStr(n)) Then l.Add(dt.Columns(CStr(n)))
            Next
            Return l
        End Function

        Private Sub SwapColumn(ByVal c As DataColumn, ByVal newType As Type, ByVal convert As Func(Of Object, Object))
            Dim dt As DataTable = c.Table
            Dim ordinal As Integer = c.Ordinal
            Dim name As String = c.ColumnName
            Dim nc As New DataColumn(name & "__new", newType) With {.Caption = c.Caption, .AllowDBNull = True}
            For Each k As Object In c.ExtendedProperties.Keys
                nc.ExtendedProperties(k) = c.ExtendedProperties(k)
            Next
            dt.Columns.Add(nc)
            For Each r As DataRow In dt.Rows
                If r.RowState = DataRowState.Deleted Then Continue For
                Dim v As Object = convert(r(c))
                r(nc) = If(v, DBNull.Value)
            Next
            dt.Columns.Remove(c)
            nc.ColumnName = name
            nc.SetOrdinal(ordinal)
        End Sub

        Public Sub WriteDataSet(ByVal data As DataSet, ByVal domains As List(Of IDomain), ByVal file As String)
            Dim copy As DataSet = data.Copy()
            For Each c As DataColumn In ShapeColumns(copy)
                SwapColumn(c, GetType(String), Function(v) GeometryToText(v))
            Next
            If copy.Tables.Contains(DomainsTable) Then copy.Tables.Remove(DomainsTable)
            Dim dt As New DataTable(DomainsTable)
            dt.Columns.Add("DomainName", GetType(String))
            dt.Columns.Add("Description", GetType(String))
            dt.Columns.Add("FieldType", GetType(Integer))
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("CodeName", GetType(String))
            For Each d0 As IDomain In domains
                Dim d As CodedValueDomainClass = TryCast(d0, CodedValueDomainClass)
                Dim cv As ICodedValueDomain = d
                If cv Is Nothing Then Continue For
                For i As Integer = 0 To cv.CodeCount - 1
                    dt.Rows.Add(d.Name, d.Description, CInt(d.FieldType), Convert.ToString(cv.Value(i), Globalization.CultureInfo.InvariantCulture), cv.Name(i))
                Next
                If cv.CodeCount = 0 Then dt.Rows.Add(d.Name, d.Description, CInt(d.FieldType), DBNull.Value, DBNull.Value)
            Next
            copy.Tables.Add(dt)
            copy.AcceptChanges()
            Using w As Xml.XmlWriter = Xml.XmlWriter.Create(file, New Xml.XmlWriterSettings With {.Indent = False})
                copy.WriteXml(w, XmlWriteMode.WriteSchema)
            End Using
        End Sub

        Public Sub ReadDataSet(ByVal data As DataSet, ByVal file As String, ByVal srOf As Func(Of DataTable, ISpatialReference))
            data.Clear()
            data.Tables.Clear()
            data.ReadXml(file, XmlReadMode.ReadSchema)
            For Each c As DataColumn In ShapeColumns(data)
                Dim dt As DataTable = c.Table
                Dim st As Object = dt.ExtendedProperties(PropShapeType)
                Dim shapeType As esriGeometryType = If(st Is Nothing OrElse CStr(st).Length = 0, esriGeometryType.esriGeometryNull, CType(CInt(st), esriGeometryType))
                Dim sr As ISpatialReference = srOf(dt)
                SwapColumn(c, GetType(Object), Function(v) If(TypeOf v Is String, TextToGeometry(CStr(v), shapeType, sr), Nothing))
            Next
            data.AcceptChanges()
        End Sub

        Public Function ReadDomains(ByVal data As DataSet) As List(Of IDomain)
            Dim l As New List(Of IDomain)
            If Not data.Tables.Contains(DomainsTable) Then Return l
            Dim byName As New Dictionary(Of String, CodedValueDomainClass)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In data.Tables(DomainsTable).Rows
                Dim n As String = CStr(r("DomainName"))
                Dim d As CodedValueDomainClass = Nothing
                If Not byName.TryGetValue(n, d) Then
                    d = New CodedValueDomainClass With {.Name = n, .Description = If(TypeOf r("Description") Is DBNull, "", CStr(r("Description"))),
                                                        .FieldType = CType(CInt(r("FieldType")), esriFieldType)}
                    byName(n) = d
                    l.Add(d)
                End If
                If Not TypeOf r("Code") Is DBNull Then
                    Dim code As Object = Convert.ChangeType(CStr(r("Code")), ColumnType(d.FieldType), Globalization.CultureInfo.InvariantCulture)
                    d.AddCode(code, If(TypeOf r("CodeName") Is DBNull, "", CStr(r("CodeName"))))
                End If
            Next
            Return l
        End Function
    End Module

End Namespace
