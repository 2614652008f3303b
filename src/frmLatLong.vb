' A dialog that collects a latitude/longitude pair as text, together with a coordinate format and
' a datum chosen by radio buttons. The caller sets the properties, which check the matching radio
' buttons, and reads them back after the form hides. The enum fields and the radio buttons are
' kept in step in both directions: property setters check buttons, and each button's
' CheckedChanged handler writes its field. Cancelled stays True unless OK was pressed.
Imports VB = Microsoft.VisualBasic
Public Class frmLatLong
	Private m_bCancelled As Boolean 'TRUE unless user pressed OK

	Private eCoordFormat As FIMTCoordinateFormat
	Private eCoordDatum As clsFIMTLatLonPointNET.FIMTLatLonDatum

	Private Sub frmLatLong_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		' Defaults to cancelled on load, so any dismissal that does not go through cmdOK leaves
		' Cancelled True.
		m_bCancelled = True
		Try
		Catch excep As Exception
			LogError(excep.ToString)
		End Try
	End Sub

#Region "Command Buttons"
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Try

			'set flag to TRUE
			m_bCancelled = True

			'hide this form
			Me.Hide()

		Catch excep As Exception
			LogError(excep.ToString)
		End Try

	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Try

			'set flag to FALSE
			m_bCancelled = False

			'hide this form
			Me.Hide()

		Catch excep As Exception
			LogError(excep.ToString)

		End Try

	End Sub
#End Region

#Region "Properties"
	Public ReadOnly Property Cancelled() As Boolean
		Get
			'return status of cancel
			Cancelled = m_bCancelled
		End Get
	End Property

	''' <summary>
	''' Applies one flag to both text boxes, so they are always locked or unlocked together.
	''' </summary>
	Public WriteOnly Property SetLatLong_ReadOnly() As Boolean
		Set(ByVal value As Boolean)
			Try

				'set read/only status of textboxes
				Me.txtlat.ReadOnly = value
				Me.txtLong.ReadOnly = value
			Catch excep As Exception
				LogError(excep.ToString)
			End Try
		End Set
	End Property

	Public Property Latitude() As String
		Get
			Try
				' The getter trims the text, so " 45.5 " comes back as "45.5". The setter stores
				' its value untrimmed. On an exception the raw text is returned.
				Latitude = VB.Trim(txtlat.Text)
			Catch excep As Exception
				LogError(excep.ToString)
				Latitude = txtlat.Text
			End Try
		End Get
		Set(ByVal value As String)
			Try
				txtlat.Text = value
			Catch excep As Exception
				LogError(excep.ToString)
			End Try
		End Set
	End Property

	Public Property Longitude() As String
		Get
			Try
				' Trimmed in the same way as Latitude, so surrounding spaces typed by the user are
				' dropped on read.
				Longitude = VB.Trim(txtLong.Text)
			Catch excep As Exception
				LogError(excep.ToString)
				Longitude = txtLong.Text
			End Try
		End Get
		Set(ByVal value As String)
			Try
				txtLong.Text = value
			Catch excep As Exception
				LogError(excep.ToString)
			End Try
		End Set
	End Property

	Public Property Datum() As clsFIMTLatLonPointNET.FIMTLatLonDatum
		Get
			Try
				Datum = eCoordDatum
			Catch excep As Exception
				LogError(excep.ToString)
				Datum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84
			End Try

		End Get
		Set(ByVal value As clsFIMTLatLonPointNET.FIMTLatLonDatum)
			Try

				eCoordDatum = value
				' Any value other than NAD27 checks the WGS84 button. A change in checked state
				' raises that button's handler, which writes eCoordDatum again.
				If (eCoordDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27) Then
					optNAD27.Checked = True
				Else
					optWGS84.Checked = True
				End If
			Catch excep As Exception
				LogError(excep.ToString)
			End Try
		End Set
	End Property

	Public Property CoordinateFormat() As FIMTCoordinateFormat
		Get
			Try
				CoordinateFormat = eCoordFormat
			Catch excep As Exception
				LogError(excep.ToString)
				CoordinateFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
			End Try
		End Get
		Set(ByVal value As FIMTCoordinateFormat)
			Try

				' Checking a button raises its handler, which already sets eCoordFormat. The
				' assignment after the Select still runs when the button was already checked (no
				' event fires) or when the value matches no case.
				Select Case value
					Case FIMTCoordinateFormat.FIMTDecimalDegrees
						optCF_DD.Checked = True
					Case FIMTCoordinateFormat.FIMTDegDecimalMinutes
						optCF_DDM.Checked = True
					Case FIMTCoordinateFormat.FIMTDegMinSec
						optCF_DMS.Checked = True
				End Select

				eCoordFormat = value
			Catch excep As Exception
				LogError(excep.ToString)
			End Try
		End Set
	End Property

	Private Sub optCF_DD_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DD.CheckedChanged
		' CheckedChanged fires both when a button is checked and when it is unchecked. The Checked
		' test ignores the unchecking of the previously selected button. Checked is looked up
		' late-bound on Object.
		If sender.checked Then eCoordFormat = FIMTCoordinateFormat.FIMTDecimalDegrees
	End Sub

	Private Sub optCF_DDM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DDM.CheckedChanged
		If sender.checked Then eCoordFormat = FIMTCoordinateFormat.FIMTDegDecimalMinutes
	End Sub

	Private Sub optCF_DMS_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optCF_DMS.CheckedChanged
		If sender.checked Then eCoordFormat = FIMTCoordinateFormat.FIMTDegMinSec
	End Sub

	Private Sub optNAD27_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optNAD27.CheckedChanged
		' As with the format buttons, only the newly checked datum button updates eCoordDatum.
		If (eventSender.Checked) Then
			'if NAD27 is checked, configure datum as NAD27
			eCoordDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumNAD27

		End If
	End Sub

	Private Sub optWGS84_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optWGS84.CheckedChanged
		If (eventSender.Checked) Then
			'if WGS84 is checked, configure datum as WGS84
			eCoordDatum = clsFIMTLatLonPointNET.FIMTLatLonDatum.FIMTDatumWGS84

		End If
	End Sub
#End Region

End Class
