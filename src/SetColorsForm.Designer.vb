<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SetColorsForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetColorsForm))
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.MenuHeader1 = New Torrelio.QuestTool.Contents.MenuHeader()
        Me.lblInfoText = New System.Windows.Forms.Label()
        Me.MbColorPickerButton1 = New MBColorPickerButton()
        Me.tableLayoutMain.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.Label1, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.pnlButtons, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.MenuHeader1, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.lblInfoText, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.MbColorPickerButton1, 2, 4)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.Label1, 2)
        Me.Label1.Name = "Label1"
        '
        'pnlButtons
        '
        resources.ApplyResources(Me.pnlButtons, "pnlButtons")
        Me.tableLayoutMain.SetColumnSpan(Me.pnlButtons, 3)
        Me.pnlButtons.Controls.Add(Me.btnCancel)
        Me.pnlButtons.Controls.Add(Me.btnOk)
        Me.pnlButtons.Name = "pnlButtons"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Name = "btnCancel"
        '
        'btnOk
        '
        resources.ApplyResources(Me.btnOk, "btnOk")
        Me.btnOk.Name = "btnOk"
        '
        'MenuHeader1
        '
        resources.ApplyResources(Me.MenuHeader1, "MenuHeader1")
        Me.MenuHeader1.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.MenuHeader1, 3)
        Me.MenuHeader1.Name = "MenuHeader1"
        '
        'lblInfoText
        '
        resources.ApplyResources(Me.lblInfoText, "lblInfoText")
        Me.lblInfoText.BackColor = System.Drawing.Color.Transparent
        Me.tableLayoutMain.SetColumnSpan(Me.lblInfoText, 3)
        Me.lblInfoText.Name = "lblInfoText"
        '
        'MbColorPickerButton1
        '
        resources.ApplyResources(Me.MbColorPickerButton1, "MbColorPickerButton1")
        Me.MbColorPickerButton1.Arrow = MBColorPickerButton.MB_Arrow.ToDown
        Me.MbColorPickerButton1.BackColor = System.Drawing.Color.Transparent
        Me.MbColorPickerButton1.BaseColor = System.Drawing.Color.White
        Me.MbColorPickerButton1.BaseStrokeColor = System.Drawing.Color.Black
        Me.MbColorPickerButton1.FlatAppearance.BorderSize = 0
        Me.MbColorPickerButton1.GlowingingSpeed = 35
        Me.MbColorPickerButton1.ImageSize = New System.Drawing.Size(13, 12)
        Me.MbColorPickerButton1.MenuListPosition = New System.Drawing.Point(0, 0)
        Me.MbColorPickerButton1.Name = "MbColorPickerButton1"
        Me.MbColorPickerButton1.OnColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.MbColorPickerButton1.OnStrokeColor = System.Drawing.Color.Black
        Me.MbColorPickerButton1.PickedColor = System.Drawing.Color.Black
        Me.MbColorPickerButton1.PressColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MbColorPickerButton1.PressStrokeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.MbColorPickerButton1.Radius = 2
        Me.MbColorPickerButton1.ShowBase = MBColorPickerButton.MB_ShowBase.Yes
        Me.MbColorPickerButton1.SplitButton = MBColorPickerButton.MB_SplitButton.Yes
        Me.MbColorPickerButton1.SplitDistance = 16
        Me.MbColorPickerButton1.UseVisualStyleBackColor = False
        '
        'SetColorsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.tableLayoutMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SetColorsForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.pnlButtons.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlButtons As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents MenuHeader1 As Torrelio.QuestTool.Contents.MenuHeader
    Friend WithEvents lblInfoText As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MbColorPickerButton1 As MBColorPickerButton


End Class
