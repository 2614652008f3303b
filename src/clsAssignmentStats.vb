' Adds up AutoFeet and AutoMeters lengths over a stream of rows and appends a totals block to a
' report each time the row's grouping changes at or above the level named by the unit name.
' Initialize records the zone, branch, division and sector values of a group's first row.
' Accumulate is then called for each row in turn; it compares the row with those stored values,
' and on a relevant change it calls WriteOut, restarts the group from the row and counts the row
' into the new group. Rows are expected in grouping order, since each contiguous run is reported
' as its own group. The last group is written only if the caller calls WriteOut after the final
' row. Option Compare Text makes all string comparisons here case-insensitive, including unit
' names and "unassigned".
Option Compare Text
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports System
Imports System.Text

Friend Class clsAssignmentStats

    ''' <summary>
    ''' The row most recently passed to Accumulate. When WriteOut is called from Accumulate, this is
    ''' already the first row of the next group.
    ''' </summary>
    Private mpCurRow As IRow
    ''' <summary>
    ''' The first row of the group being totalled, set by Initialize. WriteOut reads the sector name
    ''' from it.
    ''' </summary>
    Private mpLastRow As IRow
    ''' <summary>
    ''' Totals for the current group. DoAccumulation adds to feet and meters and derives the other
    ''' units from them; WriteOut clears all five.
    ''' </summary>
    Private mdFeet As Double
    Private mdMiles As Double
    Private mdMeters As Double
    Private mdChains As Double
    Private mdKilometers As Double
    ''' <summary>
    ''' Feet summed across every group. WriteOut does not clear it.
    ''' </summary>
    Private mdTotalFtAccumulation As Double
    Private msLastUnitName As String
    Private msLastUnitLevel As String
    Private msReport As String

    'Not sure if this should be public or not
    Private mlUnitLevel As Integer
    ''' <summary>
    ''' Level at which totals are reported: "Sector", "Division", "Branch" or "Zone". Any other
    ''' value makes all rows one group.
    ''' </summary>
    Private msUnitName As String


    ''' <summary>
    ''' Stored zone value and branch, division and sector codes of the current group's first row;
    ''' Accumulate compares each row against these.
    ''' </summary>
    Private msZoneLevel As String
    Private mlBranchLevel As Integer
    Private mlDivisionLevel As Integer
    Private mlSectorLevel As Integer

    ''' <summary>
    ''' Stays False until a Sector write-out has emitted a full zone, branch and division heading.
    ''' </summary>
    Private mbFirstWriteOut As Boolean
    ''' <summary>
    ''' Level of the change that began the group now being totalled; it is assigned after WriteOut,
    ''' so WriteOut sees the previous change. Before the first write-out it holds the enum's default
    ''' value.
    ''' </summary>
    Private mLastWriteOutLevel As WriteOutLevel

    Friend Property UnitName() As String
        Get
            Return msUnitName
        End Get
        Set(ByVal Value As String)
            msUnitName = Value
        End Set
    End Property
    Friend Property UnitLevel() As Integer
        Get
            Return mlUnitLevel
        End Get
        Set(ByVal Value As Integer)
            mlUnitLevel = Value
        End Set
    End Property
    Friend ReadOnly Property Report()
        Get
            Return msReport
        End Get
    End Property


    ''' <summary>
    ''' Does not clear the distance totals; WriteOut does that. Must run before the first Accumulate
    ''' so the stored levels hold real values to compare against.
    ''' </summary>
    Friend Sub Initialize(ByRef pRow As IRow, ByRef sUnitName As String)

        msUnitName = sUnitName
        msZoneLevel = GetZoneLevel(pRow)
        mlBranchLevel = GetUnitLevel(pRow, "Branch")
        mlDivisionLevel = GetUnitLevel(pRow, "Division")
        mlSectorLevel = GetUnitLevel(pRow, "Sector")
        mpLastRow = pRow

    End Sub

    ''' <summary>
    ''' Returns ZoneID as a string, or "" for a null value or any logged error.
    ''' </summary>
    Private Function GetZoneLevel(ByRef pRow As IRow) As String

        Try

            Dim lIndex As Integer

            lIndex = pRow.Fields.FindField("ZoneID")

            If IsDBNull(pRow.Value(lIndex)) Then
                GetZoneLevel = ""
                Exit Function
            End If

            GetZoneLevel = pRow.Value(lIndex)

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
            GetZoneLevel = ""
        End Try
    End Function
    ''' <summary>
    ''' A null code gives 0, and a logged error also gives 0. A name other than Branch, Division or
    ''' Sector gives 999999; for example, "Zone" yields 999999.
    ''' </summary>
    Friend Function GetUnitLevel(ByRef pRow As IRow, ByRef sUnitName As String) As Integer

        Try

            Dim pRowCopy As IRow
            Dim lBranchIndex As Integer
            Dim lDivIndex As Integer
            Dim lSectorIndex As Integer
            Dim lUnitLevel As Integer

            pRowCopy = pRow
            lBranchIndex = pRowCopy.Fields.FindField("BranchID")
            lDivIndex = pRowCopy.Fields.FindField("DivisionID")
            lSectorIndex = pRowCopy.Fields.FindField("SectorID")
            pRowCopy = Nothing

            Select Case sUnitName
                Case "Branch"
                    ' IIf evaluates both arms, but it returns 0 for DBNull, so CInt never receives
                    ' DBNull.
                    lUnitLevel = CInt(IIf(IsDBNull(pRow.Value(lBranchIndex)), 0, pRow.Value(lBranchIndex)))
                Case "Division"
                    lUnitLevel = CInt(IIf(IsDBNull(pRow.Value(lDivIndex)), 0, pRow.Value(lDivIndex)))
                Case "Sector"
                    lUnitLevel = CInt(IIf(IsDBNull(pRow.Value(lSectorIndex)), 0, pRow.Value(lSectorIndex)))
                Case Else
                    'high number
                    lUnitLevel = 999999
            End Select
            GetUnitLevel = lUnitLevel

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
            GetUnitLevel = 0
        End Try

    End Function
    ''' <summary>
    ''' Null lengths count as 0. Miles, kilometers and chains are recomputed from the running
    ''' totals, not added per row. For example, 2640 ft twice gives 5280 ft, which is 1 mile or 80
    ''' chains; 1500 m gives 1.5 km.
    ''' </summary>
    Private Sub DoAccumulation(ByRef pRow As IRow)

        Try

            Dim lFeetIndex As Integer
            Dim lMetersIndex As Integer

            lFeetIndex = pRow.Fields.FindField("AutoFeet")
            lMetersIndex = pRow.Fields.FindField("AutoMeters")
            mdFeet = mdFeet + IIf(IsDBNull(pRow.Value(lFeetIndex)), 0, pRow.Value(lFeetIndex))
            mdMeters = mdMeters + IIf(IsDBNull(pRow.Value(lMetersIndex)), 0, pRow.Value(lMetersIndex))
            mdMiles = mdFeet / 5280.0R
            mdKilometers = mdMeters / 1000.0R
            mdChains = mdMiles * 80.0R
            ' Adds the same feet value again to the all-groups total.
            mdTotalFtAccumulation = mdTotalFtAccumulation + IIf(IsDBNull(pRow.Value(lFeetIndex)), 0, pRow.Value(lFeetIndex))
        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub
    Friend Sub Accumulate(ByRef pRow As IRow, ByRef sReport As StringBuilder)

        Try

            Dim lWriteOutLevel As WriteOutLevel

            ' WriteOut reads heading names through this row, so it must be set before any
            ' write-out below.
            mpCurRow = pRow

            'see if we need to write something out

            lWriteOutLevel = WriteOutLevel.X

            ' The checks run from lowest to highest level, so the highest level that changed wins.
            ' If both the division and the zone differ, the result is ZONE.
            If mlSectorLevel <> GetUnitLevel(pRow, "Sector") Then
                lWriteOutLevel = WriteOutLevel.SECTOR
            End If
            If mlDivisionLevel <> GetUnitLevel(pRow, "Division") Then
                lWriteOutLevel = WriteOutLevel.DIV
            End If
            If mlBranchLevel <> GetUnitLevel(pRow, "Branch") Then
                lWriteOutLevel = WriteOutLevel.BRANCH
            End If
            If msZoneLevel <> GetZoneLevel(pRow) Then
                lWriteOutLevel = WriteOutLevel.ZONE
            End If

            ' At Sector level, any change at all ends the group.
            If msUnitName = "Sector" Then
                If lWriteOutLevel = WriteOutLevel.X Then
                    DoAccumulation(pRow)
                Else
                    'write it out
                    WriteOut(sReport)
                    ' The order matters. WriteOut uses the old stored codes and resets the totals.
                    ' Initialize then stores this row's codes, and only then is the row counted,
                    ' so its length goes to the new group.
                    mLastWriteOutLevel = lWriteOutLevel
                    Initialize(pRow, "Sector")
                    DoAccumulation(pRow)
                End If
                Exit Sub
            End If

            If msUnitName = "Division" Then
                ' At Division level, a change in sector alone keeps accumulating.
                If lWriteOutLevel <> WriteOutLevel.ZONE AndAlso _
                   lWriteOutLevel <> WriteOutLevel.BRANCH AndAlso _
                   lWriteOutLevel <> WriteOutLevel.DIV Then

                    DoAccumulation(pRow)
                Else
                    'write it out
                    WriteOut(sReport)
                    mLastWriteOutLevel = lWriteOutLevel
                    Initialize(pRow, "Division")
                    DoAccumulation(pRow)
                End If
                Exit Sub
            End If

            If msUnitName = "Branch" Then
                ' At Branch level, only a zone or branch change ends the group.
                If lWriteOutLevel <> WriteOutLevel.ZONE AndAlso _
                   lWriteOutLevel <> WriteOutLevel.BRANCH Then
                    DoAccumulation(pRow)
                Else
                    'write it out
                    WriteOut(sReport)
                    mLastWriteOutLevel = lWriteOutLevel
                    Initialize(pRow, "Branch")
                    DoAccumulation(pRow)
                End If
                Exit Sub
            End If

            If msUnitName = "Zone" Then
                ' At Zone level, only a zone change ends the group.
                If lWriteOutLevel <> WriteOutLevel.ZONE Then
                    DoAccumulation(pRow)
                Else
                    'write it out
                    WriteOut(sReport)
                    mLastWriteOutLevel = lWriteOutLevel
                    Initialize(pRow, "Zone")
                    DoAccumulation(pRow)
                End If
                Exit Sub
            End If

            ' Any other unit name never writes out, so every row adds to one running group.
            DoAccumulation(pRow)

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Appends one indented totals block for the current group and resets the group counters. In
    ''' Sector mode, it can first add zone, branch and division headings.
    ''' </summary>
    Friend Sub WriteOut(ByRef sReport As StringBuilder)

        Try

            Dim lSpaces As Integer
            Dim lDataSpaces As Integer
            Dim sName As String
            Dim sBranch As String
            Dim sDiv As String
            Dim sBranchOld As String
            Dim sDivOld As String
            Dim sZoneOld As String

            sName = ""

            Select Case msUnitName
                Case "Sector"
                    ' Name indent and data indent by level: Sector 15/22, Division 10/19, Branch
                    ' 5/12, Zone 0/5, other 0/19.
                    lSpaces = 15
                    lDataSpaces = lSpaces + 7
                    ' The row only supplies the field's domain. The code looked up is the stored
                    ' one of the group being written. Each heading is skipped if any name in it is
                    ' "unassigned".
                    If mLastWriteOutLevel = WriteOutLevel.DIV Then
                        sDiv = NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel)
                        If sDiv.ToLower <> "unassigned" Then
                            sReport.Append(vbCrLf & Space(10) & "Division:" & sDiv & vbCrLf)
                        End If
                    End If

                    If mLastWriteOutLevel = WriteOutLevel.BRANCH Then
                        sBranch = NameFromCodedValue(mpCurRow, "BranchID", mlBranchLevel)
                        sDiv = NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel)
                        If sBranch.ToLower <> "unassigned" AndAlso sDiv.ToLower <> "unassigned" Then
                            sReport.Append(vbCrLf & Space(5) & "Branch:" & sBranch & vbCrLf & vbCrLf & Space(10) & "Division:" & sDiv & vbCrLf)
                        End If
                    End If

                    If mLastWriteOutLevel = WriteOutLevel.ZONE Then
                        sBranch = NameFromCodedValue(mpCurRow, "BranchID", mlBranchLevel)
                        sDiv = NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel)
                        If msZoneLevel.ToLower <> "unassigned" AndAlso sBranch.ToLower <> "unassigned" AndAlso sDiv.ToLower <> "unassigned" Then
                            sReport.Append("Zone:" & msZoneLevel & vbCrLf & vbCrLf & Space(5) & "Branch:" & sBranch & vbCrLf & vbCrLf & Space(10) & "Division:" & sDiv & vbCrLf)
                        End If
                    End If
                    sName = NameFromCodedValue(mpLastRow, "SectorID", mlSectorLevel)


                    ' The first Sector write-out with all names assigned emits a full heading
                    ' once; after that, headings depend only on mLastWriteOutLevel.
                    If Not mbFirstWriteOut Then
                        sBranchOld = NameFromCodedValue(mpCurRow, "BranchID", mlBranchLevel)
                        sDivOld = NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel)
                        If msZoneLevel.ToLower <> "unassigned" AndAlso sBranchOld.ToLower <> "unassigned" AndAlso sDivOld.ToLower <> "unassigned" Then
                            sReport.Append(vbCrLf & "Zone:" & msZoneLevel & vbCrLf & vbCrLf & Space(5) & "Branch:" & NameFromCodedValue(mpCurRow, "BranchID", mlBranchLevel) & vbCrLf & vbCrLf & Space(10) & "Division:" & NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel) & vbCrLf)
                            mbFirstWriteOut = True
                        End If
                    End If


                Case "Division"
                    lSpaces = 10
                    lDataSpaces = lSpaces + 9
                    sName = NameFromCodedValue(mpCurRow, "DivisionID", mlDivisionLevel)
                Case "Branch"
                    lSpaces = 5
                    lDataSpaces = lSpaces + 7
                    sName = NameFromCodedValue(mpCurRow, "BranchID", mlBranchLevel)
                Case "Zone"
                    lSpaces = 0
                    lDataSpaces = lSpaces + 5
                    sName = msZoneLevel
                ' For other unit names, sName stays "", so a totals block is still written with an
                ' empty name.
                Case Else
                    lSpaces = 0
                    lDataSpaces = lSpaces + 19
            End Select

            ' Groups named "unassigned" are left out of the report, but their totals are still
            ' reset below.
            If sName.ToLower <> "unassigned" Then
                sReport.Append(vbCrLf & Space(lSpaces) & msUnitName & ":" & sName & " -- Totals")
                ' Each label plus its padding is 12 characters wide, so the values line up. In a
                ' culture with comma grouping, 12345.67 ft shows as "12,345.7".
                sReport.Append(vbCrLf & Space(lDataSpaces) & "Feet:" & Space(7) & mdFeet.ToString("#,#0.0"))
                sReport.Append(vbCrLf & Space(lDataSpaces) & "Meters:" & Space(5) & mdMeters.ToString("#,#0.0#"))
                sReport.Append(vbCrLf & Space(lDataSpaces) & "Miles:" & Space(6) & mdMiles.ToString("#,#0.0###"))
                sReport.Append(vbCrLf & Space(lDataSpaces) & "Kilometers:" & Space(1) & mdKilometers.ToString("#,#0.0###"))
                sReport.Append(vbCrLf & Space(lDataSpaces) & "Chains:" & Space(5) & mdChains.ToString("#,#0.0##") & vbCrLf)
            End If


            'reset counters
            mdFeet = 0.0R
            ' The all-groups feet total is not reset here.
            mdMeters = 0.0R
            mdMiles = 0.0R
            mdKilometers = 0.0R
            mdChains = 0.0R

        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' lIndex is matched against the codes in the field's coded value list. Returns "" when the field
    ''' has no coded value domain, no code matches or the lookup fails.
    ''' </summary>
    Private Function NameFromCodedValue(ByRef pRow As IRow, ByRef sFieldName As String, ByRef lIndex As Integer) As String

        Try

            NameFromCodedValue = ""

            Dim pCodedValueDomain As ICodedValueDomain
            Dim pDomain As IDomain
            Dim pField As IField
            Dim lFieldIndex As Integer

            ' The name comes from the field's coded value domain, not from the row's value; the
            ' code looked up is lIndex, converted to text.
            lFieldIndex = pRow.Fields.FindField(sFieldName)
            pField = pRow.Fields.Field(lFieldIndex)
            If Not pField.Domain Is Nothing Then
                pDomain = pField.Domain
                If TypeOf pDomain Is ICodedValueDomain Then
                    pCodedValueDomain = pDomain
                    NameFromCodedValue = GetNameForCode(pCodedValueDomain, CStr(lIndex))
                End If
            End If
        Catch ex As Exception
            modCom_Extension.LogError(ex.ToString)
            NameFromCodedValue = ""
        End Try

    End Function

End Class
