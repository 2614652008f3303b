' Lets the user edit the latitude and longitude of a point in a chosen coordinate format and
' datum. The caller sets CoordinateFormat and LatLonPoint before showing the form, then reads
' Cancelled once it hides. Each format or datum radio button first parses the text boxes back into
' the point under the current settings through UpdateLLPoint. It then switches the setting and
' rewrites the boxes through ShowLatLon, so typed values carry across a switch. The bLoading flag
' stops that parse while the code itself sets radio buttons.
Option Compare Text
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Geometry
Public Class frmLatLong_MoveFPLL
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' The point being edited is held by reference, so UpdateLLPoint changes the caller's own
    ''' object in place.
    ''' </summary>
    Private mLatLonPoint As clsFIMTLatLonPointNET
    Private mDatum As clsFIMTLatLonPointNET.FIMTLatLonDatum
    Private mCoordFormat As modExtensionNETGlobals.FIMTCoordinateFormat
    Private mCancelled As Boolean
    ''' <summary>
    ''' True while the code sets radio buttons itself. UpdateLLPoint does nothing while it is set,
    ''' so the handlers those changes fire do not parse box text into the point.
    ''' </summary>
    Private bLoading As Boolean

    Public ReadOnly Property Cancelled() As Boolean
        Get
            Return mCancelled
        End Get
    End Property

    Public WriteOnly Property CoordinateFormat() As modExtensionNETGlobals.FIMTCoordinateFormat
        Set(ByVal Value As modExtensionNETGlobals.FIMTCoordinateFormat)
            Try
                mCoordFormat = Value
                ' Guards the radio changes below so that their handlers switch the format without
                ' parsing text that may have been written in a different format.
                bLoading = True

                optCF_DD.Checked = (mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees)
                optCF_DDM.Checked = (mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegDecimalMinutes)
                optCF_DMS.Checked = (mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegMinSec)

                bLoading = False

                ' Redisplays only when a point has been given, so the format may be set before the
                ' point.
                If Not mLatLonPoint Is Nothing Then
                    ShowLatLon()
                End If
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Set
    End Property

    Public Property LatLonPoint() As clsFIMTLatLonPointNET
        Get
            Try
                LatLonPoint = mLatLonPoint
            Catch ex As Exception
                LogError(ex.ToString)
                LatLonPoint = Nothing
            End Try
        End Get
        Set(ByVal Value As clsFIMTLatLonPointNET)
            Try
                mLatLonPoint = Value
                ' Each newly assigned point starts displayed in WGS84, whatever datum was selected
                ' for the previous point.
                mDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84
                bLoading = True
                optWGS84.Checked = True
                optNAD27.Checked = False
                bLoading = False
                ShowLatLon()
            Catch ex As Exception
                LogError(ex.ToString)
            End Try
        End Set
    End Property

    Private Sub ShowLatLon()
        Try
            If Not mLatLonPoint Is Nothing Then
                txtlat.Text = mLatLonPoint.LatString(mCoordFormat, mDatum)
                txtLong.Text = mLatLonPoint.LonString(mCoordFormat, mDatum)
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Try
            mCancelled = True
            Me.Hide()

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Try
            If UpdateLLPoint() Then
                mCancelled = False
                Me.Hide()
            End If
        Catch ex As Exception
            ' An error during OK is reported to the caller as a cancel.
            mCancelled = True
            Me.Hide()
            LogError(ex.ToString)
        End Try
    End Sub

    Private Function UpdateLLPoint() As Boolean
        Try
            Dim newLLPoint As IPoint
            UpdateLLPoint = False

            ' Nothing is parsed when there is no point or during a programmatic radio change. The
            ' function then returns False, which keeps the dialog open when OK is pressed.
            If Not mLatLonPoint Is Nothing AndAlso Not bLoading Then
                mLatLonPoint.SetPointString(Trim(txtLong.Text), Trim(txtlat.Text), mCoordFormat, mDatum)

                ' The range check reads the point back in WGS84, so the same limits apply
                ' whichever datum was typed. For example, a longitude that parses to 190 gives
                ' |190| > 180 and is rejected, while -179.5 with 89.9 passes.
                newLLPoint = mLatLonPoint.GetPoint(clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84)
                If (Math.Abs(newLLPoint.X) > 180 Or Math.Abs(newLLPoint.Y) > 90) Then
                    MsgBox("Invalid coordinate or coordinate format!", MsgBoxStyle.OKOnly + MsgBoxStyle.Critical, "Move Firepoint")
                    UpdateLLPoint = False
                Else
                    UpdateLLPoint = True
                End If
            End If

        Catch ex As Exception
            LogError(ex.ToString)
            UpdateLLPoint = False
        End Try

    End Function

    ''' <summary>
    ''' The text is parsed under the format still held in mCoordFormat before it changes, so the
    ''' point keeps the typed value and ShowLatLon rewrites it in the new format. The button being
    ''' unchecked also raises this event but is skipped, so only the newly checked one acts.
    ''' </summary>
    Private Sub optCF_DD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DD.CheckedChanged
        Try
            If sender.checked Then
                UpdateLLPoint()
                mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDecimalDegrees
                ShowLatLon()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub

    Private Sub optCF_DDM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DDM.CheckedChanged
        Try
            If sender.checked Then
                UpdateLLPoint()
                mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegDecimalMinutes
                ShowLatLon()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub optCF_DMS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DMS.CheckedChanged
        Try
            If sender.checked Then
                UpdateLLPoint()
                mCoordFormat = modExtensionNETGlobals.FIMTCoordinateFormat.FIMTDegMinSec
                ShowLatLon()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    
    ''' <summary>
    ''' Follows the same order as the format buttons: it parses under the old datum, then switches
    ''' and redisplays the same location in NAD27.
    ''' </summary>
    Private Sub optNAD27_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optNAD27.CheckedChanged
        Try
            If eventSender.checked Then
                UpdateLLPoint()
                mDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27
                ShowLatLon()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    Private Sub optWGS84_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWGS84.CheckedChanged
        Try
            If eventSender.checked Then
                UpdateLLPoint()
                mDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84
                ShowLatLon()
            End If

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
    Private Sub frmLatLong_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Try
            ' Cancelled starts True on each load, so closing the window reads as Cancel; only a
            ' successful OK sets it to False.
            mCancelled = True
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
End Class
