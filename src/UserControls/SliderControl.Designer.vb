Namespace UserControls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SliderControl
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
        Me.PicValueBar = New System.Windows.Forms.PictureBox()
        Me.TxtValue = New System.Windows.Forms.TextBox()
        Me.PicNegativValue = New System.Windows.Forms.PictureBox()
        Me.LblPercent = New System.Windows.Forms.Label()
        Me.BtnSliderBackGround = New System.Windows.Forms.Button()
        Me.PanelBorderLeft = New System.Windows.Forms.Panel()
        Me.PanelBorderRight = New System.Windows.Forms.Panel()
        Me.PanelBorderTop = New System.Windows.Forms.Panel()
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.PicBoxIcon = New System.Windows.Forms.PictureBox()
        Me.PicBoxPAText = New System.Windows.Forms.PictureBox()
        Me.LblSliderNumber = New System.Windows.Forms.Label()
        Me.picBoxWarningIcon = New System.Windows.Forms.PictureBox()
        CType(Me.PicValueBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicNegativValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBoxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBoxPAText, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBoxWarningIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicValueBar
        '
        Me.PicValueBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.PicValueBar.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicValueBar.Location = New System.Drawing.Point(21, 41)
        Me.PicValueBar.Name = "PicValueBar"
        Me.PicValueBar.Size = New System.Drawing.Size(10, 101)
        Me.PicValueBar.TabIndex = 0
        Me.PicValueBar.TabStop = False
        '
        'TxtValue
        '
        Me.TxtValue.Location = New System.Drawing.Point(3, 157)
        Me.TxtValue.MaxLength = 3
        Me.TxtValue.Name = "TxtValue"
        Me.TxtValue.Size = New System.Drawing.Size(26, 20)
        Me.TxtValue.TabIndex = 1
        '
        'PicNegativValue
        '
        Me.PicNegativValue.BackColor = System.Drawing.Color.Gray
        Me.PicNegativValue.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicNegativValue.Location = New System.Drawing.Point(22, 41)
        Me.PicNegativValue.MaximumSize = New System.Drawing.Size(8, 100)
        Me.PicNegativValue.Name = "PicNegativValue"
        Me.PicNegativValue.Size = New System.Drawing.Size(8, 50)
        Me.PicNegativValue.TabIndex = 3
        Me.PicNegativValue.TabStop = False
        '
        'LblPercent
        '
        Me.LblPercent.AutoSize = True
        Me.LblPercent.Location = New System.Drawing.Point(29, 161)
        Me.LblPercent.Name = "LblPercent"
        Me.LblPercent.Size = New System.Drawing.Size(0, 13)
        Me.LblPercent.TabIndex = 4
        '
        'BtnSliderBackGround
        '
        Me.BtnSliderBackGround.Location = New System.Drawing.Point(1, 32)
        Me.BtnSliderBackGround.Name = "BtnSliderBackGround"
        Me.BtnSliderBackGround.Size = New System.Drawing.Size(34, 124)
        Me.BtnSliderBackGround.TabIndex = 2
        Me.BtnSliderBackGround.TabStop = False
        Me.BtnSliderBackGround.UseVisualStyleBackColor = True
        '
        'PanelBorderLeft
        '
        Me.PanelBorderLeft.BackColor = System.Drawing.Color.DarkRed
        Me.PanelBorderLeft.Location = New System.Drawing.Point(3, 32)
        Me.PanelBorderLeft.Name = "PanelBorderLeft"
        Me.PanelBorderLeft.Size = New System.Drawing.Size(6, 126)
        Me.PanelBorderLeft.TabIndex = 5
        Me.PanelBorderLeft.Visible = False
        '
        'PanelBorderRight
        '
        Me.PanelBorderRight.BackColor = System.Drawing.Color.DarkRed
        Me.PanelBorderRight.Location = New System.Drawing.Point(32, 32)
        Me.PanelBorderRight.Name = "PanelBorderRight"
        Me.PanelBorderRight.Size = New System.Drawing.Size(6, 126)
        Me.PanelBorderRight.TabIndex = 6
        Me.PanelBorderRight.Visible = False
        '
        'PanelBorderTop
        '
        Me.PanelBorderTop.BackColor = System.Drawing.Color.DarkRed
        Me.PanelBorderTop.Location = New System.Drawing.Point(8, 32)
        Me.PanelBorderTop.Name = "PanelBorderTop"
        Me.PanelBorderTop.Size = New System.Drawing.Size(25, 6)
        Me.PanelBorderTop.TabIndex = 7
        Me.PanelBorderTop.Visible = False
        '
        'PanelBottom
        '
        Me.PanelBottom.BackColor = System.Drawing.Color.DarkRed
        Me.PanelBottom.Location = New System.Drawing.Point(7, 152)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(25, 6)
        Me.PanelBottom.TabIndex = 8
        Me.PanelBottom.Visible = False
        '
        'PicBoxIcon
        '
        Me.PicBoxIcon.BackColor = System.Drawing.Color.Transparent
        Me.PicBoxIcon.Location = New System.Drawing.Point(4, 0)
        Me.PicBoxIcon.Name = "PicBoxIcon"
        Me.PicBoxIcon.Size = New System.Drawing.Size(32, 32)
        Me.PicBoxIcon.TabIndex = 9
        Me.PicBoxIcon.TabStop = False
        '
        'PicBoxPAText
        '
        Me.PicBoxPAText.BackColor = System.Drawing.Color.Transparent
        Me.PicBoxPAText.Location = New System.Drawing.Point(6, 41)
        Me.PicBoxPAText.Name = "PicBoxPAText"
        Me.PicBoxPAText.Size = New System.Drawing.Size(14, 100)
        Me.PicBoxPAText.TabIndex = 10
        Me.PicBoxPAText.TabStop = False
        '
        'LblSliderNumber
        '
        Me.LblSliderNumber.AutoSize = True
        Me.LblSliderNumber.BackColor = System.Drawing.Color.Transparent
        Me.LblSliderNumber.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblSliderNumber.ForeColor = System.Drawing.Color.DarkBlue
        Me.LblSliderNumber.Location = New System.Drawing.Point(25, 138)
        Me.LblSliderNumber.Name = "LblSliderNumber"
        Me.LblSliderNumber.Size = New System.Drawing.Size(0, 10)
        Me.LblSliderNumber.TabIndex = 11
        Me.LblSliderNumber.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'picBoxWarningIcon
        '
        Me.picBoxWarningIcon.BackColor = System.Drawing.Color.Transparent
        Me.picBoxWarningIcon.Location = New System.Drawing.Point(23, 19)
        Me.picBoxWarningIcon.Name = "picBoxWarningIcon"
        Me.picBoxWarningIcon.Size = New System.Drawing.Size(12, 12)
        Me.picBoxWarningIcon.TabIndex = 12
        Me.picBoxWarningIcon.TabStop = False
        '
        'SliderControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.TxtValue)
        Me.Controls.Add(Me.picBoxWarningIcon)
        Me.Controls.Add(Me.LblSliderNumber)
        Me.Controls.Add(Me.PicBoxPAText)
        Me.Controls.Add(Me.LblPercent)
        Me.Controls.Add(Me.PicBoxIcon)
        Me.Controls.Add(Me.PanelBottom)
        Me.Controls.Add(Me.PanelBorderTop)
        Me.Controls.Add(Me.PanelBorderRight)
        Me.Controls.Add(Me.PanelBorderLeft)
        Me.Controls.Add(Me.PicNegativValue)
        Me.Controls.Add(Me.PicValueBar)
        Me.Controls.Add(Me.BtnSliderBackGround)
        Me.Name = "SliderControl"
        Me.Size = New System.Drawing.Size(40, 179)
        CType(Me.PicValueBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicNegativValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBoxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBoxPAText, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBoxWarningIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicValueBar As System.Windows.Forms.PictureBox
    Friend WithEvents TxtValue As System.Windows.Forms.TextBox
    Friend WithEvents PicNegativValue As System.Windows.Forms.PictureBox
    Friend WithEvents LblPercent As System.Windows.Forms.Label
    Friend WithEvents BtnSliderBackGround As System.Windows.Forms.Button
    Friend WithEvents PanelBorderLeft As System.Windows.Forms.Panel
    Friend WithEvents PanelBorderRight As System.Windows.Forms.Panel
    Friend WithEvents PanelBorderTop As System.Windows.Forms.Panel
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents PicBoxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents PicBoxPAText As System.Windows.Forms.PictureBox
    Friend WithEvents LblSliderNumber As System.Windows.Forms.Label
    Friend WithEvents picBoxWarningIcon As System.Windows.Forms.PictureBox

End Class
End Namespace
