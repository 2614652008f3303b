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

        ''' <summary>Runs the tool and returns its IGeoProcessorResult.</summary>
        Public Function Execute(ByVal process As IGPProcess, ByVal trackCancel As ITrackCancel) As Object
            Throw New NotImplementedException("Geoprocessor.Execute")
        End Function

        ''' <summary>Opens a dataset from its catalog path (a feature class or table).</summary>
        Public Function Open(ByVal value As Object) As Object
            Throw New NotImplementedException("Geoprocessor.Open")
        End Function
    End Class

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
