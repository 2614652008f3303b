' Builds a plain-text fire perimeter report for the current incident and shows it in a modal
' report dialog inside ArcMap. OnCreate stores the host application and turns the command on only
' when the host is ArcMap. Enabled adds two more checks: a FIMT workspace must be present, and the
' PerimeterSector layer must have features. OnClick writes a header, then appends the sector
' roll-up from AssignmentStats and the area totals from PerimeterAreaCalc, in that order. Either
' query returns an empty string when its layer is absent or it fails, so the dialog still opens
' with the other sections.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports System.Text
Imports ESRI.ArcGIS.Carto

Public NotInheritable Class cmdPerimeterReport
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "Class Data"
    ''' <summary>
    ''' Set once in OnCreate and read by both query functions, which cast it to IMxApplication
    ''' themselves.
    ''' </summary>
    Private m_application As ESRI.ArcGIS.Framework.IApplication
    ''' <summary>
    ''' TryCast leaves this Nothing when the host is not ArcMap; Enabled passes it to
    ''' GetFIMTLayerInfo.
    ''' </summary>
    Private mMxApp As ESRI.ArcGIS.ArcMapUI.IMxApplication
#End Region

    Public Sub New()
        MyBase.New()
        m_caption = "Perimeter Report"
        m_message = "Generate a report of FIMT fire perimeter statistics."
        m_toolTip = "Perimeter Report"
        m_name = "FIMTReportingNET_cmdPerimeterReport"
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' CType throws if the hook is not an IApplication, so OnCreate relies on the framework
            ' passing one.
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
            mMxApp = TryCast(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication)

            ' Obtain the g_App global variable
            '-------------------------------------------
            If g_App Is Nothing Then g_App = m_application

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                ' m_enabled is the base value that the Enabled override reads first, so a
                ' non-ArcMap host is never asked about workspaces or layers.
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The framework polls this property repeatedly, so any exception is turned into False rather
    ''' than being raised.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Dim bEnabled As Boolean = MyBase.Enabled
                If bEnabled Then
                    ' Refreshes the shared g_HasFimtWorkSpace flag on every poll while the base
                    ' check passes.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    bEnabled = g_HasFimtWorkSpace
                End If
                If bEnabled Then
                    Dim laysInfo As clsFIMTLayerInfo
                    laysInfo = GetFIMTLayerInfo(mMxApp, "PerimeterSector")
                    ' Each check runs only if the previous one passed, so the feature test never
                    ' sees a Nothing layer.
                    bEnabled = laysInfo.CurrentLayer IsNot Nothing
                    If bEnabled Then
                        bEnabled = LayerHasFeatures(laysInfo.CurrentLayer)
                    End If
                End If
                Return bEnabled
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    Public Overrides Sub OnClick()
        ' These sections of reports are performed
        '   Initialize data
        '   Area Calculations
        '   Fuel Break Miles Rolled Up
        ' Sorted by:
        '    Zone
        '       Branch
        '           Division
        '               Sector
        '       Point Count for the Sector/Division, etc.
        Try
            Dim incInfo As IIncidentInfo = GetIncidentInfo()
            ' Setup resulting report text
            Dim sb As New StringBuilder
            ' The incident unit ID and number are joined with no separator between them.
            sb.Append("FIRE PERIMETER REPORT: " + incInfo.IncidentName + " (" + incInfo.IncidentUnitId + incInfo.IncidentNumber + ") ")
            ' "F" is the current culture's full date and long time pattern.
            sb.Append(Now.ToString("F") & vbCrLf & vbCrLf)
            sb.Append(New String("-"c, 40) & vbCrLf)
            sb.Append(AssignmentStats)
            ' Must stay last, because its text ends with the "End Report." line.
            sb.Append(PerimeterAreaCalc)
            '
            Using frm As New frmReport(incInfo, sb.ToString, "Perimeter Report")
                ' ShowDialog blocks until the form closes, and the Using block then disposes it.
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            ' Any failure while building the report is logged and no dialog is shown.
            LogError(ex.ToString)
        End Try
    End Sub

#Region "Query Code"
    Private Function AssignmentStats() As String
        Try
            Dim sbStats As New StringBuilder
            Dim fc As IFeatureClass
            Dim featLay As IFeatureLayer = Nothing
            Dim laysInfo As clsFIMTLayerInfo
            laysInfo = GetFIMTLayerInfo(CType(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication), "PerimeterSector")
            featLay = laysInfo.CurrentLayer
            If featLay Is Nothing Then
                Return ""
            Else
                fc = featLay.FeatureClass
            End If
            featLay = Nothing
            Dim tbl As ITable = Nothing
            Dim fCur As ICursor = Nothing
            ' The feature class object is used through its ITable interface so it can be handed to
            ' TableSort.
            tbl = fc
            Dim pqf As IQueryFilter = New QueryFilterClass()
            Dim tblSort As ITableSort = New TableSortClass
            ' Zone is the outermost key, so rows of one sector, division, branch and zone arrive
            ' next to each other, which is the grouping the accumulators walk through.
            Dim sortFields As String = "ZoneID, BranchID, DivisionID, SectorID"
            With tblSort
                .Fields = sortFields
                .Ascending("ZoneID") = True
                .Ascending("BranchID") = True
                .Ascending("DivisionID") = True
                .Ascending("SectorID") = True
                .QueryFilter = pqf
                .Table = tbl
            End With
            tblSort.Sort(Nothing)
            Using comSC As New ESRI.ArcGIS.ADF.ComReleaser
                ' Get the cursor
                fCur = tblSort.Rows
                ' The ComReleaser releases the sorted cursor when the Using block ends, even after
                ' an exception.
                comSC.ManageLifetime(fCur)
                ' Get the first row
                Dim pFrow As IRow = fCur.NextRow
                Dim zoneStats As New clsAssignmentStats
                Dim branchStats As New clsAssignmentStats
                Dim divisionStats As New clsAssignmentStats
                Dim sectorStats As New clsAssignmentStats
                Dim allStats As New clsAssignmentStats
                ' Loop through the table
                zoneStats.Initialize(pFrow, "Zone")
                branchStats.Initialize(pFrow, "Branch")
                divisionStats.Initialize(pFrow, "Division")
                sectorStats.Initialize(pFrow, "Sector")
                allStats.Initialize(pFrow, "Complete Perimeter")
                While pFrow IsNot Nothing
                    ' Each row is passed to every level from innermost to outermost, and all
                    ' levels write into the same builder, so text appears in call order.
                    sectorStats.Accumulate(pFrow, sbStats)
                    divisionStats.Accumulate(pFrow, sbStats)
                    branchStats.Accumulate(pFrow, sbStats)
                    zoneStats.Accumulate(pFrow, sbStats)
                    ' add to total for all perimeters
                    allStats.Accumulate(pFrow, sbStats)
                    ' Get the next row
                    pFrow = fCur.NextRow
                End While
                ' After the last row, WriteOut runs once more per level in the same inner-to-outer
                ' order, then the whole-perimeter totals follow a blank line.
                sectorStats.WriteOut(sbStats)
                divisionStats.WriteOut(sbStats)
                branchStats.WriteOut(sbStats)
                zoneStats.WriteOut(sbStats)
                sbStats.Append(vbCrLf)
                allStats.WriteOut(sbStats)
            End Using
            ' Manual release
            fCur = Nothing
            tbl = Nothing
            Return sbStats.ToString
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
#End Region

#Region "Perimeter Area Sum"
    Private Function PerimeterAreaCalc() As String
        Try
            Dim fc As IFeatureClass
            Dim featLay As IFeatureLayer = Nothing
            Dim laysInfo As clsFIMTLayerInfo
            laysInfo = GetFIMTLayerInfo(CType(m_application, ESRI.ArcGIS.ArcMapUI.IMxApplication), "FirePerimeter")
            featLay = laysInfo.CurrentLayer
            If featLay Is Nothing Then
                Return ""
            Else
                fc = featLay.FeatureClass
            End If
            featLay = Nothing
            Dim tbl As ITable = Nothing
            Dim fCur As ICursor = Nothing
            tbl = fc
            Dim pqf As IQueryFilter = New QueryFilterClass()
            Dim sbStats As String = "" ' variable to hold the output results
            Dim totalAcres As Double, totalHectares As Double
            Dim idxAcres As Integer, idxHectares As Integer
            ' Create a cursor with all features
            Dim writeHeader As Boolean = False
            Using comSC As New ESRI.ArcGIS.ADF.ComReleaser
                ' Get the cursor
                fCur = tbl.Search(pqf, True)
                comSC.ManageLifetime(fCur)
                ' Get the first row
                Dim fRow As IRow = fCur.NextRow
                If fRow IsNot Nothing Then
                    ' The field indexes are looked up once from the first row; if a field is
                    ' absent, FindField gives -1, reading that index raises an error, and the
                    ' Catch returns an empty section.
                    idxAcres = fRow.Fields.FindField("AutoAcres")
                    idxHectares = fRow.Fields.FindField("AutoHectares")
                End If
                ' Loop through the table
                While fRow IsNot Nothing
                    If Not writeHeader Then
                        writeHeader = True
                        comSC.ManageLifetime(fRow)
                    End If
                    ' Null areas count as zero, so acres of 10.5, null and 4 give a total of 14.5.
                    totalAcres += IIf(IsDBNull(fRow.Value(idxAcres)), 0, fRow.Value(idxAcres))
                    totalHectares += IIf(IsDBNull(fRow.Value(idxHectares)), 0, fRow.Value(idxHectares))
                    fRow = fCur.NextRow
                End While
            End Using
            sbStats &= vbCrLf
            ' "#,#0.0#" groups thousands and keeps one or two decimals, so 1234.567 prints as
            ' "1,234.57", 5 as "5.0" and an empty layer as "0.0".
            sbStats &= vbCrLf & "Total Area (Acres) for all perimeters = " & totalAcres.ToString("#,#0.0#")
            sbStats &= vbCrLf & "Total Area (Hectares) for all perimeters = " & totalHectares.ToString("#,#0.0#")
            sbStats &= vbCrLf & vbCrLf & "End Report."
            fCur = Nothing
            tbl = Nothing
            Return sbStats.ToString
        Catch ex As Exception
            LogError(ex.ToString)
            Return ""
        End Try
    End Function
#End Region

End Class
