' Places a page-layout tool in ArcMap that, on a left click, builds a fire point coordinate table
' as a single text element at the clicked spot. The click passes the page point to AddTextTable,
' which shows the options dialog and turns its choices into a where clause, a field list and
' matching column headings. It then sorts the Firepoint layer's rows and fills the shared strArr
' grid with formatted cell values. CreateFlatTable turns that grid into monospaced text through
' PadString, while FormatCoord, CreateMGRS and GetDomainStr format single cells. Option Compare
' Text makes the = comparisons, Select Case and InStr here case-insensitive, so tokens such as
' "lst" or "gdb" match in any case.
Option Compare Text

Imports ESRI.ArcGIS.ADF

Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports System.Drawing
Imports System.Diagnostics
Imports System

Partial Public NotInheritable Class toolAddFirepointTab
    Inherits BaseTool

    '   A class constructor for the command.
    Public Sub New()
        MyBase.New()

        m_caption = "Add FirePoint Table"
        m_message = "Brings up a dialog to add a FirePoint Coordinate table to the layout page."
        m_toolTip = "Add FirePoint Table"
        m_name = "FIMTReportingNET_cmdAddFirepointTab"
        '   Get the cursor displayed by the tool.
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' The cursor is read from an embedded resource named after the type, for example
            ' "toolAddFirepointTab.cur"; if that fails the error goes only to Trace and m_cursor
            ' stays unset, so the tool keeps the default cursor.
            m_cursor = New System.Windows.Forms.Cursor(Me.GetType(), Me.GetType().Name + ".cur")
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    '   If this tool receives an application object from its OnCreate method,
    '   it is held as the private member m_application and becomes available
    '   for this tool to use.
    Private m_application As IApplication
    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    ''' <remarks></remarks>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With no hook nothing is stored and m_enabled is left as is, so the tool stays disabled
        ' through MyBase.Enabled.
        If hook IsNot Nothing Then
            ' g_App is only filled by the first tool to be created, so it holds that tool's
            ' application reference for the other code that reads it.
            m_application = CType(hook, IApplication)

            '   Windows Default Editing Tools can be used with the 
            '   m_application reference, from any Add-in basecommand.
            '
            If g_App Is Nothing Then

                '   Specify Application for the Editting Global
                '
                g_App = m_application

            End If

            'Disable if it is not ArcMAP
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
            Else
                m_enabled = False
            End If

        End If
    End Sub
    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Enabled needs three things: the base class flag set in OnCreate, a FIMT workspace,
            ' and the page layout as the active view. It also refreshes the shared
            ' g_HasFimtWorkSpace on each poll, and any exception returns False.
            Try
                Dim pEnabled As Boolean = MyBase.Enabled
                Dim bRetBool As Boolean

                If pEnabled Then
                    g_HasFimtWorkSpace = HasFimtWorkspace()
                    pEnabled = g_HasFimtWorkSpace
                End If

                ' Stays False when the earlier checks failed, so the layout test below only
                ' decides the result once pEnabled is still True.
                Dim bCorrectActiveView As Boolean = False
                Dim pMxDoc As IMxDocument = m_application.Document

                If pEnabled Then
                    If Not pMxDoc.ActiveView Is pMxDoc.PageLayout Then
                        bCorrectActiveView = False
                    Else
                        bCorrectActiveView = True
                    End If
                End If

                Return bCorrectActiveView
            Catch ex As Exception
                Return False
            End Try

        End Get
    End Property


    '   Occurs when this command is clicked
    Public Overrides Sub OnClick()

    End Sub

    Public Overrides Sub OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)
        Try
            ' Only the left button (1) acts; other buttons are ignored.
            If Button = 1 Then
                Dim pMxApp As IMxApplication = m_application
                Dim pMxDoc As IMxDocument = m_application.Document
                ' The pixel position is turned into page units through the display's
                ' transformation, so the table is anchored where the user clicked on the layout.
                Dim pPnt As IPoint = pMxApp.Display.DisplayTransformation.ToMapPoint(X, Y)

                Call AddTextTable(pMxApp, pPnt)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Public Overrides Sub OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub

    Public Overrides Sub OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer)

    End Sub
    ''' <summary>
    ''' Cell grid shared by AddTextTable and CreateFlatTable: first index is the column, second is
    ''' the row, and row 0 holds the headers.
    ''' </summary>
    Private strArr(,) As String = New String(0, 0) {}
    Private Sub AddTextTable(ByRef pMXApp As IMxApplication, ByRef pPnt As IPoint)
        Dim pDlg As frmAddFirePointTab = Nothing
        Try
            Dim pMxDoc As IMxDocument = m_application.Document
            Dim pView As IActiveView = CType(pMxDoc.PageLayout, IActiveView)
            Dim pMap As IMap = pView.FocusMap
            Dim pGC As IGraphicsContainerSelect = pMxDoc.PageLayout
            Dim i As Integer

            ' Clears the layout selection so only the new table stays in view as the latest added
            ' element.
            pGC.UnselectAllElements()

            Dim pIncInfo As IIncidentInfo = GetIncidentInfo()
            Dim pFirePointLayer As IFeatureLayer = Nothing

            pFirePointLayer = FindFIMTLayer(pMap, "Firepoint", pIncInfo.IncidentWorkspace)

            Dim pWorkspaceDomains As IWorkspaceDomains = pIncInfo.IncidentWorkspace
            ' The coded value domain is used both to fill the type list in the dialog and to turn
            ' stored PTType codes into names in the table.
            Dim pDomain As IDomain = pWorkspaceDomains.DomainByName("FIMTFirepointType")
            Dim pDomValues As ICodedValueDomain = pDomain

            Dim pFirepointTable As ITable = Nothing
            Dim pFirePointCursor As ICursor = Nothing

            pDlg = New frmAddFirePointTab
            pDlg.TypeDomain = pDomValues
            pDlg.ShowDialog()

            If pDlg.Cancelled = False Then
                ' SettingsChecked is read as three comma-separated tokens: row choice ("lst",
                ' "sel" or anything else for all rows), "yes" to include the type column, and
                ' "label", "name" or anything else for both.
                Dim arrSetChk() As String = pDlg.SettingsChecked.Split(",")
                Dim str As String
                Dim j As Integer
                '   Set WHERE statement based on what was selected
                If arrSetChk(0) = "lst" Then
                    ' "gdb" workspaces quote field names in double quotes and the others in square
                    ' brackets. For example SelectedValues "1,3" gives "PTType" IN (1,3).
                    If pIncInfo.IncidentWrkspcType = "gdb" Then
                        str = "" & Chr(34) & "PTType" & Chr(34) & " IN (" & pDlg.SelectedValues & ")"
                    Else
                        str = "[" & "PTType" & "] IN (" & pDlg.SelectedValues & ")"
                    End If
                ElseIf arrSetChk(0) = "sel" Then
                    Dim pFS As IFeatureSelection
                    pFS = pFirePointLayer
                    Dim pSelSet As ISelectionSet
                    pSelSet = pFS.SelectionSet
                    Dim pIDs As IEnumIDs
                    pIDs = pSelSet.IDs
                    If pIncInfo.IncidentWrkspcType = "gdb" Then
                        str = "" & Chr(34) & "OBJECTID" & Chr(34) & " IN ("
                    Else
                        str = "[" & "OBJECTID" & "] IN ("
                    End If
                    ' Each selected ObjectID is followed by a comma; the last comma is cut off
                    ' below, so IDs 4 and 9 give "OBJECTID" IN (4,9).
                    For j = 1 To pSelSet.Count
                        str = str & pIDs.Next & ","
                    Next j
                    pIDs.Reset()
                    pIDs = Nothing
                    str = Left(str, Len(str) - 1) & ")"
                Else
                    If pIncInfo.IncidentWrkspcType = "gdb" Then
                        str = "" & Chr(34) & "OBJECTID" & Chr(34) & " > 0"
                    Else
                        str = "[" & "OBJECTID" & "] > 0"
                    End If
                End If

                '   Set Field Name
                Dim strField As String = ""
                Dim strName As String = ""
                Dim strColName As String = ""
                Dim icntTemp As Integer = 0
                ' strField lists table fields and strColName lists headings in the same order;
                ' icntTemp counts the columns as they are added.
                If arrSetChk(1) = "yes" Then
                    strField = strField & "PTType" & ","
                    strColName = strColName & "TYPE" & ","
                    icntTemp += 1
                End If
                If arrSetChk(2) = "label" Then
                    strField = strField & "Label" & ","
                    strColName = strColName & "LABEL" & ","
                    icntTemp += 1
                ElseIf arrSetChk(2) = "name" Then
                    strField = strField & "PointName" & ","
                    strColName = strColName & "NAME" & ","
                    icntTemp += 1
                Else
                    strField = strField & "Label" & "," & "PointName" & ","
                    strColName = strColName & "LABEL" & "," & "NAME" & ","
                    icntTemp += 2
                End If

                ' strName is taken before any coordinate fields are added, so the sort only uses
                ' type, label and name, e.g. "PTType,Label,PointName".
                strName = strName & Left(strField, Len(strField) - 1)

                Dim arrCoordTypes() As String = pDlg.SelectedCoordTypes.Split(",")
                Dim strCoordType As String
                For i = LBound(arrCoordTypes) To UBound(arrCoordTypes)
                    strCoordType = arrCoordTypes(i)
                    Select Case strCoordType
                        Case "Decimal Degrees"
                            ' All three degree formats read the same AutoLongitude/AutoLatitude
                            ' fields; only the heading differs, and FormatCoord later picks the
                            ' format from the suffix after "_".
                            strField = strField & "AutoLongitude" & "," & "AutoLatitude" & ","
                            strColName = strColName & "LON_DD" & "," & "LAT_DD" & ","
                            icntTemp = icntTemp + 2
                        Case "Degrees Decimal Minutes"
                            strField = strField & "AutoLongitude" & "," & "AutoLatitude" & ","
                            strColName = strColName & "LON_DM" & "," & "LAT_DM" & ","
                            icntTemp = icntTemp + 2
                        Case "Degrees Minutes Seconds"
                            strField = strField & "AutoLongitude" & "," & "AutoLatitude" & ","
                            strColName = strColName & "LON_DMS" & "," & "LAT_DMS" & ","
                            icntTemp = icntTemp + 2
                        Case "Data View Coordinates"
                            strField = strField & "AutoXCoord" & "," & "AutoYCoord" & ","
                            strColName = strColName & "X" & "," & "Y" & ","
                            icntTemp = icntTemp + 2
                        Case "US National Grid"
                            ' USNG and MGRS add two fields but only one heading, so from this
                            ' point InputNames runs ahead of InputString by two entries per grid
                            ' column; the cell loop reads the latitude at i + 1 because of this.
                            strField = strField & "AutoLongitude" & "," & "AutoLatitude" & ","
                            strColName = strColName & "USNG" & ","
                            icntTemp = icntTemp + 1
                        Case "Military Grid Ref. System"
                            strField = strField & "AutoLongitude" & "," & "AutoLatitude" & ","
                            strColName = strColName & "MGRS" & ","
                            icntTemp = icntTemp + 1
                    End Select
                Next i

                ' Removes the trailing comma that each append leaves behind.
                strField = Left(strField, Len(strField) - 1)
                strColName = Left(strColName, Len(strColName) - 1)

                Dim pFireFeatClass As IFeatureClass = pFirePointLayer.FeatureClass
                pFirepointTable = pFireFeatClass
                Dim pQF As IQueryFilter = New QueryFilter
                pQF.WhereClause = str
                ' The rows are sorted ascending on every field in strName, in that order, and
                ' limited by the where clause built above.
                Dim pTSort As ITableSort = New TableSort
                Dim arrName() As String
                arrName = strName.Split(",")
                With pTSort
                    .Fields = strName
                    For i = LBound(arrName) To UBound(arrName)
                        .Ascending(arrName(i)) = True
                    Next i
                    .QueryFilter = pQF
                    .Table = pFirepointTable
                End With
                pTSort.Sort(Nothing)

                'Create Firepoint table Row
                Dim InputString() As String
                ' The ComReleaser releases the cursor and each fetched row when the Using block
                ' ends.
                Using comReleaser As New ComReleaser
                    pFirePointCursor = pTSort.Rows
                    If Not (pFirePointCursor Is Nothing) Then comReleaser.ManageLifetime(pFirePointCursor)
                    '   Utilize Column headers
                    InputString = strColName.Split(",")

                    Dim InputNames() As String
                    InputNames = strField.Split(",")

                    'Size the array
                    ReDim strArr(UBound(InputString), 1)
                    Dim Val As Object
                    Dim r As Integer
                    Dim pFPRow As IRow

                    'add column headers
                    For i = LBound(InputString) To UBound(InputString)
                        strArr(i, 0) = InputString(i)
                    Next i

                    Dim sVal As String
                    Dim bUsngMgrs As Boolean = False

                    'Now loop through the rest of the data
                    r = 0
                    pFPRow = pFirePointCursor.NextRow()
                    Do While Not pFPRow Is Nothing
                        comReleaser.ManageLifetime(pFPRow)
                        r = r + 1
                        'increase row array by one and store new values in array
                        ReDim Preserve strArr(UBound(InputString), r)
                        For i = LBound(InputString) To UBound(InputString)
                            'NOTE: IsDBNull does not appear to be working in the Getvalue Query
                            ' So we build it again in the array of attributes
                            Val = pFPRow.Value(pFPRow.Fields.FindField(InputNames(i)))
                            If Not IsDBNull(Val) Then
                                sVal = Val
                            Else
                                sVal = ""
                            End If
                            ' Cells whose heading starts with LON or LAT are formatted by
                            ' FormatCoord, which reads the heading suffix (DD, DM or DMS) to
                            ' choose the format.
                            If IsNumeric(sVal) And (Left$(InputString(i), 3) = "LON" Or Left$(InputString(i), 3) = "LAT") Then
                                strArr(i, r) = FormatCoord(CDbl(sVal), InputString(i), Left$(InputString(i), 3))
                            ElseIf IsNumeric(sVal) And (InputString(i) = "X" Or InputString(i) = "Y") Then
                                ' For example 1234567.89 becomes " 1,234,567.9"; positive values
                                ' get a leading space so they line up with negative ones.
                                strArr(i, r) = CDbl(sVal).ToString(" #,##0.0;-#,##0.0; #,##0.0")
                            ElseIf IsNumeric(sVal) And InputString(i) = "USNG" Then
                                ' The USNG cell reads the longitude from the current field and the
                                ' latitude from the next field, and sets bUsngMgrs so a later MGRS
                                ' column knows the field indices have shifted.
                                strArr(i, r) = CreateMGRS(CDbl(sVal), pFPRow.Value(pFPRow.Fields.FindField(InputNames(i + 1))), "USNG")
                                bUsngMgrs = True
                            ElseIf IsNumeric(sVal) And InputString(i) = "MGRS" Then
                                ' After a USNG column InputNames is one entry further ahead, so
                                ' the MGRS column reads its longitude and latitude at i + 1 and i
                                ' + 2 instead of i and i + 1.
                                If bUsngMgrs Then
                                    strArr(i, r) = CreateMGRS(pFPRow.Value(pFPRow.Fields.FindField(InputNames(i + 1))), pFPRow.Value(pFPRow.Fields.FindField(InputNames(i + 2))), "MGRS")
                                Else
                                    strArr(i, r) = CreateMGRS(CDbl(sVal), pFPRow.Value(pFPRow.Fields.FindField(InputNames(i + 1))), "MGRS")
                                End If
                            ElseIf InStr(InputNames(i), "Type") > 0 Then
                                strArr(i, r) = GetDomainStr(pDomValues, sVal)
                            ElseIf InputString(i) = "XUSNG" Or InputString(i) = "XMGRS" Then
                                strArr(i, r) = ""
                            Else
                                strArr(i, r) = sVal
                            End If
                        Next i
                        pFPRow = pFirePointCursor.NextRow
                    Loop
                End Using
                'Create text Element
                Dim pTxtElem As ITextElement = New TextElement
                ' The column count is taken from the headings, which is the first dimension of
                ' strArr.
                pTxtElem.Text = CreateFlatTable(UBound(InputString) + 1)

                Dim pTxtSym As IFormattedTextSymbol = New TextSymbol
                Dim pTxtFont As stdole.IFontDisp = New stdole.StdFont
                ' Set font styles.
                pTxtFont.Name = "Courier New"
                pTxtFont.Size = 7
                pTxtSym.Font = pTxtFont
                pTxtSym.HorizontalAlignment = esriTextHorizontalAlignment.esriTHALeft
                pTxtSym.VerticalAlignment = esriTextVerticalAlignment.esriTVATop
                pTxtElem.Symbol = pTxtSym

                'Set the geometry of the element.
                Dim pEnv As IEnvelope = New Envelope
                pEnv.XMin = pPnt.X
                pEnv.YMin = pPnt.Y
                ' The small envelope only fixes the anchor at the click point; with left and top
                ' alignment the text is placed from that corner.
                pEnv.Width = 0.01
                pEnv.Height = 0.01
                Dim pElement As IElement = pTxtElem
                pElement.Geometry = pEnv

                'Add the element to the graphics container and refresh the PageLayout view.
                Dim pGraphicsContainer As IGraphicsContainer = pMxDoc.PageLayout
                pGraphicsContainer.AddElement(pElement, 0)

                ' Only the graphics phase is redrawn, since nothing else on the layout changed.
                pView.PartialRefresh(esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
                pView.ContentsChanged()

            End If

            pFirePointCursor = Nothing

            ' The dialog is closed, disposed and set to Nothing here so the Finally block does not
            ' dispose it again; if an exception is raised first, Finally disposes it instead.
            pDlg.Close()
            pDlg.Dispose()
            pDlg = Nothing

            pFirePointLayer = Nothing

        Catch ex As Exception
            LogError(ex.ToString)
        Finally
            If pDlg IsNot Nothing Then pDlg.Dispose()
        End Try


    End Sub
    ''' <summary>
    ''' Lays strArr (columns by rows, headers in row 0) out as fixed-width text for a monospaced
    ''' font: each column is padded by PadString to its widest value, columns are two spaces
    ''' apart and each row ends with a line break.
    ''' </summary>
    Private Function CreateFlatTable(ByVal iNumCols As Integer) As String
        ' Two passes: the first finds each column's widest trimmed value across all rows including
        ' the header, and the second pads every cell to that width.
        Try
            Dim iCol As Integer
            Dim iRow As Integer
            Dim iWidth(iNumCols - 1) As Short
            Dim sLine As String
            Dim sTable As String = ""
            For iCol = 0 To iNumCols - 1
                For iRow = 0 To UBound(strArr, 2)
                    If Len(Trim(strArr(iCol, iRow))) > iWidth(iCol) Then iWidth(iCol) = Len(Trim(strArr(iCol, iRow)))
                Next iRow
            Next iCol
            For iRow = 0 To UBound(strArr, 2)
                sLine = ""
                For iCol = 0 To iNumCols - 1
                    sLine = sLine & PadString(strArr(iCol, iRow), iWidth(iCol)) & "  "
                Next iCol
                ' RTrim drops the padding and the two-space gap after the last column, so lines
                ' end at their last visible character.
                sTable = sTable & RTrim(sLine) & vbCrLf
            Next iRow
            CreateFlatTable = sTable
        Catch ex As Exception
            LogError(ex.ToString)
            CreateFlatTable = ""
        End Try
    End Function
    Private Function PadString(ByRef sVal As String, ByRef inWidth As Short) As String
        Try
            Dim i
            Dim sTemp As String = ""
            ' A negative sLen (value wider than inWidth) makes both loops run zero times, so the
            ' value is returned trimmed and not cut.
            Dim sLen As Short = inWidth - Len(Trim(sVal))
            ' Numbers are right-aligned and text is left-aligned. For width 6, "12.5" gives "
            ' 12.5" and "AB" gives "AB    ".
            If IsNumeric(Trim(sVal)) Then
                For i = 1 To sLen
                    sTemp = sTemp & " "
                Next
                sTemp = sTemp & Trim(sVal)
            Else
                sTemp = sTemp & Trim(sVal)
                For i = 1 To sLen
                    sTemp = sTemp & " "
                Next
            End If
            PadString = sTemp
        Catch ex As Exception
            LogError(ex.ToString)
            PadString = ""
        End Try
    End Function
    Private Function GetDomainStr(ByRef pCVDomain As ICodedValueDomain, ByRef strVal As String) As String
        Try
            Dim strTemp As String = ""
            Dim ilstItem As Integer
            ' Scans the coded values in order and returns the name of the first code that matches
            ' ignoring case; if none matches the result is "".
            For ilstItem = 0 To pCVDomain.CodeCount - 1
                If UCase(pCVDomain.Value(ilstItem)) = UCase(strVal) Then
                    strTemp = pCVDomain.Name(ilstItem)
                    Exit For
                End If
            Next

            GetDomainStr = strTemp
        Catch ex As Exception
            LogError(ex.ToString())
            GetDomainStr = ""
        End Try
    End Function
    Private Function FormatCoord(ByRef Coord As Double, ByRef strFormat As String, ByRef strDir As String) As String
        Try
            Dim iSgn As Double
            Dim dVal As Double
            Dim iDeg As Double
            Dim iMin As Double
            Dim dSec As Double
            Dim strSigned As String
            Dim strDecForm As String

            ' A negative coordinate sets iSgn to -1, which in the And/Not tests below picks W for
            ' longitude and S for latitude; zero or positive gives E or N.
            If Coord < 0 Then iSgn = -1 Else iSgn = 0

            dVal = Math.Abs(Coord)

            If iSgn And strDir = "LON" Then
                strSigned = "W"
            ElseIf iSgn And strDir = "LAT" Then
                strSigned = "S"
            ElseIf Not (iSgn) And strDir = "LON" Then
                strSigned = "E"
            Else
                strSigned = "N"
            End If

            ' Takes the text after the first "_", so "LON_DMS" gives "DMS" and "LAT_DD" gives
            ' "DD", which falls to the decimal degree case.
            strDecForm = Right$(strFormat, Len(strFormat) - InStr(strFormat, "_"))

            Select Case strDecForm
                Case "DMS" 'Degrees Decimal Seconds
                    ' Example -122.5125 with "LON_DMS": dVal 122.5125, degrees 122, minutes 30.75,
                    ' seconds 45.0, giving "122 30 45.0 W".
                    iDeg = Int(dVal)
                    iMin = (dVal - iDeg) * 60
                    dSec = (iMin - Int(iMin)) * 60
                    iMin = Int(iMin)
                    dSec = Math.Round(dSec, 1)
                    ' Rounding to one decimal can reach 60.0 seconds (for example 59.96), so it
                    ' carries into minutes, and a minute value of 60 then carries into degrees.
                    If dSec = 60 Then
                        iMin = iMin + 1
                        dSec = 0
                    End If
                    If iMin = 60 Then
                        iDeg = iDeg + 1
                        iMin = 0
                    End If
                    FormatCoord = CStr(iDeg) & IIf(iMin < 10, " 0", " ") & CStr(iMin) & IIf(dSec < 10, " 0", " ") & dSec.ToString("#0.0") & " " & strSigned
                Case "DM" 'Degrees Decimal Minutes
                    iDeg = Int(dVal)
                    iMin = (dVal - iDeg) * 60
                    iMin = Math.Round(iMin, 3)
                    If iMin = 60 Then
                        iDeg = iDeg + 1
                        iMin = 0
                    End If
                    ' Minutes below 10 get a leading zero, e.g. 45.0625 N becomes "45 03.750 N".
                    FormatCoord = CStr(iDeg) & IIf(iMin < 10, " 0", " ") & iMin.ToString("#0.000") & " " & strSigned
                Case Else 'Decimal Degrees
                    ' Decimal degrees keep the sign instead of a hemisphere letter; -122.512345
                    ' becomes "-122.51234" and positive values get a leading space.
                    FormatCoord = Math.Round(Coord, 5).ToString(" ##0.00000;-##0.00000; ##0.00000")
            End Select
        Catch ex As Exception
            LogError(ex.ToString)
            FormatCoord = ""
        End Try
    End Function
    Private Function CreateMGRS(ByRef dLon As Double, ByRef dLat As Double, ByRef strType As String) As String

        Try
            Dim strMGRS As String
            Dim pConvMGRS As IConversionMGRS
            Dim pConvUSNG As IConversionMGRS

            ' The inputs are treated as WGS 1984 longitude and latitude, so the point gets that
            ' geographic coordinate system before conversion.
            Dim pSpatialRefFactory As ISpatialReferenceFactory2 = New SpatialReferenceEnvironment
            Dim pGeoCoordSys As IGeographicCoordinateSystem
            Dim pInputPoint As IPoint
            pGeoCoordSys = pSpatialRefFactory.CreateGeographicCoordinateSystem(esriSRGeoCSType.esriSRGeoCS_WGS1984)

            pInputPoint = New ESRI.ArcGIS.Geometry.Point
            pInputPoint.X = dLon
            pInputPoint.Y = dLat
            pInputPoint.SpatialReference = pGeoCoordSys

            ' Both grid types use a five-digit precision; USNG uses the new-style MGRS mode and
            ' MGRS the old-style mode.
            If strType = "USNG" Then
                pConvUSNG = pInputPoint
                strMGRS = pConvUSNG.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_NewStyle)
            Else
                pConvMGRS = pInputPoint
                strMGRS = pConvMGRS.CreateMGRS(5, True, esriMGRSModeEnum.esriMGRSMode_OldStyle)
            End If

            CreateMGRS = strMGRS
        Catch ex As Exception
            LogError(ex.ToString)
            CreateMGRS = ""
        End Try

    End Function
    ''' <summary>
    ''' Returns strChar repeated intNum times; when intNum is zero or negative the loop does not run
    ''' and the result is "".
    ''' </summary>
    Private Function InsertChar(ByRef intNum As Integer, ByRef strChar As String) As String
        Try
            Dim intic As Short
            '   start with a string of known length so that the text
            '   wraps approximately in the middle of the spaces instead
            '   of breaking in the middle of the words
            Dim sTemp As String = ""
            For intic = 1 To intNum Step 1
                sTemp = sTemp & strChar
            Next intic
            InsertChar = sTemp
        Catch ex As Exception
            LogError(ex.ToString)
            InsertChar = ""
        End Try
    End Function

End Class
