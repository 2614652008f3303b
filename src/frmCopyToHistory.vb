''' <summary>
''' A dialog that lets the user pick which history groups to archive and a date and time stamp.
''' After the dialog hides itself, it exposes those choices through read-only properties.
''' FillTypeList loads the checked list with the distinct HistoryGroup values from the
''' FIMT_LayerInfo table. Load resets all state to cancelled with empty strings, and only a
''' successful OK clears Cancelled. Both buttons hide the form rather than closing it, so the stored
''' values stay readable afterwards.
''' </summary>
Friend Class frmCopyToHistory
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Load sets this to True and only cmdOK_Click sets it False, so any other way of dismissing
    ''' the form reads as cancelled.
    ''' </summary>
    Private mCancelled As Boolean
    Private mArchiveDate As String
    Private mArchiveTime As String
    Private mArchiveTypes As String

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        mCancelled = True
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            Dim i As Short
            Dim strArchiveTypes As String

            strArchiveTypes = ""
            For i = 0 To (lstArchiveTypes.Items.Count - 1)
                If lstArchiveTypes.GetItemChecked(i) = True Then
                    ' Each checked item's text gets a trailing semicolon; checking "A" and "B"
                    ' gives "A;B;".
                    strArchiveTypes = strArchiveTypes & lstArchiveTypes.GetItemText(lstArchiveTypes.Items.Item(i)) & ";"
                End If
            Next

            'make sure they checked at least one
            If Len(strArchiveTypes) = 0 Then
                ' The dialog stays open, and the previous values of the fields are kept.
                MsgBox("You have not selected any layer types to archive.", MsgBoxStyle.OkOnly, "Archive")
                Exit Sub
            End If

            'save the dates
            mArchiveTypes = strArchiveTypes
            ' This is the full DateTime text from ToString, so its format follows the current
            ' culture.
            mArchiveDate = Me.DTPDateStamp.Value.ToString
            ' Builds a four-digit HHmm string with zero padding: 9:05 gives "09" then "0905",
            ' while 14:30 gives "1430".
            If Me.DTPTimeStamp.Value.Hour > 9 Then
                mArchiveTime = CStr(Me.DTPTimeStamp.Value.Hour)
            Else
                mArchiveTime = "0" & CStr(Me.DTPTimeStamp.Value.Hour)
            End If

            If Me.DTPTimeStamp.Value.Minute > 9 Then
                mArchiveTime = mArchiveTime & Me.DTPTimeStamp.Value.Minute
            Else
                mArchiveTime = mArchiveTime & "0" & Me.DTPTimeStamp.Value.Minute
            End If

            mCancelled = False
            Me.Hide()

        Catch ex As Exception
            ' The error is only logged, so the form stays open and Cancelled keeps its value.
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub frmHistoryArchiveLayer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try
            mCancelled = True
            mArchiveDate = ""
            mArchiveTime = ""
            mArchiveTypes = ""

            ' The date picker gets midnight of today, and the time picker gets the current time.
            Me.DTPDateStamp.Value = Today
            Me.DTPTimeStamp.Value = Now

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Friend ReadOnly Property ArchiveDate() As String
        Get
            ArchiveDate = mArchiveDate
        End Get
    End Property

    Friend ReadOnly Property ArchiveTime() As String
        Get
            ArchiveTime = mArchiveTime
        End Get
    End Property


    Friend ReadOnly Property Cancelled() As Boolean
        Get
            Cancelled = mCancelled
        End Get
    End Property

    Friend ReadOnly Property ArchiveTypes() As String
        Get
            ArchiveTypes = mArchiveTypes
        End Get
    End Property

    Friend Sub FillTypeList(ByRef FWS As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace)

        Dim arr() As String
        Dim tblLayerInfo As ESRI.ArcGIS.Geodatabase.ITable
        Dim Cur As ESRI.ArcGIS.Geodatabase.ICursor
        Dim r As ESRI.ArcGIS.Geodatabase.IRow
        Dim lngField As Integer
        Dim strHistoryGroupsList As String
        Dim strHistoryGroup As String
        Dim n As Integer

        Try
            tblLayerInfo = Nothing
            Cur = Nothing

            tblLayerInfo = FWS.OpenTable("FIMT_LayerInfo")

            ' When the field is missing, the list is neither cleared nor refilled.
            lngField = tblLayerInfo.FindField("HistoryGroup")
            strHistoryGroupsList = ""
            n = 0

            If lngField <> -1 Then
                Using cr As New ESRI.ArcGIS.ADF.ComReleaser
                    Dim tokeManaged As Boolean

                    tokeManaged = False

                    ' The True argument asks for a recycling cursor, which hands back the same row
                    ' object on every NextRow, so registering only the first row with the
                    ' ComReleaser covers all of them.
                    Cur = tblLayerInfo.Search(Nothing, True)
                    If Cur IsNot Nothing Then
                        cr.ManageLifetime(Cur)
                    End If
                    r = Cur.NextRow
                    Do While (Not (r Is Nothing))
                        If (Not tokeManaged) Then
                            tokeManaged = True
                            cr.ManageLifetime(r)
                        End If
                        If Not IsDBNull(r.Value(lngField)) Then
                            strHistoryGroup = CStr(r.Value(lngField))

                            ' Duplicates are skipped by splitting the pipe-joined list; the values
                            ' "A", "B", "A" yield "A|B". The counter n keeps the first value from
                            ' getting a leading pipe.
                            If Array.IndexOf(strHistoryGroupsList.Split("|"c), strHistoryGroup) = -1 Then
                                If n = 0 Then
                                    strHistoryGroupsList = strHistoryGroupsList & strHistoryGroup
                                Else
                                    strHistoryGroupsList = strHistoryGroupsList & "|" & strHistoryGroup
                                End If
                                n = n + 1
                            End If
                        End If
                        r = Cur.NextRow
                    Loop
                End Using

                ' When n is 0 the list is empty, and splitting it would give one empty item, so an
                ' empty array is used instead.
                arr = If(n = 0, New String() {}, strHistoryGroupsList.Split("|"c))

                lstArchiveTypes.Items.Clear()

                'Fill the list with the items
                For Each strHistoryGroup In arr
                    ' Items.Add returns the new index, which is used to check every added group by
                    ' default.
                    lstArchiveTypes.SetItemChecked(lstArchiveTypes.Items.Add(strHistoryGroup), True)
                Next
            End If

            Cur = Nothing
            tblLayerInfo = Nothing

        Catch ex As Exception
            ' If opening the table or reading from it fails, the error is logged and the list may
            ' be left partly filled or unchanged.
            LogError(ex.ToString)
        End Try
    End Sub

End Class
