' Adds an ArcMap command that builds a text report of how fire perimeter area changed between
' history snapshots and shows it in a modal report form. OnCreate keeps the application hook and
' enables the command only inside ArcMap. Enabled also requires the FIMT workspace and a
' PerimeterSector layer with features. OnClick asks for confirmation, takes the FirePerimeter
' history layer's feature class and passes it to ReportPerimeterChange, which sorts snapshots,
' totals each one's area and lays out fixed-width rows with PadString. Option Compare Text makes
' the string equality used to group snapshots case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.Carto

''' <summary>
''' Inherits BaseCommand, so ArcMap reads the caption, message, tooltip and name from the base
''' fields the constructor fills.
''' </summary>
Public NotInheritable Class cmdChangeReport
    Inherits BaseCommand

    ''' <summary>
    ''' The hook object passed to OnCreate, used by OnClick for the FirePerimeter layer lookup.
    ''' </summary>
    Private m_application As IApplication
    ''' <summary>
    ''' The same hook cast to IMxApplication, or Nothing when the host is not ArcMap; Enabled uses
    ''' it for the PerimeterSector layer lookup.
    ''' </summary>
    Dim mMxApp As IMxApplication '20100418

    Public Sub New()
        MyBase.New()

        MyBase.m_caption = "Perimeter Change Report"
        MyBase.m_message = "Report changes in the fire perimeter using perimeter history features."
        MyBase.m_toolTip = "Perimeter Change Report"
        MyBase.m_name = "FIMTReportingNET_cmdChangeReport" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")
        ' Only a resource name is built here; any exception goes to the trace output under the
        ' "Invalid Bitmap" category rather than failing construction.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' Both fields refer to the one hook object, so m_application and mMxApp always
            ' describe the same host.
            m_application = hook
            mMxApp = TryCast(m_application, IMxApplication) 'Cast it 20100418
            ' Only the first command created with a hook fills the shared g_App; later commands
            ' leave it untouched.
            If g_App Is Nothing Then g_App = m_application 'turn on for Update

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' The framework evaluates this getter whenever it refreshes command state, so each check below
    ''' runs again on every refresh. Each step runs only if the previous one passed.
    ''' </summary>
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                Enabled = MyBase.Enabled
                If Enabled Then
                    ' The workspace check result is also stored in the shared g_HasFimtWorkSpace,
                    ' so other code sees the latest value.
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    Enabled = g_HasFimtWorkSpace
                End If
                If Enabled Then
                    Dim curInfo As clsFIMTLayerInfo
                    curInfo = GetFIMTLayerInfo(mMxApp, "PerimeterSector")
                    ' If the lookup returns Nothing, reading CurrentLayer throws and the Catch
                    ' below disables the command.
                    Enabled = Not (curInfo.CurrentLayer Is Nothing)
                    If Enabled Then
                        Enabled = LayerHasFeatures(curInfo.CurrentLayer)
                    End If
                End If
            Catch ex As Exception
                ' Any failure in the checks disables the command instead of letting the exception
                ' reach ArcMap.
                Enabled = False
            End Try
        End Get
    End Property


    ''' <summary>
    ''' Runs the report against the FirePerimeter history layer and shows the text in frmReport. Any
    ''' exception, such as a missing history layer, is logged and no form appears.
    ''' </summary>
    Public Overrides Sub OnClick()
        Try
            Dim msg As String = "This report should be run after copying" & vbNewLine
            msg += "the current Fire Perimeter to history." & vbNewLine & vbNewLine
            msg += "Do you want to run the report?"

            ' Answering No leaves before any layer or incident lookup is done.
            If MsgBox(msg, MsgBoxStyle.YesNo, "Perimeter Change Report") = MsgBoxResult.No Then Exit Sub

            Dim curIncInfo As IIncidentInfo = GetIncidentInfo()
            Dim curMissLayerInfo As clsFIMTLayerInfo
            Dim pHistLayer As IFeatureLayer = Nothing '20100720 Added to fix log file entries

            ' The report reads the FirePerimeter layer's history layer, not the PerimeterSector
            ' layer that Enabled checks.
            curMissLayerInfo = GetFIMTLayerInfo(m_application, "FirePerimeter")

            pHistLayer = curMissLayerInfo.CurrentHistLayer
            ' The report string is built before the form is constructed; Using disposes the form
            ' once the modal dialog closes.
            Using myFrm As New frmReport(curIncInfo, ReportPerimeterChange((pHistLayer.FeatureClass)), "Perimeter Change Report")
                myFrm.ShowDialog()
            End Using
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub


#Region "Report Perimeter Change"
    ''' <summary>
    ''' Walks the history features sorted by date and time and groups consecutive features with the
    ''' same date text and time. It sums AutoAcres and AutoHectares per group and prints one row per
    ''' group with the change from the previous group. Example: rows (06/01, 0800, 10 ac), (06/01,
    ''' 0800, 5 ac), (06/02, 0800, 20 ac) give 15 ac with NA change, then 20 ac with change 5.
    ''' Returns "" on any error.
    ''' </summary>
    Private Function ReportPerimeterChange(ByRef pHistFeatCls As IFeatureClass) As String
        Try
            Dim Col1 As Short
            Dim Col2 As Short
            Dim Col3 As Short
            Dim Col4 As Short
            Dim Col5 As Short
            Dim Col6 As Short
            Dim Col7 As Short
            Dim CurAcres As Double
            Dim RepAcres As String
            Dim ChgAcres As Double
            Dim CurHect As Double
            Dim RepHect As String
            Dim ChgHect As Double
            Dim PrevDate As String
            Dim PrevTime As String
            Dim Printed As Boolean
            Dim tmpDate As Object
            Dim FieldID1 As Integer
            Dim FieldID2 As Integer
            Dim FieldID3 As Integer
            Dim FieldID4 As Integer
            Dim Rows As ICursor = Nothing
            Dim row As IRow
            Dim Feat As IFeature
            Dim TabCls As ITable = Nothing
            Dim TabSort As ITableSort
            Dim Query As IQueryFilter
            Dim Hdr1Str As String

            ' The feature class is used through its ITable interface so TableSort and FindField
            ' can work on it.
            TabCls = pHistFeatCls                                             'Connect Features to Table
            Query = New QueryFilter                                         'Query class to sort table
            TabSort = New TableSort                                         'Table sort object
            Hdr1Str = "SnapshotDate, SnapshotTime"                          'Sort by date and time
            With TabSort                                                    'Set Sort Object Parameters
                .Fields = Hdr1Str                                           '
                .Ascending("SnapshotDate") = True                 '
                .Ascending("SnapshotTime") = True                 '
                .QueryFilter = Query                                        '
                .Table = TabCls                                             '
            End With                                                        '
            ' Sort must run before Rows is read; TabSort.Rows returns a cursor in SnapshotDate,
            ' then SnapshotTime order.
            TabSort.Sort((Nothing))                                         'Added 5/15/02

            ' Every row and feature registered with ComReleaser is released when the Using block
            ' ends, even if an exception leaves it early.
            Using ComReleaser As New ESRI.ArcGIS.ADF.ComReleaser 'The using statement will automatically call Dispose() that will do the ReleaseComObject calls.
                Rows = TabSort.Rows                                ' only manage top level COM objects, that is the only ones you can get by calling VB-style New (or CreateObject) or calling ArcObjects methods that begin with the word create (like QueryInterface).
                If Not Rows Is Nothing Then ComReleaser.ManageLifetime(Rows)

                FieldID1 = TabCls.FindField("SnapshotDate")                        'Date Field Index
                FieldID4 = TabCls.FindField("SnapshotTime")                        'Time Field Index
                FieldID2 = TabCls.FindField("AutoAcres")                    '
                FieldID3 = TabCls.FindField("AutoHectares")                   '
                ' The date column is one wider than today's formatted date, so a 10-character date
                ' gives width 11, with a floor of 5.
                Col1 = Len(Today.ToString("MM/dd/yyyy")) + 1                '
                If Col1 < 5 Then Col1 = 5                                   'Date
                Col4 = 6                                                    'Time
                Col2 = 11                                                   'Acres
                Col5 = 11                                                   'Hectares
                Col3 = 14                                                   'Change Acres
                Col6 = 17                                                   'Change Hectares
                ' With an 11-wide date column the total is 11+6+11+11+14+17 = 70, the length of
                ' the dashed rule below.
                Col7 = Col1 + Col4 + Col2 + Col5 + Col3 + Col6              ' length of total next table line
                Dim incInfo As IIncidentInfo = GetIncidentInfo()

                Hdr1Str = "PERIMETER CHANGE REPORT: " & incInfo.IncidentName & " (" & incInfo.IncidentUnitId & incInfo.IncidentNumber & ") " & Now.ToString("F") & vbCrLf & vbCrLf
                Hdr1Str &= New String("-", Col7) & vbCrLf                             'Draw a line across the printout

                Hdr1Str &= vbCrLf
                Hdr1Str &= PadString("DATE", Col1)                                'Add Date header
                Hdr1Str &= PadString("TIME", Col4)                                'Add Time header
                Hdr1Str &= PadString("ACRES", Col2)                                'Add Acres header
                Hdr1Str &= PadString("HECTARES", Col5)                                'Add Hectares header
                Hdr1Str &= PadString("CHANGE ACRES", Col3)                                'Add Change Acres header
                Hdr1Str &= PadString("CHANGE HECTARES", Col6)                                'Add Change Hectares header
                Hdr1Str &= vbCrLf                                                 '

                PrevDate = ""                                           'Previous date string
                PrevTime = ""                                           'Previous date string
                ' True means the next row begins the first group; it is never set back to True
                ' after the first row.
                Printed = True                                              'First geofix
                ' Stays False until the first group's row, with NA changes, has been written.
                Dim FirstRec As Boolean = False                                           'First record

                ' These hold the previous printed group's totals as Strings, so every assignment
                ' and subtraction goes through implicit number/text conversion.
                RepAcres = 0                                            'Previous report acres
                RepHect = 0                                          'Previous report Hectares
                row = Rows.NextRow
                Do While Not row Is Nothing

                    ComReleaser.ManageLifetime(row)
                    ' Each row is fetched again as a feature by its OID, and all field values are
                    ' read from that feature.
                    Feat = pHistFeatCls.GetFeature(row.OID)
                    ComReleaser.ManageLifetime(Feat)

                    If Printed = True Then                              'First geofix record
                        tmpDate = Feat.Value(FieldID1)            'Get current feature date
                        If IsDBNull(tmpDate) Then                       'Null Date
                            PrevDate = ""                               'Null previous date
                        Else                                            'Initialize previous date
                            PrevDate = Format(tmpDate, "MM/dd/yyyy")   '
                        End If                                          '
                        ' A null time becomes "0000" so null-time snapshots still compare equal to
                        ' each other when grouping.
                        PrevTime = IIf(IsDBNull(Feat.Value(FieldID4)), "0000", Feat.Value(FieldID4))     'Initialize previous time
                        CurAcres = IIf(IsDBNull(Feat.Value(FieldID2)), 0, Feat.Value(FieldID2))               'Accumulate acres
                        CurHect = IIf(IsDBNull(Feat.Value(FieldID3)), 0, Feat.Value(FieldID3))               'Accumulate acres
                        Printed = False                                 '
                    ElseIf Format(Feat.Value(FieldID1), "MM/dd/yyyy") = PrevDate And IIf(IsDBNull(Feat.Value(FieldID4)), "0000", Feat.Value(FieldID4)) = PrevTime Then       'Same date and time
                        If Not IsDBNull(Feat.Value(FieldID2)) Then CurAcres = CurAcres + Feat.Value(FieldID2)           'Accumulate acres
                        If Not IsDBNull(Feat.Value(FieldID3)) Then CurHect = CurHect + Feat.Value(FieldID3)           'Accumulate acres
                    Else                                                'Different date
                        ' A change in date or time closes the current group, which is printed
                        ' before the new group starts.
                        If FirstRec = True Then                          'Did it print
                            ChgAcres = CurAcres - RepAcres              'Subtract previous acres
                            ChgHect = CurHect - RepHect                 'Subtract previous acres
                            ' FormatNumber rounds to two decimals with no digit grouping and no
                            ' leading zero, so 0.5 prints as ".50".
                            Hdr1Str &= vbCrLf & _
                                            PadString(PrevDate, Col1) & _
                                            PadString(PrevTime, Col4) & _
                                            PadString(FormatNumber(Math.Round(CurAcres, 2), 2, TriState.False, TriState.False, TriState.False), Col2) & _
                                            PadString(FormatNumber(Math.Round(CurHect, 2), 2, TriState.False, TriState.False, TriState.False), Col5) & _
                                            PadString(FormatNumber(Math.Round(ChgAcres, 2), 2, TriState.False, TriState.False, TriState.False), Col3) & _
                                            PadString(FormatNumber(Math.Round(ChgHect, 2), 2, TriState.False, TriState.False, TriState.False), Col6)
                            RepAcres = CurAcres                     'Set previous acres
                            RepHect = CurHect                     'Set previous acres
                        Else
                            ' The first printed group has no earlier total to compare with, so
                            ' both change columns show NA.
                            Hdr1Str &= vbCrLf & PadString(PrevDate, Col1) & PadString(PrevTime, Col4) & PadString(FormatNumber(Math.Round(CurAcres, 2), 2, TriState.False, TriState.False, TriState.False), Col2) & PadString(FormatNumber(Math.Round(CurHect, 2), 2, TriState.False, TriState.False, TriState.False), Col5) & PadString("NA", Col3) & PadString("NA", Col6) 'Print NA for missing first geofix
                            RepAcres = CurAcres                     'Set previous acres
                            RepHect = CurHect                     'Set previous acres
                            FirstRec = True                          'Set printed flag
                        End If
                        ' Starts the new group from the current feature, resetting the totals to
                        ' its own areas (0 when null).
                        tmpDate = Feat.Value(FieldID1)            'Get current feature date
                        If IsDBNull(tmpDate) Then                       'Null Date
                            PrevDate = ""                               'Null previous date
                        Else                                            'Initialize previous date
                            PrevDate = Format(tmpDate, "MM/dd/yyyy")   '
                        End If                                          '
                        PrevTime = IIf(IsDBNull(Feat.Value(FieldID4)), "0000", Feat.Value(FieldID4))           'Initialize previous time
                        CurAcres = IIf(IsDBNull(Feat.Value(FieldID2)), 0, Feat.Value(FieldID2))               'Accumulate acres
                        CurHect = IIf(IsDBNull(Feat.Value(FieldID3)), 0, Feat.Value(FieldID3))               'Accumulate acres
                    End If
                    row = Rows.NextRow
                Loop
            End Using
            Rows = Nothing
            TabCls = Nothing

            ' The last group is never closed inside the loop, so it is printed here. With no rows
            ' it prints blank date and time and zeros; with a single group its change equals its
            ' own total, since the previous total is still "0".
            ChgAcres = CurAcres - RepAcres
            ChgHect = CurHect - RepHect

            ' This last row uses "#,#0.0#", which groups thousands and shows one or two decimals,
            ' unlike the FormatNumber rows above.
            Hdr1Str &= vbCrLf & PadString(PrevDate, Col1) & PadString(PrevTime, Col4) & PadString(CurAcres.ToString("#,#0.0#"), Col2) & PadString(CurHect.ToString("#,#0.0#"), Col5) & PadString(ChgAcres.ToString("#,#0.0#"), Col3) & PadString(ChgHect.ToString("#,#0.0#"), Col6)

            Return Hdr1Str
        Catch ex As Exception
            LogError(ex.ToString())
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns how many spaces would bring CurString up to Difference characters, never below 0;
    ''' for example "ACRES" at 11 gives 6.
    ''' </summary>
    Private Function GetPad(ByRef CurString As String, ByRef Difference As Short) As Short
        Try
            Dim Len1 As Short
            Len1 = CShort(Trim(CStr(Len(CurString))))
            GetPad = Difference - Len1
            If GetPad < 0 Then GetPad = 0
        Catch ex As Exception
            LogError(ex.ToString())
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Right-aligns strInput in a field of Length characters by adding leading spaces, so
    ''' PadString("TIME", 6) gives "  TIME". Input longer than the field is replaced by asterisks.
    ''' </summary>
    Private Function PadString(ByRef strInput As String, ByRef Length As Short) As String
        Try
            Dim Padding As Short
            Padding = Length - Len(strInput)            'Padding length
            Select Case Padding
                Case 0                                  'No Padding
                    PadString = strInput                'Return Input string
                ' An overlong value becomes Length asterisks instead of being cut off, so the
                ' columns stay aligned.
                Case Is < 0								'Negative padding
                    PadString = New String("*", Length)       'Return asterics
                Case Else
                    PadString = New String(" ", Padding) & strInput    'Pad string
            End Select
        Catch ex As Exception
            LogError(ex.ToString())
            Return ""
        End Try
    End Function
#End Region

End Class
