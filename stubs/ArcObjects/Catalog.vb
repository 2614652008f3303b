' Stand-in for the host's object library: ESRI.ArcGIS.Catalog (catalog items: files, layer files,
' map documents, their enumerations and filters), written from the add-in's callers.
Imports System.Collections.Generic
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.Catalog

    Public Interface IGxObject
        ReadOnly Property FullName() As String
        ReadOnly Property Name() As String
    End Interface

    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
        Sub Reset()
    End Interface

    Public Interface IGxFile
        Property Path() As String
    End Interface

    Public Interface IGxLayer
        ReadOnly Property Layer() As ILayer
    End Interface

    Public Interface IGxObjectFilter
        ReadOnly Property Name() As String
        ReadOnly Property Description() As String
    End Interface

    Public Interface IGxObjectFilterCollection
        Sub AddFilter(ByVal filter As IGxObjectFilter, ByVal defaultFilter As Boolean)
    End Interface

    ''' <summary>A catalog item for a file or folder path.</summary>
    Public Class GxFile
        Implements IGxObject, IGxFile

        Public Sub New()
        End Sub

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub

        Public Property Path() As String = "" Implements IGxFile.Path

        Public ReadOnly Property FullName() As String Implements IGxObject.FullName
            Get
                Return Path
            End Get
        End Property

        Public ReadOnly Property Name() As String Implements IGxObject.Name
            Get
                Return System.IO.Path.GetFileName(Path.TrimEnd("\"c, "/"c))
            End Get
        End Property
    End Class

    ''' <summary>A layer file (.lyr) item; Layer reads the file.</summary>
    Public Class GxLayer
        Inherits GxFile
        Implements IGxLayer

        Public ReadOnly Property Layer() As ILayer Implements IGxLayer.Layer
            Get
                Throw New NotImplementedException("GxLayer.Layer")
            End Get
        End Property
    End Class

    ''' <summary>A map document (.mxd) item; PageLayout reads the file.</summary>
    Public Class GxMap
        Inherits GxFile
        Implements ESRI.ArcGIS.ArcMapUI.IGxMapPageLayout

        Public ReadOnly Property PageLayout() As IPageLayout Implements ESRI.ArcGIS.ArcMapUI.IGxMapPageLayout.PageLayout
            Get
                Throw New NotImplementedException("GxMap.PageLayout")
            End Get
        End Property
    End Class

    ''' <summary>The items a catalog dialog returns.</summary>
    Public Class EnumGxObject
        Implements IEnumGxObject

        Private ReadOnly m_items As New List(Of IGxObject)
        Private m_pos As Integer

        Public Sub Add(ByVal item As IGxObject)
            m_items.Add(item)
        End Sub

        Public Function [Next]() As IGxObject Implements IEnumGxObject.Next
            If m_pos >= m_items.Count Then Return Nothing
            m_pos += 1
            Return m_items(m_pos - 1)
        End Function

        Public Sub Reset() Implements IEnumGxObject.Reset
            m_pos = 0
        End Sub
    End Class

End Namespace
