' Stand-in for the host's object library: namespace ESRI.ArcGIS.DataSourcesGDB.
' Personal geodatabase X.mdb = one DataSet XML file; file geodatabase X.gdb = a folder holding it.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesGDB

    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.AccessWorkspaceFactory")>
    Public Class AccessWorkspaceFactory
        Inherits WorkspaceFactoryBase
        Friend Overrides ReadOnly Property Kind As GdbWorkspaceKind
            Get
                Return GdbWorkspaceKind.PersonalGeodatabase
            End Get
        End Property
        Friend Overrides ReadOnly Property ProgID As String
            Get
                Return "esriDataSourcesGDB.AccessWorkspaceFactory"
            End Get
        End Property
        Protected Overrides ReadOnly Property Extension As String
            Get
                Return ".mdb"
            End Get
        End Property
        Public Overrides ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String
            Get
                Return If(Plural, "Personal Geodatabases", "Personal Geodatabase")
            End Get
        End Property
    End Class

    <System.Runtime.InteropServices.ProgId("esriDataSourcesGDB.FileGDBWorkspaceFactory")>
    Public Class FileGDBWorkspaceFactory
        Inherits WorkspaceFactoryBase
        Friend Overrides ReadOnly Property Kind As GdbWorkspaceKind
            Get
                Return GdbWorkspaceKind.FileGeodatabase
            End Get
        End Property
        Friend Overrides ReadOnly Property ProgID As String
            Get
                Return "esriDataSourcesGDB.FileGDBWorkspaceFactory"
            End Get
        End Property
        Protected Overrides ReadOnly Property Extension As String
            Get
                Return ".gdb"
            End Get
        End Property
        Public Overrides ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String
            Get
                Return If(Plural, "File Geodatabases", "File Geodatabase")
            End Get
        End Property
    End Class

End Namespace
