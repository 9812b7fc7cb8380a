Namespace UserControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ApplicableComboBoxControl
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
        Me.CmbMyComboBox = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'CmbMyComboBox
        '
        Me.CmbMyComboBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CmbMyComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMyComboBox.FormattingEnabled = True
        Me.CmbMyComboBox.ItemHeight = 13
        Me.CmbMyComboBox.Location = New System.Drawing.Point(3, 1)
        Me.CmbMyComboBox.Name = "CmbMyComboBox"
        Me.CmbMyComboBox.Size = New System.Drawing.Size(138, 21)
        Me.CmbMyComboBox.TabIndex = 0
        '
        'ApplicableComboBoxControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.CmbMyComboBox)
        Me.Name = "ApplicableComboBoxControl"
        Me.Size = New System.Drawing.Size(144, 26)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CmbMyComboBox As System.Windows.Forms.ComboBox

End Class
End Namespace
