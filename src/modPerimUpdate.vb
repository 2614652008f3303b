Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Desktop.AddIns
Imports System.Runtime.InteropServices

Public Module modPerimUpdate

    ''' <summary>
    ''' Used as the message box title when the update extension cannot be found.
    ''' </summary>
    Private Const PERIM_UPDATE_EXT_NAME As String = "UpdatePerimeterExtension"

    ''' <summary>
    ''' Names the two ends of a line, its from end and its to end.
    ''' </summary>
    Public Enum FIMTLineEnd

        LEFrom
        LETo

    End Enum

    ''' <summary>
    ''' Returns Nothing when no layer is registered as "FirePerimeter" in the map.
    ''' </summary>
    Public Function GetPerimeterClass(ByRef MXApp As IMxApplication) As IFeatureClass

        ' Any exception is logged and turns into Nothing, so callers cannot tell a failed lookup
        ' from a map with no perimeter layer.
        Try

            Dim FimtLayerInfo As clsFIMTLayerInfo
            Dim PerimFeatClass As IFeatureClass

            ' The layer is found by its role name rather than by its layer name, and the helper
            ' yields Nothing when no layer holds that role.
            FimtLayerInfo = modCom_Mx.GetFIMTLayerInfo(MXApp, "FirePerimeter")

            PerimFeatClass = Nothing

            If Not FimtLayerInfo Is Nothing Then

                ' The feature class of the layer that currently fills the role is returned, not a
                ' copy of it.
                PerimFeatClass = FimtLayerInfo.CurrentLayer.FeatureClass

            End If

            Return PerimFeatClass

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Warns the user and returns Nothing when the add-in extension is not loaded.
    ''' </summary>
    Public Function GetPerimeterUpdate() As IFirePerimeterUpdate

        Try

            Dim FPU As IFirePerimeterUpdate
            Dim FPUExt As UpdatePerimeterExtension

            FPU = Nothing

            ' The extension instance is fetched through its add-in ID, and a missing instance
            ' leaves the result Nothing.
            FPUExt = AddIn.FromID(Of UpdatePerimeterExtension)(My.ThisAddIn.IDs.UpdatePerimeterExtension)

            If FPUExt Is Nothing Then

                MsgBox("The perimeter update extension was not found.", MsgBoxStyle.Critical, _
                        PERIM_UPDATE_EXT_NAME)

            Else

                ' The extension object itself is returned as the update interface, so callers act
                ' directly on the loaded extension.
                FPU = FPUExt

            End If

            Return FPU

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Follows the same lookup pattern as GetPerimeterClass for the "AssignmentBreak" role,
    ''' returning Nothing when no layer holds it or on error. MXApp is passed ByRef but never
    ''' reassigned.
    ''' </summary>
    Public Function GetBreakptClass(ByRef MXApp As IMxApplication) As IFeatureClass

        Try

            Dim FimtLayerInfo As clsFIMTLayerInfo
            Dim BreakptClass As IFeatureClass

            FimtLayerInfo = modCom_Mx.GetFIMTLayerInfo(MXApp, "AssignmentBreak")

            BreakptClass = Nothing

            If Not FimtLayerInfo Is Nothing Then

                BreakptClass = FimtLayerInfo.CurrentLayer.FeatureClass

            End If

            Return BreakptClass

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Follows the same lookup pattern for the "PerimeterSector" role. Its results match
    ''' GetAffectedSectors, which looks up the same role.
    ''' </summary>
    Public Function GetSectorClass(ByRef MXApp As IMxApplication) As IFeatureClass

        Try

            Dim FimtLayerInfo As clsFIMTLayerInfo
            Dim SectorClass As IFeatureClass

            FimtLayerInfo = modCom_Mx.GetFIMTLayerInfo(MXApp, "PerimeterSector")

            SectorClass = Nothing

            If Not FimtLayerInfo Is Nothing Then

                SectorClass = FimtLayerInfo.CurrentLayer.FeatureClass

            End If

            Return SectorClass

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Returns Nothing rather than an empty cursor when no sectors reference the perimeter, so
    ''' callers must test for Nothing.
    ''' </summary>
    Public Function GetAffectedSectors(ByRef MXApp As IMxApplication, _
                                       ByRef PerimFeat As IFeature) As IFeatureCursor

        Try

            Dim FimtLayerInfo As clsFIMTLayerInfo
            Dim pQueryFilter As IQueryFilter
            Dim pSectorClass As IFeatureClass
            Dim pAffectSectorsCursor As IFeatureCursor
            Dim pSectorTable As ITable

            pAffectSectorsCursor = Nothing
            pSectorTable = Nothing

            ' Uses the same role as GetSectorClass, so sectors are searched in the layer that
            ' currently holds that role.
            FimtLayerInfo = modCom_Mx.GetFIMTLayerInfo(MXApp, "PerimeterSector")

            If Not FimtLayerInfo Is Nothing Then

                pSectorClass = FimtLayerInfo.CurrentLayer.FeatureClass
                ' The feature class is also viewed as a table so that matching rows can be counted
                ' without opening a cursor.
                pSectorTable = pSectorClass

                pQueryFilter = New QueryFilterClass
                ' Sectors are linked to their perimeter by the perimeter's ObjectID stored in
                ' PerimeterID.
                pQueryFilter.WhereClause = "PerimeterID = " & CStr(PerimFeat.OID)

                ' Counting first means no cursor is opened when nothing matches. For example, a
                ' perimeter with OID 42 and no rows where PerimeterID = 42 makes the function
                ' return Nothing.
                If pSectorTable.RowCount(pQueryFilter) > 0 Then

                    ' A non-recycling cursor lets callers hold and edit each returned sector.
                    pAffectSectorsCursor = pSectorClass.Search(pQueryFilter, False)

                End If

            End If

            ' Only the local table reference is released. The returned cursor keeps its own
            ' reference to the sector class.
            pSectorTable = Nothing

            Return pAffectSectorsCursor

        Catch ex As Exception

            LogError(ex.ToString)
            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Tells the user that boundary, assignment and breakpoint synchronization failed, and that the
    ''' current edits should be discarded rather than saved.
    ''' </summary>
    Public Sub SyncWarning()

        ' The warning must never raise an error of its own, because it is shown after a failure
        ' has already happened.
        On Error Resume Next

        Dim sMsg As String

        sMsg = "The perimeter boundary/assignment/breakpoint synchronization " & vbNewLine & _
               "function encountered an error and may no longer be functioning. " & vbNewLine & vbNewLine & _
               "You should stop editing without saving your edits, " & vbNewLine & _
               "restart ArcMap using a NEW map document, and then repeat the edit."

        ' The critical icon and the fixed title mark this as a stop-work warning, not a routine
        ' notice.
        MsgBox(sMsg, MsgBoxStyle.Critical, "Synchronization error")

    End Sub

End Module
