Namespace SupportingControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PicBoxButton
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.picBoxText = New System.Windows.Forms.PictureBox()
        CType(Me.picBoxText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picBoxText
        '
        Me.picBoxText.BackColor = System.Drawing.Color.Transparent
        Me.picBoxText.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picBoxText.Location = New System.Drawing.Point(0, 0)
        Me.picBoxText.Name = "picBoxText"
        Me.picBoxText.Size = New System.Drawing.Size(24, 200)
        Me.picBoxText.TabIndex = 0
        Me.picBoxText.TabStop = False
        '
        'PicBoxButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picBoxText)
        Me.Name = "PicBoxButton"
        Me.Size = New System.Drawing.Size(24, 200)
        CType(Me.picBoxText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picBoxText As System.Windows.Forms.PictureBox

End Class
End Namespace
