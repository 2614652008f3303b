' ArcMap command that shows the current incident's properties in frmFIMTInfo and writes the user's
' changes back to IIncidentInfo. OnClick opens FIMT_Template.mdb in ResourceFolder as an Access
' workspace and loads its FIMT_DeclinationSites table into the form's combo box and a name-to-code
' dictionary. It then fills the form from the incident and shows it modally. If the dialog is not
' cancelled, changed values are copied back. A change to the name, unit ID or number can also
' rename matching group layers through ChangeGrpLyrName, which then runs a command item. The
' command is available only while a FIMT workspace exists and no edit is in progress.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase

Imports System.Collections.Specialized
Imports System.Runtime.InteropServices


Public NotInheritable Class cmdIncidentInfo
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand
    ''' <summary>
    ''' Set from the hook in OnCreate and used later for the document, window refresh and caption.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Exit Sub
        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If

        Exit Sub
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            Try
                ' Availability depends only on these two global flags.
                Return g_HasFimtWorkSpace AndAlso Not g_IsEditing
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property


    Public Overrides Sub OnClick()

        Try
            Dim pInciInfo As IIncidentInfo = GetIncidentInfo
            Dim pFimt_InfoForm As New frmFIMTInfo
            Dim DeclinatioSites As Boolean

            Dim SiteCodes As ListDictionary
            Dim acomtype As Type = CreateObject("esriDataSourcesGDB.AccessWorkspaceFactory").GetType()
            Dim oWorkFact As IWorkspaceFactory = CType(System.Activator.CreateInstance(acomtype), IWorkspaceFactory)
            Dim strDbPath As String = ResourceFolder + "FIMT_Template.mdb"
            Dim oFeatWrkspc As IWorkspace
            ' The template database is checked before it is opened. If it is not a valid
            ' workspace, a message is shown, the form is disposed and the command stops.
            Dim oIsWrkspc As Boolean = oWorkFact.IsWorkspace(strDbPath)

            If oIsWrkspc Then
                oFeatWrkspc = oWorkFact.OpenFromFile(strDbPath, 0)
            Else
                MsgBox("You have an invalid workspace." + vbCrLf + "The database at " + strDbPath + "  is invalid.", MsgBoxStyle.Exclamation, "Invalid Workspace")
                pFimt_InfoForm.Dispose()
                Exit Sub
            End If
            ' Table datasets are scanned for FIMT_DeclinationSites. Under Option Compare Text the
            ' name match ignores case.
            Dim enumDS As IEnumDataset = oFeatWrkspc.Datasets(esriDatasetType.esriDTTable)
            enumDS.Reset()
            Dim tabDataset As IDataset = enumDS.Next
            Dim pCursor As ICursor = Nothing
            While tabDataset IsNot Nothing
                If tabDataset.Name = _
                  "FIMT_DeclinationSites" Then
                    Dim pTable As ITable = CType(tabDataset, ITable)
                    Dim pQFilter As IQueryFilter = New QueryFilter
                    ' This is slightly strange, but really helps guarantee that we release COM object references.
                    Using RC As New ComReleaser
                        Dim firstGo As Boolean = False
                        ' A recycling cursor returns the same row object each time, so registering
                        ' the first row once lets the ComReleaser release it.
                        pCursor = pTable.Search(pQFilter, True)
                        If pCursor IsNot Nothing Then
                            'Refer cursor to the ComReleaser to ensure we end up releasing it.
                            RC.ManageLifetime(pCursor)
                        End If
                        Dim pRow As IRow = pCursor.NextRow()
                        SiteCodes = New ListDictionary()
                        DeclinatioSites = False
                        Do Until pRow Is Nothing
                            If Not firstGo Then
                                firstGo = True
                                RC.ManageLifetime(pRow)
                            End If
                            ' The first row's column 1 becomes the combo box's initial text.
                            If DeclinatioSites = False Then
                                pFimt_InfoForm.cbxDeclinationSites.Text = CType(pRow.Value(1), String)
                                DeclinatioSites = True
                            End If

                            pFimt_InfoForm.cbxDeclinationSites.Items.Add(pRow.Value(1))
                            ' Maps column 1 to column 2. A duplicate column-1 value makes
                            ' ListDictionary.Add throw, which ends OnClick through the outer
                            ' Catch.
                            SiteCodes.Add(pRow.Value(1), pRow.Value(2))
                            pRow = pCursor.NextRow()
                        Loop
                    End Using
                    ' Set only when the FIMT_DeclinationSites table is found. Otherwise the form gets
                    ' no site list.
                    pFimt_InfoForm.MagneticDeclinationSites = SiteCodes
                End If
                tabDataset = enumDS.Next
            End While


            With pFimt_InfoForm
                .IncMode = FIMTINFOMODE.FIMTINFOMODE_OPEN
                .IncName = pInciInfo.IncidentName
                .IncNumber = pInciInfo.IncidentNumber
                .IncUnitId = pInciInfo.IncidentUnitId
                .IncAgency = pInciInfo.IncidentAgency
                .IncContact = pInciInfo.IncidentContact
                .IncPhone = pInciInfo.IncidentPhone
                .IncEmail = pInciInfo.IncidentEmail
                .IncComments = pInciInfo.IncidentComments
                .IncCoordFormat = pInciInfo.CoordinateFormat
                .IncMagDec = CStr(pInciInfo.MagneticDeclination)
                .IncCountry = pInciInfo.IncidentCountry
                .IncGDBType = pInciInfo.IncidentWrkspcType
                .IncSpatRef = pInciInfo.IncidentSpatialRef
                Dim PathName As String, ind As Integer
                PathName = pInciInfo.IncidentWorkspace.PathName
                ' Example: "C:\Data\Fire.mdb" gives ind 8, path "C:\Data", name "Fire" (Mid from
                ' 9, length 16-8-4=4) and type "mdb". This assumes at least one path separator and a
                ' three-letter extension.
                ind = InStrRev(pInciInfo.IncidentWorkspace.PathName, System.IO.Path.DirectorySeparatorChar)
                .IncGDBPath = Microsoft.VisualBasic.Left(PathName, ind - 1)
                .IncGDBName = Mid(PathName, ind + 1, Len(PathName) - ind - 4)
                .IncGDBType = Microsoft.VisualBasic.Right(PathName, 3)
                .UpdateGdbName(True)
            End With

            ' Runs modally. All write-back below happens after the form closes.
            pFimt_InfoForm.ShowDialog()

            With pFimt_InfoForm
                ' Nothing is written back when the user cancels.
                If Not (.Cancelled) Then
                    Dim sOldID As String = "", sNewID As String = ""
                    ' The identity is Name::UnitId::Number. The comparison is ordinal, so a
                    ' change only in case is seen as a new ID.
                    sOldID = pInciInfo.IncidentName + "::" + pInciInfo.IncidentUnitId + "::" + pInciInfo.IncidentNumber
                    sNewID = .IncName + "::" + .IncUnitId + "::" + .IncNumber
                    If Not String.Equals(sOldID, sNewID) Then
                        pInciInfo.IncidentName = .IncName
                        pInciInfo.IncidentNumber = .IncNumber
                        pInciInfo.IncidentUnitId = .IncUnitId
                        Dim answ As MsgBoxResult
                        ' The incident's name, number and unit ID are already updated before this
                        ' question. Only the layer renaming depends on the answer.
                        answ = MsgBox("Change Group Layer Names and Save MXD?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Incident Information")
                        If answ = MsgBoxResult.Yes Then
                            Me.ChangeGrpLyrName(sOldID, sNewID)
                        End If
                    End If
                    'Compare the info with the incident
                    If Not String.Equals(.IncAgency, pInciInfo.IncidentAgency) Then
                        pInciInfo.IncidentAgency = .IncAgency
                    End If
                    If Not String.Equals(.IncContact, pInciInfo.IncidentContact) Then
                        pInciInfo.IncidentContact = .IncContact
                    End If
                    If Not String.Equals(.IncPhone, pInciInfo.IncidentPhone) Then
                        pInciInfo.IncidentPhone = .IncPhone
                    End If
                    If Not String.Equals(.IncEmail, pInciInfo.IncidentEmail) Then
                        pInciInfo.IncidentEmail = .IncEmail
                    End If
                    If Not String.Equals(.IncComments, pInciInfo.IncidentComments) Then
                        pInciInfo.IncidentComments = .IncComments
                    End If
                    ' CDbl throws on non-numeric text. The outer Catch then logs it, and the
                    ' properties assigned above keep their new values.
                    If Not (CDbl(.IncMagDec) = pInciInfo.MagneticDeclination) Then
                        pInciInfo.MagneticDeclination = CDbl(.IncMagDec)
                    End If
                    If Not (.IncCoordFormat = pInciInfo.CoordinateFormat) Then
                        pInciInfo.CoordinateFormat = .IncCoordFormat
                    End If
                    If Not String.Equals(.IncCountry, pInciInfo.IncidentCountry) Then
                        pInciInfo.IncidentCountry = .IncCountry
                    End If
                    ' The caption is refreshed only after a dialog that was not cancelled.
                    RefreshCaption(m_application)
                End If
            End With
            pFimt_InfoForm.Dispose()
            pCursor = Nothing
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' In every map, the first layer from the UID-filtered recursive enumeration whose name
    ''' contains sOldName, ignoring case, gets sNewName as its whole name. At most one layer per map
    ''' changes. Afterwards the contents are refreshed and the command item found by a second UID
    ''' value is executed.
    ''' </summary>
    Private Sub ChangeGrpLyrName(ByRef sOldName As String, ByRef sNewName As String)
        Try
            Dim pMxDoc As IMxDocument = CType(m_application.Document, IMxDocument)
            Dim pMaps As IMaps
            Dim pMap As IMap
            Dim i As Integer, pEnum As IEnumLayer, pGrpLyr As IGroupLayer, x As UID
            Dim pCommandBars As ICommandBars, pDocument As IDocument, pCommandItem As ICommandItem
            pMaps = pMxDoc.Maps
            x = New UID
            x.Value = "{EDAD6644-1810-11D1-86AE-0000F8751720}"
            'Find group layers
            For i = 0 To pMaps.Count - 1
                pMap = pMaps.Item(i)
                pEnum = pMap.Layers(x, True)
                pGrpLyr = CType(pEnum.Next, IGroupLayer)
                Do Until pGrpLyr Is Nothing
                    If InStr(1, pGrpLyr.Name, sOldName, CompareMethod.Text) > 0 Then
                        pGrpLyr.Name = sNewName
                        Exit Do
                    End If
                    pGrpLyr = CType(pEnum.Next, IGroupLayer)
                Loop
            Next
            ' The table of contents and window are updated before the command item runs.
            pMxDoc.UpdateContents()
            m_application.RefreshWindow()
            pDocument = pMxDoc
            pCommandBars = pDocument.CommandBars

            x.Value = "{119591DB-0255-11D2-8D20-080009EE4E51}:3"
            ' The item is looked up by the UID value set just above and executed without checking
            ' for Nothing.
            pCommandItem = pCommandBars.Find(x, False, False)
            pCommandItem.Execute()
        Catch ex As Exception
            LogError(ex.ToString)

        End Try
    End Sub

End Class
