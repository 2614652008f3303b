''' <summary>
''' A dialog for choosing how fire points are tabulated: which point types to include (all,
''' selected, or picked from a list), whether to show the point type, label and/or name, and which
''' coordinate formats to use. The caller first assigns TypeDomain, which resets every control and
''' fills both list boxes. It then shows the form, and after the form hides reads Cancelled and the
''' string properties SettingsChecked, SelectedValues and SelectedCoordTypes.
''' </summary>
Friend Class frmAddFirePointTab
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Holds the domain assigned through TypeDomain; its codes and names become the point-type list
	''' items.
	''' </summary>
	Dim mCVDomain As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
	
	''' <summary>
	''' Read by the caller once the form hides: OK leaves it False, Cancel sets it True.
	''' </summary>
	Friend Cancelled As Boolean
	
	Dim mCVDFirepoint As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Me.Hide()
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Cancelled = False
		Me.Hide()
	End Sub
	
	Private Sub frmAddFirePointTab_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Load sets the flag to True, so it stays True unless OK is pressed after the form first
		' loads.
		Cancelled = True
	End Sub
	
	Private Sub radAll_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radAll.CheckedChanged
		' Each of the three radio handlers clears the other two, so only one scope is set. Only
		' radLst enables the point-type list. The Checked property is reached late-bound through
		' eventSender.
		If eventSender.Checked Then
			radSel.Checked = False
			radLst.Checked = False
			lstPntTypes.Enabled = False
		End If
	End Sub
	
	Private Sub radSel_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radSel.CheckedChanged
		If eventSender.Checked Then
			radAll.Checked = False
			radLst.Checked = False
			lstPntTypes.Enabled = False
		End If
	End Sub
	
	Private Sub radLst_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles radLst.CheckedChanged
		If eventSender.Checked Then
			radAll.Checked = False
			radSel.Checked = False
			lstPntTypes.Enabled = True
		End If
	End Sub
	
	Private Sub chkLabel_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkLabel.CheckStateChanged
		' This handler and chkName's keep at least one of label and name checked. Unchecking label
		' while name is unchecked re-checks name, and the same holds the other way round.
		If chkLabel.CheckState = System.Windows.Forms.CheckState.Unchecked And chkName.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			chkName.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
	
	Private Sub chkName_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkName.CheckStateChanged
		If chkLabel.CheckState = System.Windows.Forms.CheckState.Unchecked And chkName.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			chkLabel.CheckState = System.Windows.Forms.CheckState.Checked
		End If
	End Sub
	
	Friend WriteOnly Property TypeDomain() As ESRI.ArcGIS.Geodatabase.ICodedValueDomain
		Set(ByVal Value As ESRI.ArcGIS.Geodatabase.ICodedValueDomain)
			Dim CDI As clsDomainCntlItem
			Dim I As Integer
			
			' Every assignment resets the controls to the defaults: all types, point type shown,
			' label only.
			Cancelled = False
			radAll.Checked = True
			radSel.Checked = False
			radLst.Checked = False
			lstPntTypes.Enabled = False
			chkPntType.CheckState = System.Windows.Forms.CheckState.Checked
			chkLabel.CheckState = System.Windows.Forms.CheckState.Checked
			chkName.CheckState = System.Windows.Forms.CheckState.Unchecked
			
			' The coordinate items use codes "0" to "5", and the first item, Decimal Degrees,
			' starts selected.
			lstCoord.Items.Clear()
			CDI = New clsDomainCntlItem("0", "Decimal Degrees")
			lstCoord.Items.Add(CDI)
			CDI = New clsDomainCntlItem("1", "Degrees Decimal Minutes")
			lstCoord.Items.Add(CDI)
			CDI = New clsDomainCntlItem("2", "Degrees Minutes Seconds")
			lstCoord.Items.Add(CDI)
			CDI = New clsDomainCntlItem("3", "Data View Coordinates")
			lstCoord.Items.Add(CDI)
			CDI = New clsDomainCntlItem("4", "US National Grid")
			lstCoord.Items.Add(CDI)
			CDI = New clsDomainCntlItem("5", "Military Grid Ref. System")
			lstCoord.Items.Add(CDI)
			lstCoord.SetSelected(0, True)
			lstCoord.ValueMember = "Value"
			lstCoord.DisplayMember = "Name"
			
			mCVDomain = Value
			lstPntTypes.Items.Clear()
			' Adds one item per domain code in domain order, pairing each code with its
			' description.
			For I = 0 To mCVDomain.CodeCount - 1
				CDI = New clsDomainCntlItem(mCVDomain.Value(I), mCVDomain.Name(I))
				lstPntTypes.Items.Add(CDI)
			Next I
			lstPntTypes.ValueMember = "Value"
			lstPntTypes.DisplayMember = "Name"
		End Set
	End Property
	Friend ReadOnly Property SettingsChecked() As String
		Get
			Dim stemp As String
			
			' Builds a string of the form scope,yes|no,both|label|name. For example, radSel with
			' point type unchecked and both boxes checked gives "sel,no,both".
			stemp = ""
			If radAll.Checked Then stemp = stemp & "all"
			If radSel.Checked Then stemp = stemp & "sel"
			If radLst.Checked Then stemp = stemp & "lst"
			If chkPntType.CheckState = System.Windows.Forms.CheckState.Checked Then
				stemp = stemp & ",yes"
			Else
				stemp = stemp & ",no"
			End If
			' The final Else covers label unchecked; the check handlers then leave name checked,
			' so "name" is reported.
			If chkLabel.CheckState = System.Windows.Forms.CheckState.Checked And chkName.CheckState = System.Windows.Forms.CheckState.Checked Then
				stemp = stemp & ",both"
			ElseIf chkLabel.CheckState = System.Windows.Forms.CheckState.Checked And chkName.CheckState = System.Windows.Forms.CheckState.Unchecked Then 
				stemp = stemp & ",label"
			Else
				stemp = stemp & ",name"
			End If
			SettingsChecked = stemp
		End Get
	End Property
	Friend ReadOnly Property SelectedValues() As String
		Get
			Dim CDI As clsDomainCntlItem
			Dim stemp As String
			Dim I As Short
			stemp = ""
			' Joins the selected codes, each in single quotes, with commas. Codes A and C give
			' "'A','C'".
			For I = 0 To lstPntTypes.Items.Count - 1
				If lstPntTypes.GetSelected(I) = True Then
					CDI = lstPntTypes.Items.Item(I)
					stemp = stemp & "'" & CDI.Value & "',"
				End If
			Next I
			' Trims the trailing comma only when something was added, so an empty selection
			' returns an empty string.
			If Len(stemp) > 1 Then stemp = stemp.Substring(0, Len(stemp) - 1)
			SelectedValues = stemp
		End Get
	End Property
	Friend ReadOnly Property SelectedCoordTypes() As String
		Get
			Dim CDI As clsDomainCntlItem
			Dim stemp As String
			Dim I As Short
			stemp = ""
			' Unlike SelectedValues, this joins display names without quotes, e.g. "Decimal
			' Degrees,US National Grid".
			For I = 0 To lstCoord.Items.Count - 1
				If lstCoord.GetSelected(I) = True Then
					CDI = lstCoord.Items.Item(I)
					stemp = stemp & CDI.Name & ","
				End If
			Next I
			If Len(stemp) > 1 Then stemp = stemp.Substring(0, Len(stemp) - 1)
			SelectedCoordTypes = stemp
		End Get
	End Property
End Class
