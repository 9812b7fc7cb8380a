Namespace SupportingControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CloseButton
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CloseButton))
        Me.imgListCloseButton = New System.Windows.Forms.ImageList(Me.components)
        Me.SuspendLayout()
        '
        'imgListCloseButton
        '
        Me.imgListCloseButton.ImageStream = CType(resources.GetObject("imgListCloseButton.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgListCloseButton.TransparentColor = System.Drawing.Color.Transparent
        Me.imgListCloseButton.Images.SetKeyName(0, "SmallClose.bmp")
        Me.imgListCloseButton.Images.SetKeyName(1, "SmallCloseHighlight.bmp")
        Me.imgListCloseButton.Images.SetKeyName(2, "SmallClosePressed.bmp")
        '
        'CloseButton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "CloseButton"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents imgListCloseButton As System.Windows.Forms.ImageList

End Class
End Namespace
