<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIncidentSymbols
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cmdClose = New System.Windows.Forms.Button
        Me.fraColor = New System.Windows.Forms.GroupBox
        Me.cmdNoHaloBw = New System.Windows.Forms.Button
        Me.cmdNoHaloColor = New System.Windows.Forms.Button
        Me.cmdBW = New System.Windows.Forms.Button
        Me.cmdColor = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.fraSize = New System.Windows.Forms.GroupBox
        Me.cmdResetLine = New System.Windows.Forms.Button
        Me.cmdResetLabel = New System.Windows.Forms.Button
        Me.cmdResetMarker = New System.Windows.Forms.Button
        Me.cmdRemUnused = New System.Windows.Forms.Button
        Me.cmdClearAll = New System.Windows.Forms.Button
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.lstLayerNames = New System.Windows.Forms.CheckedListBox
        Me.CmdIncreaseLine = New System.Windows.Forms.Button
        Me.cmdDecreaseLine = New System.Windows.Forms.Button
        Me.cmdIncreaseLabel = New System.Windows.Forms.Button
        Me.cmdDecreaseLabel = New System.Windows.Forms.Button
        Me.cmdBoldText = New System.Windows.Forms.Button
        Me.cmdNormalText = New System.Windows.Forms.Button
        Me.cmdDecreaseMarker = New System.Windows.Forms.Button
        Me.cmdIncreaseMarker = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblLabelSize = New System.Windows.Forms.Label
        Me.lblLineSize = New System.Windows.Forms.Label
        Me.lblMarkerSize = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.fraColor.SuspendLayout()
        Me.fraSize.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(393, 395)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(69, 27)
        Me.cmdClose.TabIndex = 17
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'fraColor
        '
        Me.fraColor.BackColor = System.Drawing.SystemColors.Control
        Me.fraColor.Controls.Add(Me.cmdNoHaloBw)
        Me.fraColor.Controls.Add(Me.cmdNoHaloColor)
        Me.fraColor.Controls.Add(Me.cmdBW)
        Me.fraColor.Controls.Add(Me.cmdColor)
        Me.fraColor.Controls.Add(Me.Label6)
        Me.fraColor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraColor.Location = New System.Drawing.Point(5, 47)
        Me.fraColor.Name = "fraColor"
        Me.fraColor.Padding = New System.Windows.Forms.Padding(0)
        Me.fraColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraColor.Size = New System.Drawing.Size(461, 118)
        Me.fraColor.TabIndex = 18
        Me.fraColor.TabStop = False
        Me.fraColor.Text = "Reset ICS fire incident symbols to:"
        '
        'cmdNoHaloBw
        '
        Me.cmdNoHaloBw.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNoHaloBw.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNoHaloBw.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNoHaloBw.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNoHaloBw.Location = New System.Drawing.Point(259, 55)
        Me.cmdNoHaloBw.Name = "cmdNoHaloBw"
        Me.cmdNoHaloBw.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNoHaloBw.Size = New System.Drawing.Size(177, 27)
        Me.cmdNoHaloBw.TabIndex = 19
        Me.cmdNoHaloBw.Text = "No Halo Black && White Symbols"
        Me.cmdNoHaloBw.UseVisualStyleBackColor = False
        '
        'cmdNoHaloColor
        '
        Me.cmdNoHaloColor.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNoHaloColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNoHaloColor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNoHaloColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNoHaloColor.Location = New System.Drawing.Point(26, 54)
        Me.cmdNoHaloColor.Name = "cmdNoHaloColor"
        Me.cmdNoHaloColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNoHaloColor.Size = New System.Drawing.Size(173, 27)
        Me.cmdNoHaloColor.TabIndex = 18
        Me.cmdNoHaloColor.Text = "No Halo Color Symbols"
        Me.cmdNoHaloColor.UseVisualStyleBackColor = False
        '
        'cmdBW
        '
        Me.cmdBW.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBW.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBW.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBW.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBW.Location = New System.Drawing.Point(259, 22)
        Me.cmdBW.Name = "cmdBW"
        Me.cmdBW.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBW.Size = New System.Drawing.Size(177, 27)
        Me.cmdBW.TabIndex = 1
        Me.cmdBW.Text = "Standard Black && White Symbols"
        Me.cmdBW.UseVisualStyleBackColor = False
        '
        'cmdColor
        '
        Me.cmdColor.BackColor = System.Drawing.SystemColors.Control
        Me.cmdColor.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdColor.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdColor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdColor.Location = New System.Drawing.Point(26, 21)
        Me.cmdColor.Name = "cmdColor"
        Me.cmdColor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdColor.Size = New System.Drawing.Size(173, 27)
        Me.cmdColor.TabIndex = 0
        Me.cmdColor.Text = " Standard Color Symbols"
        Me.cmdColor.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Info
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Label6.Location = New System.Drawing.Point(14, 93)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(433, 15)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Warning:  This will restore the symbol sizes, colors, and classifications to thei" & _
            "r defaults."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'fraSize
        '
        Me.fraSize.BackColor = System.Drawing.SystemColors.Control
        Me.fraSize.Controls.Add(Me.cmdResetLine)
        Me.fraSize.Controls.Add(Me.cmdResetLabel)
        Me.fraSize.Controls.Add(Me.cmdResetMarker)
        Me.fraSize.Controls.Add(Me.cmdRemUnused)
        Me.fraSize.Controls.Add(Me.cmdClearAll)
        Me.fraSize.Controls.Add(Me.cmdSelectAll)
        Me.fraSize.Controls.Add(Me.lstLayerNames)
        Me.fraSize.Controls.Add(Me.CmdIncreaseLine)
        Me.fraSize.Controls.Add(Me.cmdDecreaseLine)
        Me.fraSize.Controls.Add(Me.cmdIncreaseLabel)
        Me.fraSize.Controls.Add(Me.cmdDecreaseLabel)
        Me.fraSize.Controls.Add(Me.cmdBoldText)
        Me.fraSize.Controls.Add(Me.cmdNormalText)
        Me.fraSize.Controls.Add(Me.cmdDecreaseMarker)
        Me.fraSize.Controls.Add(Me.cmdIncreaseMarker)
        Me.fraSize.Controls.Add(Me.Label7)
        Me.fraSize.Controls.Add(Me.lblLabelSize)
        Me.fraSize.Controls.Add(Me.lblLineSize)
        Me.fraSize.Controls.Add(Me.lblMarkerSize)
        Me.fraSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fraSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraSize.Location = New System.Drawing.Point(6, 171)
        Me.fraSize.Name = "fraSize"
        Me.fraSize.Padding = New System.Windows.Forms.Padding(0)
        Me.fraSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraSize.Size = New System.Drawing.Size(462, 218)
        Me.fraSize.TabIndex = 19
        Me.fraSize.TabStop = False
        Me.fraSize.Text = "Change these layers:  "
        '
        'cmdResetLine
        '
        Me.cmdResetLine.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResetLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResetLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResetLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResetLine.Location = New System.Drawing.Point(341, 56)
        Me.cmdResetLine.Name = "cmdResetLine"
        Me.cmdResetLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResetLine.Size = New System.Drawing.Size(55, 27)
        Me.cmdResetLine.TabIndex = 24
        Me.cmdResetLine.Text = "Reset"
        Me.cmdResetLine.UseVisualStyleBackColor = False
        '
        'cmdResetLabel
        '
        Me.cmdResetLabel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResetLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResetLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResetLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResetLabel.Location = New System.Drawing.Point(341, 94)
        Me.cmdResetLabel.Name = "cmdResetLabel"
        Me.cmdResetLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResetLabel.Size = New System.Drawing.Size(55, 27)
        Me.cmdResetLabel.TabIndex = 25
        Me.cmdResetLabel.Text = "Reset"
        Me.cmdResetLabel.UseVisualStyleBackColor = False
        '
        'cmdResetMarker
        '
        Me.cmdResetMarker.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResetMarker.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResetMarker.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResetMarker.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResetMarker.Location = New System.Drawing.Point(341, 19)
        Me.cmdResetMarker.Name = "cmdResetMarker"
        Me.cmdResetMarker.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResetMarker.Size = New System.Drawing.Size(55, 27)
        Me.cmdResetMarker.TabIndex = 23
        Me.cmdResetMarker.Text = "Reset"
        Me.cmdResetMarker.UseVisualStyleBackColor = False
        '
        'cmdRemUnused
        '
        Me.cmdRemUnused.BackColor = System.Drawing.SystemColors.Control
        Me.cmdRemUnused.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdRemUnused.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRemUnused.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemUnused.Location = New System.Drawing.Point(195, 181)
        Me.cmdRemUnused.Name = "cmdRemUnused"
        Me.cmdRemUnused.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdRemUnused.Size = New System.Drawing.Size(262, 25)
        Me.cmdRemUnused.TabIndex = 22
        Me.cmdRemUnused.Text = "Remove Unused Symbols"
        Me.cmdRemUnused.UseVisualStyleBackColor = False
        '
        'cmdClearAll
        '
        Me.cmdClearAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClearAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClearAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClearAll.Location = New System.Drawing.Point(96, 179)
        Me.cmdClearAll.Name = "cmdClearAll"
        Me.cmdClearAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClearAll.Size = New System.Drawing.Size(69, 27)
        Me.cmdClearAll.TabIndex = 4
        Me.cmdClearAll.Text = "Clear All"
        Me.cmdClearAll.UseVisualStyleBackColor = False
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSelectAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSelectAll.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSelectAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSelectAll.Location = New System.Drawing.Point(9, 179)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSelectAll.Size = New System.Drawing.Size(69, 27)
        Me.cmdSelectAll.TabIndex = 3
        Me.cmdSelectAll.Text = "Select All"
        Me.cmdSelectAll.UseVisualStyleBackColor = False
        '
        'lstLayerNames
        '
        Me.lstLayerNames.BackColor = System.Drawing.SystemColors.Window
        Me.lstLayerNames.CheckOnClick = True
        Me.lstLayerNames.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstLayerNames.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstLayerNames.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstLayerNames.Location = New System.Drawing.Point(9, 19)
        Me.lstLayerNames.Name = "lstLayerNames"
        Me.lstLayerNames.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstLayerNames.Size = New System.Drawing.Size(156, 154)
        Me.lstLayerNames.TabIndex = 2
        '
        'CmdIncreaseLine
        '
        Me.CmdIncreaseLine.BackColor = System.Drawing.SystemColors.Control
        Me.CmdIncreaseLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdIncreaseLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdIncreaseLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdIncreaseLine.Location = New System.Drawing.Point(280, 57)
        Me.CmdIncreaseLine.Name = "CmdIncreaseLine"
        Me.CmdIncreaseLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdIncreaseLine.Size = New System.Drawing.Size(55, 27)
        Me.CmdIncreaseLine.TabIndex = 7
        Me.CmdIncreaseLine.Text = "Larger"
        Me.CmdIncreaseLine.UseVisualStyleBackColor = False
        '
        'cmdDecreaseLine
        '
        Me.cmdDecreaseLine.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDecreaseLine.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDecreaseLine.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDecreaseLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDecreaseLine.Location = New System.Drawing.Point(401, 56)
        Me.cmdDecreaseLine.Name = "cmdDecreaseLine"
        Me.cmdDecreaseLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDecreaseLine.Size = New System.Drawing.Size(55, 27)
        Me.cmdDecreaseLine.TabIndex = 8
        Me.cmdDecreaseLine.Text = "Smaller"
        Me.cmdDecreaseLine.UseVisualStyleBackColor = False
        '
        'cmdIncreaseLabel
        '
        Me.cmdIncreaseLabel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIncreaseLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIncreaseLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIncreaseLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIncreaseLabel.Location = New System.Drawing.Point(280, 94)
        Me.cmdIncreaseLabel.Name = "cmdIncreaseLabel"
        Me.cmdIncreaseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIncreaseLabel.Size = New System.Drawing.Size(55, 27)
        Me.cmdIncreaseLabel.TabIndex = 9
        Me.cmdIncreaseLabel.Text = "Larger"
        Me.cmdIncreaseLabel.UseVisualStyleBackColor = False
        '
        'cmdDecreaseLabel
        '
        Me.cmdDecreaseLabel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDecreaseLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDecreaseLabel.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDecreaseLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDecreaseLabel.Location = New System.Drawing.Point(401, 94)
        Me.cmdDecreaseLabel.Name = "cmdDecreaseLabel"
        Me.cmdDecreaseLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDecreaseLabel.Size = New System.Drawing.Size(55, 27)
        Me.cmdDecreaseLabel.TabIndex = 10
        Me.cmdDecreaseLabel.Text = "Smaller"
        Me.cmdDecreaseLabel.UseVisualStyleBackColor = False
        '
        'cmdBoldText
        '
        Me.cmdBoldText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBoldText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBoldText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdBoldText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBoldText.Location = New System.Drawing.Point(280, 131)
        Me.cmdBoldText.Name = "cmdBoldText"
        Me.cmdBoldText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBoldText.Size = New System.Drawing.Size(85, 27)
        Me.cmdBoldText.TabIndex = 11
        Me.cmdBoldText.Text = "Bold"
        Me.cmdBoldText.UseVisualStyleBackColor = False
        '
        'cmdNormalText
        '
        Me.cmdNormalText.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNormalText.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNormalText.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNormalText.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNormalText.Location = New System.Drawing.Point(371, 131)
        Me.cmdNormalText.Name = "cmdNormalText"
        Me.cmdNormalText.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNormalText.Size = New System.Drawing.Size(85, 27)
        Me.cmdNormalText.TabIndex = 12
        Me.cmdNormalText.Text = "Normal"
        Me.cmdNormalText.UseVisualStyleBackColor = False
        '
        'cmdDecreaseMarker
        '
        Me.cmdDecreaseMarker.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDecreaseMarker.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDecreaseMarker.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdDecreaseMarker.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDecreaseMarker.Location = New System.Drawing.Point(401, 19)
        Me.cmdDecreaseMarker.Name = "cmdDecreaseMarker"
        Me.cmdDecreaseMarker.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDecreaseMarker.Size = New System.Drawing.Size(55, 27)
        Me.cmdDecreaseMarker.TabIndex = 6
        Me.cmdDecreaseMarker.Text = "Smaller"
        Me.cmdDecreaseMarker.UseVisualStyleBackColor = False
        '
        'cmdIncreaseMarker
        '
        Me.cmdIncreaseMarker.BackColor = System.Drawing.SystemColors.Control
        Me.cmdIncreaseMarker.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdIncreaseMarker.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIncreaseMarker.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdIncreaseMarker.Location = New System.Drawing.Point(280, 19)
        Me.cmdIncreaseMarker.Name = "cmdIncreaseMarker"
        Me.cmdIncreaseMarker.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdIncreaseMarker.Size = New System.Drawing.Size(55, 27)
        Me.cmdIncreaseMarker.TabIndex = 5
        Me.cmdIncreaseMarker.Text = "Larger"
        Me.cmdIncreaseMarker.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(171, 137)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(105, 19)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Text Style:"
        '
        'lblLabelSize
        '
        Me.lblLabelSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabelSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabelSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabelSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLabelSize.Location = New System.Drawing.Point(171, 100)
        Me.lblLabelSize.Name = "lblLabelSize"
        Me.lblLabelSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabelSize.Size = New System.Drawing.Size(105, 19)
        Me.lblLabelSize.TabIndex = 20
        Me.lblLabelSize.Text = "Label Size: 100%"
        '
        'lblLineSize
        '
        Me.lblLineSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblLineSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLineSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLineSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLineSize.Location = New System.Drawing.Point(172, 62)
        Me.lblLineSize.Name = "lblLineSize"
        Me.lblLineSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLineSize.Size = New System.Drawing.Size(104, 19)
        Me.lblLineSize.TabIndex = 19
        Me.lblLineSize.Text = "Line Width: 100%"
        '
        'lblMarkerSize
        '
        Me.lblMarkerSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblMarkerSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMarkerSize.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMarkerSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMarkerSize.Location = New System.Drawing.Point(171, 25)
        Me.lblMarkerSize.Name = "lblMarkerSize"
        Me.lblMarkerSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMarkerSize.Size = New System.Drawing.Size(105, 19)
        Me.lblMarkerSize.TabIndex = 18
        Me.lblMarkerSize.Text = "Marker Size: 100%"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(12, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(415, 51)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "This command lets you reset the symbology and classifications for the FIMT layers" & _
            " to their defaults, or change symbol properties on a layer-by-layer basis. "
        '
        'frmIncidentSymbols
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(474, 462)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.fraColor)
        Me.Controls.Add(Me.fraSize)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmIncidentSymbols"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Symbols and Labels"
        Me.fraColor.ResumeLayout(False)
        Me.fraSize.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Public WithEvents fraColor As System.Windows.Forms.GroupBox
    Public WithEvents cmdBW As System.Windows.Forms.Button
    Public WithEvents cmdColor As System.Windows.Forms.Button
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents fraSize As System.Windows.Forms.GroupBox
    Public WithEvents cmdRemUnused As System.Windows.Forms.Button
    Public WithEvents cmdClearAll As System.Windows.Forms.Button
    Public WithEvents cmdSelectAll As System.Windows.Forms.Button
    Public WithEvents lstLayerNames As System.Windows.Forms.CheckedListBox
    Public WithEvents CmdIncreaseLine As System.Windows.Forms.Button
    Public WithEvents cmdDecreaseLine As System.Windows.Forms.Button
    Public WithEvents cmdIncreaseLabel As System.Windows.Forms.Button
    Public WithEvents cmdDecreaseLabel As System.Windows.Forms.Button
    Public WithEvents cmdBoldText As System.Windows.Forms.Button
    Public WithEvents cmdNormalText As System.Windows.Forms.Button
    Public WithEvents cmdDecreaseMarker As System.Windows.Forms.Button
    Public WithEvents cmdIncreaseMarker As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents lblLabelSize As System.Windows.Forms.Label
    Public WithEvents lblLineSize As System.Windows.Forms.Label
    Public WithEvents lblMarkerSize As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents cmdResetLine As System.Windows.Forms.Button
    Public WithEvents cmdResetLabel As System.Windows.Forms.Button
    Public WithEvents cmdResetMarker As System.Windows.Forms.Button
    Public WithEvents cmdNoHaloBw As System.Windows.Forms.Button
    Public WithEvents cmdNoHaloColor As System.Windows.Forms.Button
End Class
