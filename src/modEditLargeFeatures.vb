' Keeps a module-level list of wrappers that switch feature classes into load-only mode for bulk
' edits and later switch them back. EnableLargeFeatureEditing wraps a class and turns the mode on.
' RecalculateSpatialIndices disposes each wrapper, which turns the mode off and releases the COM
' reference, and then empties the list. A class that has been enabled stays in load-only mode
' until the next RecalculateSpatialIndices call.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

Module modEditLargeFeatures
    ''' <summary>
    ''' Both public methods share this list. The same feature class can be added more than once, and
    ''' each addition gets its own wrapper.
    ''' </summary>
    Private ReadOnly EditingFcs As New List(Of clsEditLargeFeatures)

    Public Sub RecalculateSpatialIndices()
        Dim i As Integer
        For i = 0 To EditingFcs.Count - 1
            EditingFcs(i).Dispose()
        Next
        ' Clearing the list after disposal keeps later calls from disposing wrappers whose COM
        ' objects are already released.
        EditingFcs.Clear()
    End Sub

    Public Sub EnableLargeFeatureEditing(ByVal fc As IFeatureClass)
        Dim clf As New clsEditLargeFeatures(fc)
        EditingFcs.Add(clf)
    End Sub

    Private Class clsEditLargeFeatures
        Implements System.IDisposable
        Private ReadOnly classId As String
        Private fcl As IFeatureClassLoad = Nothing
        Private _rebuilt As Boolean
        Private disposedValue As Boolean ' To detect redundant calls

        ''' <summary>
        ''' If the class does not support IFeatureClassLoad, fcl stays Nothing and later steps skip
        ''' it. An error while setting the mode is swallowed.
        ''' </summary>
        Public Sub New(ByVal fc As IFeatureClass)
            classId = CStr(fc.FeatureClassID)
            Try
                If TypeOf fc Is IFeatureClassLoad Then
                    fcl = CType(fc, IFeatureClassLoad)
                    fcl.LoadOnlyMode = True
                End If
            Catch ex As Exception
            End Try
        End Sub

        Private Sub StopEditingLargeFeatures()

            ' _rebuilt ensures that the switch back out of load-only mode happens at most once per
            ' wrapper.
            If _rebuilt Then Return

            Try
                If fcl IsNot Nothing Then
                    fcl.LoadOnlyMode = False
                End If
            Catch ex As Exception
            End Try
            _rebuilt = True
        End Sub

        Private Sub Dispose(ByVal disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                    ' dispose managed state (managed objects).
                    StopEditingLargeFeatures()
                End If
                ' free unmanaged resources (unmanaged objects).
                If fcl IsNot Nothing Then
                    ' Releases the runtime wrapper of the COM object reached through fcl. This
                    ' step runs whether or not disposing is True.
                    ESRI.ArcGIS.ADF.ComReleaser.ReleaseCOMObject(fcl)
                End If
                fcl = Nothing
            End If
            Me.disposedValue = True
        End Sub

#Region " IDisposable Support "
        ' Do not change or add Overridable to these methods.
        ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class
End Module
