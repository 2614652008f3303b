' Stand-in for the host's object library: namespace ESRI.ArcGIS.DataSourcesFile.
' A shapefile workspace is a folder; its feature classes are the shapefiles in it.
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesFile

    <System.Runtime.InteropServices.ProgId("esriDataSourcesFile.ShapefileWorkspaceFactory")>
    Public Class ShapefileWorkspaceFactory
        Inherits WorkspaceFactoryBase
        Friend Overrides ReadOnly Property Kind As GdbWorkspaceKind
            Get
                Return GdbWorkspaceKind.Shapefiles
            End Get
        End Property
        Friend Overrides ReadOnly Property ProgID As String
            Get
                Return "esriDataSourcesFile.ShapefileWorkspaceFactory"
            End Get
        End Property
        Protected Overrides ReadOnly Property Extension As String
            Get
                Return ""
            End Get
        End Property
        Public Overrides ReadOnly Property WorkspaceDescription(ByVal Plural As Boolean) As String
            Get
                Return "Shapefiles"
            End Get
        End Property
    End Class

End Namespace
