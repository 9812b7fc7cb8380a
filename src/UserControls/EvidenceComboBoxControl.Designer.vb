Namespace UserControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EvidenceComboBoxControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CmbEvidenceCombo = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'CmbEvidenceCombo
        '
        Me.CmbEvidenceCombo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbEvidenceCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbEvidenceCombo.FormattingEnabled = True
        Me.CmbEvidenceCombo.ItemHeight = 13
        Me.CmbEvidenceCombo.Location = New System.Drawing.Point(3, 1)
        Me.CmbEvidenceCombo.Name = "CmbEvidenceCombo"
        Me.CmbEvidenceCombo.Size = New System.Drawing.Size(138, 21)
        Me.CmbEvidenceCombo.TabIndex = 0
        '
        'EvidenceComboBoxControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.CmbEvidenceCombo)
        Me.Name = "EvidenceComboBoxControl"
        Me.Size = New System.Drawing.Size(144, 26)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CmbEvidenceCombo As System.Windows.Forms.ComboBox

End Class
End Namespace
