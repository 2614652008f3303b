' ArcMap command that makes a different FIMT incident workspace in the current document the active
' incident. Enabled re-checks for a FIMT workspace on every call, stores the result in the shared
' g_HasFimtWorkSpace flag, and stays off while an edit session is open. OnClick collects the
' document's FIMT workspaces under a key built from incident name, unit id and number. It lets the
' user pick one when there is more than one entry, and confirms that a layer named with that key
' is in the focus map. It then passes the workspace to ActivateFIMTIncident. Option Compare Text
' makes the key comparison and the layer-name match case-insensitive.
Option Compare Text
Option Strict On
Option Explicit On


Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase


<ClassInterface(ClassInterfaceType.None)> _
Public NotInheritable Class cmdSwitchIncident
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

  Public Sub New()
    MyBase.m_caption = "Switch Incident"  'localizable text
    MyBase.m_message = "Switch from the current FIMT incident to another incident in this document."  'localizable text
    MyBase.m_toolTip = "Switch Incident"  'localizable text
    MyBase.m_name = "FIMTUtilitiesNET_cmdSwitchIncident"  'unique id, plug-in cannot be a part of a toolbar if it is blank
    Try
      Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
    Catch ex As System.Exception
      System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
    End Try
  End Sub

  Public Overrides Sub OnCreate(ByVal hook As Object)
    ' m_enabled is left unchanged when hook is Nothing.
    If Not hook Is Nothing Then
      If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
        m_enabled = True
      Else
        m_enabled = False
      End If
    End If
  End Sub

  Public Overrides ReadOnly Property Enabled As Boolean
    Get
      Dim app As IMxApplication
      Try

        If Not MyBase.Enabled Then Return False

        ' Other commands in this document read g_HasFimtWorkSpace without recomputing it, so this
        ' getter is one place where it is refreshed.
        g_HasFimtWorkSpace = HasFimtWorkspace()
        If Not g_HasFimtWorkSpace Then Return False

        ' Switching is blocked while g_IsEditing is set, so an open edit session has to be stopped
        ' first.
        If g_IsEditing Then Return False

        Return True

      Catch ex As Exception
        Return False
      End Try

    End Get
  End Property

  Public Overrides Sub OnClick()

    Dim bUsingIncident As Boolean
    Dim strIncidentWS As String
    Dim dctIncidentNames As Dictionary(Of String, Object)
    Dim i As Integer
    Dim App As IMxApplication
    Dim WorkSpace As IWorkspace
    Dim pEnumLy As IEnumLayer
    Dim pIncidentInfo As IIncidentInfo
    Dim pMap As IMap
    Dim pCursor As IMouseCursor
    Dim pMxDoc As IMxDocument
    Dim pFimtWS As IWorkspace

    Try
      Dim pWSSet As ISet = Nothing
      Dim pLayer As ILayer = Nothing
      Dim pLyUID As New UID
      Dim pEnumFLTemp As IEnumDatasetName
      Dim pDSName As IFeatureClassName
      Dim strIncidentKey As String
      Dim strIncidentName As String
      Dim strWorkSpaceKey As String
      pIncidentInfo = GetIncidentInfo()
      App = My.ArcMap.ThisApplication

      pMxDoc = My.ArcMap.Document
      pWSSet = GetDocWorkspaces(pMxDoc)

      'check to see if another incident exists in this document

      dctIncidentNames = New Dictionary(Of String, Object)

      If pWSSet Is Nothing Then
        LogError("pWSSet - DocWorkspaces is NOTHING, aborting  Switch Incident()")
        Exit Sub
      End If

      pWSSet.Reset()
      For i = 0 To pWSSet.Count - 1

        WorkSpace = CType(pWSSet.Next, IWorkspace)

        If IsWorkspaceFIMT(WorkSpace) Then
          ' For example, a workspace whose three properties are A, U1 and 7 gets the key A::U1::7.
          ' A workspace whose key matches the current incident also adds a "CurrentIncident"
          ' entry, whose value is the key string rather than a workspace. Add throws on a repeated
          ' key, so two workspaces with the same key end the click in the Catch below.
          pFimtWS = GetFIMTWorkspace()
          strIncidentKey = GetFIMTInfoProp(pFimtWS, "INCIDENT_NAME") & "::" & _
                           GetFIMTInfoProp(pFimtWS, "INCIDENT_UNIT_ID") & "::" & _
                           GetFIMTInfoProp(pFimtWS, "INCIDENT_NUMBER")
          strWorkSpaceKey = GetFIMTInfoProp(WorkSpace, "INCIDENT_NAME") & "::" & _
                            GetFIMTInfoProp(WorkSpace, "INCIDENT_UNIT_ID") & "::" & _
                            GetFIMTInfoProp(WorkSpace, "INCIDENT_NUMBER")
          If strWorkSpaceKey = strIncidentKey Then
            dctIncidentNames.Add("CurrentIncident", strIncidentKey)
            dctIncidentNames.Add(strWorkSpaceKey, WorkSpace)
          Else
            dctIncidentNames.Add(strWorkSpaceKey, WorkSpace)
          End If

        End If


      Next


      If dctIncidentNames.Any = False Then Exit Sub
      ' A count of 1 means a single FIMT workspace that is not the current incident. The current
      ' incident always adds two entries, so the dialog still appears when it is the only
      ' workspace.
      If dctIncidentNames.Count = 1 Then
        WorkSpace = CType(dctIncidentNames.Values.First, IWorkspace)
        strIncidentName = dctIncidentNames.Keys.First
      Else

        Using FrmSwitchIncident As New frmSwitchIncidents
          With FrmSwitchIncident
            .dctIncidentNames = dctIncidentNames
            .ShowDialog()

          End With
          ' Cancelling leaves the active incident as it was; closing without a selected workspace
          ' shows a message instead.
          If FrmSwitchIncident.Cancelled Then Exit Sub
          If FrmSwitchIncident.SelectedWS Is Nothing Then
            MsgBox("The Incident was not changed. Check your " & vbCrLf & "selection and try again.", _
                           MsgBoxStyle.Information, "No Change")
            Exit Sub
          End If
          WorkSpace = FrmSwitchIncident.SelectedWS
          strIncidentName = FrmSwitchIncident.IncidentName
        End Using
      End If
      bUsingIncident = False
      ' The chosen workspace's key is rebuilt here so it can be compared with layer names in the
      ' focus map.
      strIncidentWS = GetFIMTInfoProp(WorkSpace, "INCIDENT_NAME") & "::" & GetFIMTInfoProp(WorkSpace, "INCIDENT_UNIT_ID") & "::" & GetFIMTInfoProp(WorkSpace, "INCIDENT_NUMBER")

      pMap = pMxDoc.FocusMap

      pLyUID.Value = "{EDAD6644-1810-11D1-86AE-0000F8751720}"
      ' Only layers matching this UID are enumerated, and True makes the search recurse into
      ' nested layers.
      pEnumLy = pMap.Layers(pLyUID, True)
      pEnumLy.Reset()
      pLayer = pEnumLy.Next

      ' The loop does not stop at the first match; bUsingIncident just records whether any layer
      ' name equals the key, e.g. a layer named A::U1::7.
      While Not pLayer Is Nothing
        If pLayer.Name = strIncidentWS Then
          bUsingIncident = True
        End If
        pLayer = pEnumLy.Next
      End While

      If Not bUsingIncident Then
        MsgBox("The selected Incident Workspace is not in the Active Data Frame." & vbCrLf & _
               "Activate the dataframe that has the selected Incident Workspace or" & vbCrLf & _
               "Open the Incident Workspace in the Active Data Frame")
        Exit Sub
      End If

      ' The cursor and status bar are set before ActivateFIMTIncident runs, and the status text is
      ' replaced once the call returns.
      pCursor = New MouseCursor()
      pCursor.SetCursor(2)
      SetMXStatusMsg("Switching to incident " & strIncidentName & "...")

      ' Turn FIMT into the specified workspace
      ActivateFIMTIncident(WorkSpace, CType(App, ESRI.ArcGIS.Framework.IApplication))

      SetMXStatusMsg("The active incident is now " & strIncidentName & "...")

      pWSSet = Nothing
      pLayer = Nothing

    Catch ex As Exception
      ' Any failure, including a duplicate dictionary key, is logged and the switch is abandoned.
      LogError(ex.ToString)
    End Try

  End Sub

End Class
