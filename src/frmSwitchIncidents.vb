' Shows a dialog for switching between incidents. Assigning dctIncidentNames fills the list: each
' IWorkspace value becomes one list row, and any other value names the current incident in the
' label. Cancel, Change and a double-click on the list only set the cancel flag and hide the form.
' After it is hidden, the caller reads Cancelled, IncidentName or SelectedWS.
Imports System.Windows.Forms
Imports System
Imports ESRI.ArcGIS.Geodatabase

Friend Class frmSwitchIncidents
    ''' <summary>
    ''' Set to True only by Cancel; Change and a list double-click set it to False.
    ''' </summary>
    Dim m_bCancelled As Boolean
    Dim m_dctIncidentNames As Dictionary(Of String, Object)


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_bCancelled = True
        Me.Hide()
    End Sub

    Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
        m_bCancelled = False
        Me.Hide()
    End Sub

    Private Sub lstIncidentNames_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstIncidentNames.DoubleClick
        m_bCancelled = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Walks the dictionary keys and sorts each value by its runtime type: a workspace becomes a
    ''' list row, and anything else is treated as the active incident's name.
    ''' </summary>
    Private Sub PopulateIncidentNames()

        Dim strVal As String
        Dim varIncName As Object
        Dim bActive As Boolean
        Try
            bActive = False

            Dim objch As System.Collections.ICollection = m_dctIncidentNames.Keys
            Dim iter As System.Collections.IEnumerator = objch.GetEnumerator()
            Dim objKey As Object
            ' iterate through the incident names
            iter.Reset()
            While iter.MoveNext
                objKey = iter.Current()

                If m_dctIncidentNames.ContainsKey(objKey) Then

                    varIncName = m_dctIncidentNames.Item(objKey)

                    ' Test for type. If IWorkspace, not active
                    If TypeOf varIncName Is IWorkspace Then
                        ' Builds the row text from three properties read from the workspace,
                        ' joined by "::", for example "Name::Unit::Number".
                        strVal = GetFIMTInfoProp(varIncName, "INCIDENT_NAME") & "::" & _
                            GetFIMTInfoProp(varIncName, "INCIDENT_UNIT_ID") & "::" & GetFIMTInfoProp(varIncName, "INCIDENT_NUMBER")
                        lstIncidentNames.Items.Add(strVal)
                    Else
                        lblCurrentIncidentName.Text = "Current Incident: " & varIncName
                        bActive = True
                    End If
                End If
            End While
            ' no active incident?
            If Not bActive Then
                ' No value other than a workspace was found, so the current incident is shown as
                ' Unknown.
                lblCurrentIncidentName.Text = "Current Incident: Unknown"
            End If

        Catch ex As Exception
            LogError(ex.ToString)

        End Try



    End Sub

    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = m_bCancelled
        End Get
    End Property

    Friend Property dctIncidentNames() As Dictionary(Of String, Object)
        Get
            dctIncidentNames = m_dctIncidentNames
        End Get
        Set(ByVal Value As Dictionary(Of String, Object))
            ' Setting this fills the list right away, so assign it before the form is shown.
            m_dctIncidentNames = Value
            PopulateIncidentNames()
        End Set
    End Property

    Friend ReadOnly Property IncidentName() As String
        Get
            Dim index As Short
            ' get  selected index
            index = lstIncidentNames.SelectedIndex
            ' Returns the row text in the "name::unit::number" form built by
            ' PopulateIncidentNames.
            IncidentName = lstIncidentNames.Items(index)
        End Get
    End Property


    Friend ReadOnly Property SelectedWS() As IWorkspace
        ' returns the IWorkspace selected for a change in incident
        Get
            Dim index As Short


            ' The lookup uses the selected row's text as the dictionary key. A key that is not
            ' found raises an error, and the Catch then returns Nothing.
            Try
                ' get  selected index
                index = lstIncidentNames.SelectedIndex
                If index = -1 Then
                    SelectedWS = Nothing
                    Exit Property
                End If

                ' return IWS
                SelectedWS = m_dctIncidentNames.Item(lstIncidentNames.Items(index))

            Catch ex As Exception
                SelectedWS = Nothing

            End Try

        End Get
    End Property

End Class
