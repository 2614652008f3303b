<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMultiFieldLabel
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbLayers = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstFieldNames = New System.Windows.Forms.CheckedListBox
        Me.chkIncludeFieldNames = New System.Windows.Forms.CheckBox
        Me.cmdLabel = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Layer:"
        '
        'cmbLayers
        '
        Me.cmbLayers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLayers.Location = New System.Drawing.Point(12, 28)
        Me.cmbLayers.Name = "cmbLayers"
        Me.cmbLayers.Size = New System.Drawing.Size(260, 21)
        Me.cmbLayers.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Fields to label with:"
        '
        'lstFieldNames
        '
        Me.lstFieldNames.CheckOnClick = True
        Me.lstFieldNames.Location = New System.Drawing.Point(12, 74)
        Me.lstFieldNames.Name = "lstFieldNames"
        Me.lstFieldNames.Size = New System.Drawing.Size(260, 154)
        Me.lstFieldNames.TabIndex = 3
        '
        'chkIncludeFieldNames
        '
        Me.chkIncludeFieldNames.AutoSize = True
        Me.chkIncludeFieldNames.Location = New System.Drawing.Point(12, 236)
        Me.chkIncludeFieldNames.Name = "chkIncludeFieldNames"
        Me.chkIncludeFieldNames.Size = New System.Drawing.Size(150, 17)
        Me.chkIncludeFieldNames.TabIndex = 4
        Me.chkIncludeFieldNames.Text = "Include field names"
        '
        'cmdLabel
        '
        Me.cmdLabel.Location = New System.Drawing.Point(116, 262)
        Me.cmdLabel.Name = "cmdLabel"
        Me.cmdLabel.Size = New System.Drawing.Size(75, 25)
        Me.cmdLabel.TabIndex = 5
        Me.cmdLabel.Text = "Label"
        '
        'cmdClose
        '
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Location = New System.Drawing.Point(197, 262)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(75, 25)
        Me.cmdClose.TabIndex = 6
        Me.cmdClose.Text = "Close"
        '
        'frmMultiFieldLabel
        '
        Me.AcceptButton = Me.cmdLabel
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(284, 297)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbLayers)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lstFieldNames)
        Me.Controls.Add(Me.chkIncludeFieldNames)
        Me.Controls.Add(Me.cmdLabel)
        Me.Controls.Add(Me.cmdClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMultiFieldLabel"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Label Multiple Fields"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbLayers As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstFieldNames As System.Windows.Forms.CheckedListBox
    Friend WithEvents chkIncludeFieldNames As System.Windows.Forms.CheckBox
    Friend WithEvents cmdLabel As System.Windows.Forms.Button
    Friend WithEvents cmdClose As System.Windows.Forms.Button
End Class
