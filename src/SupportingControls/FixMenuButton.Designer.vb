Namespace SupportingControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FixMenuButton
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FixMenuButton))
        Me.imgListFixMenuBtn = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'imgListFixMenuBtn
        '
        Me.imgListFixMenuBtn.ImageStream = CType(resources.GetObject("imgListFixMenuBtn.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListFixMenuBtn.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListFixMenuBtn.Images.SetKeyName(0, "pinNotFixed.png")
        Me.imgListFixMenuBtn.Images.SetKeyName(1, "pinFixed.png")
        Me.imgListFixMenuBtn.Images.SetKeyName(2, "pinNotFixedwBorder.png")
        Me.imgListFixMenuBtn.Images.SetKeyName(3, "pinFixedwBorder.png")
        '
        'FixMenuButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Name = "FixMenuButton"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imgListFixMenuBtn As System.Windows.Forms.ImageList

End Class
End Namespace
