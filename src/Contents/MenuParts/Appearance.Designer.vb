Namespace Contents.MenuParts
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Appearance
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Appearance))
        Me.pnlAutoScroll = New System.Windows.Forms.Panel
        Me.tableLayoutMain = New System.Windows.Forms.TableLayoutPanel
        Me.btnStdTextBoxColor = New System.Windows.Forms.Button
        Me.chkBoxFixColorForNotes = New System.Windows.Forms.CheckBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.linkLabelReloadFromFile = New System.Windows.Forms.LinkLabel
        Me.chkBoxToolBarRightAligned = New System.Windows.Forms.CheckBox
        Me.chkBoxUseSplitScreen = New System.Windows.Forms.CheckBox
        Me.cmbWindowStyles = New System.Windows.Forms.ComboBox
        Me.linkLabelSetBgColorProcessControls = New System.Windows.Forms.LinkLabel
        Me.lblHeaderThird = New System.Windows.Forms.Label
        Me.btnProcessControlsBackColor = New System.Windows.Forms.Button
        Me.chkShowOnlyToMaxCL = New System.Windows.Forms.CheckBox
        Me.lblHeaderAnalyze = New System.Windows.Forms.Label
        Me.chkShowAcronymInFQDCharts = New System.Windows.Forms.CheckBox
        Me.linkLabelResetDefaultColors = New System.Windows.Forms.LinkLabel
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.pnlAutoScroll.SuspendLayout()
        Me.tableLayoutMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlAutoScroll
        '
        resources.ApplyResources(Me.pnlAutoScroll, "pnlAutoScroll")
        Me.pnlAutoScroll.Controls.Add(Me.tableLayoutMain)
        Me.pnlAutoScroll.Name = "pnlAutoScroll"
        '
        'tableLayoutMain
        '
        resources.ApplyResources(Me.tableLayoutMain, "tableLayoutMain")
        Me.tableLayoutMain.Controls.Add(Me.btnStdTextBoxColor, 1, 3)
        Me.tableLayoutMain.Controls.Add(Me.chkBoxFixColorForNotes, 0, 3)
        Me.tableLayoutMain.Controls.Add(Me.lblHeader, 0, 0)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelReloadFromFile, 0, 15)
        Me.tableLayoutMain.Controls.Add(Me.chkBoxToolBarRightAligned, 0, 1)
        Me.tableLayoutMain.Controls.Add(Me.chkBoxUseSplitScreen, 0, 2)
        Me.tableLayoutMain.Controls.Add(Me.cmbWindowStyles, 0, 11)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelSetBgColorProcessControls, 0, 4)
        Me.tableLayoutMain.Controls.Add(Me.lblHeaderThird, 0, 10)
        Me.tableLayoutMain.Controls.Add(Me.btnProcessControlsBackColor, 1, 4)
        Me.tableLayoutMain.Controls.Add(Me.chkShowOnlyToMaxCL, 0, 8)
        Me.tableLayoutMain.Controls.Add(Me.lblHeaderAnalyze, 0, 6)
        Me.tableLayoutMain.Controls.Add(Me.chkShowAcronymInFQDCharts, 0, 7)
        Me.tableLayoutMain.Controls.Add(Me.linkLabelResetDefaultColors, 0, 13)
        Me.tableLayoutMain.Name = "tableLayoutMain"
        '
        'btnStdTextBoxColor
        '
        Me.btnStdTextBoxColor.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.btnStdTextBoxColor, "btnStdTextBoxColor")
        Me.btnStdTextBoxColor.Name = "btnStdTextBoxColor"
        Me.btnStdTextBoxColor.UseVisualStyleBackColor = False
        '
        'chkBoxFixColorForNotes
        '
        resources.ApplyResources(Me.chkBoxFixColorForNotes, "chkBoxFixColorForNotes")
        Me.chkBoxFixColorForNotes.Name = "chkBoxFixColorForNotes"
        Me.chkBoxFixColorForNotes.UseVisualStyleBackColor = True
        '
        'lblHeader
        '
        resources.ApplyResources(Me.lblHeader, "lblHeader")
        Me.lblHeader.Name = "lblHeader"
        '
        'linkLabelReloadFromFile
        '
        resources.ApplyResources(Me.linkLabelReloadFromFile, "linkLabelReloadFromFile")
        Me.linkLabelReloadFromFile.Name = "linkLabelReloadFromFile"
        Me.linkLabelReloadFromFile.TabStop = True
        '
        'chkBoxToolBarRightAligned
        '
        resources.ApplyResources(Me.chkBoxToolBarRightAligned, "chkBoxToolBarRightAligned")
        Me.chkBoxToolBarRightAligned.Name = "chkBoxToolBarRightAligned"
        Me.chkBoxToolBarRightAligned.UseVisualStyleBackColor = True
        '
        'chkBoxUseSplitScreen
        '
        resources.ApplyResources(Me.chkBoxUseSplitScreen, "chkBoxUseSplitScreen")
        Me.chkBoxUseSplitScreen.Name = "chkBoxUseSplitScreen"
        Me.chkBoxUseSplitScreen.UseVisualStyleBackColor = True
        '
        'cmbWindowStyles
        '
        resources.ApplyResources(Me.cmbWindowStyles, "cmbWindowStyles")
        Me.cmbWindowStyles.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbWindowStyles.FormattingEnabled = True
        Me.cmbWindowStyles.Name = "cmbWindowStyles"
        '
        'linkLabelSetBgColorProcessControls
        '
        resources.ApplyResources(Me.linkLabelSetBgColorProcessControls, "linkLabelSetBgColorProcessControls")
        Me.linkLabelSetBgColorProcessControls.Name = "linkLabelSetBgColorProcessControls"
        Me.linkLabelSetBgColorProcessControls.TabStop = True
        '
        'lblHeaderThird
        '
        resources.ApplyResources(Me.lblHeaderThird, "lblHeaderThird")
        Me.lblHeaderThird.Name = "lblHeaderThird"
        '
        'btnProcessControlsBackColor
        '
        Me.btnProcessControlsBackColor.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.btnProcessControlsBackColor, "btnProcessControlsBackColor")
        Me.btnProcessControlsBackColor.Name = "btnProcessControlsBackColor"
        Me.btnProcessControlsBackColor.UseVisualStyleBackColor = False
        '
        'chkShowOnlyToMaxCL
        '
        resources.ApplyResources(Me.chkShowOnlyToMaxCL, "chkShowOnlyToMaxCL")
        Me.chkShowOnlyToMaxCL.Name = "chkShowOnlyToMaxCL"
        Me.chkShowOnlyToMaxCL.UseVisualStyleBackColor = True
        Me.chkShowOnlyToMaxCL.Checked = True
        '
        'lblHeaderAnalyze
        '
        resources.ApplyResources(Me.lblHeaderAnalyze, "lblHeaderAnalyze")
        Me.lblHeaderAnalyze.Name = "lblHeaderAnalyze"
        '
        'chkShowAcronymInFQDCharts
        '
        resources.ApplyResources(Me.chkShowAcronymInFQDCharts, "chkShowAcronymInFQDCharts")
        Me.chkShowAcronymInFQDCharts.Name = "chkShowAcronymInFQDCharts"
        Me.chkShowAcronymInFQDCharts.UseVisualStyleBackColor = True
        '
        'linkLabelResetDefaultColors
        '
        resources.ApplyResources(Me.linkLabelResetDefaultColors, "linkLabelResetDefaultColors")
        Me.linkLabelResetDefaultColors.Name = "linkLabelResetDefaultColors"
        Me.linkLabelResetDefaultColors.TabStop = True
        '
        'Appearance
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlAutoScroll)
        Me.Name = "Appearance"
        Me.pnlAutoScroll.ResumeLayout(False)
        Me.pnlAutoScroll.PerformLayout()
        Me.tableLayoutMain.ResumeLayout(False)
        Me.tableLayoutMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlAutoScroll As System.Windows.Forms.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents chkBoxUseSplitScreen As System.Windows.Forms.CheckBox
    Friend WithEvents chkBoxToolBarRightAligned As System.Windows.Forms.CheckBox
    Friend WithEvents btnProcessControlsBackColor As System.Windows.Forms.Button
    Friend WithEvents chkShowOnlyToMaxCL As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowAcronymInFQDCharts As System.Windows.Forms.CheckBox
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents lblHeaderAnalyze As System.Windows.Forms.Label
    Friend WithEvents linkLabelSetBgColorProcessControls As System.Windows.Forms.LinkLabel
    Friend WithEvents cmbWindowStyles As System.Windows.Forms.ComboBox
    Friend WithEvents lblHeaderThird As System.Windows.Forms.Label
    Friend WithEvents linkLabelResetDefaultColors As System.Windows.Forms.LinkLabel
    Friend WithEvents linkLabelReloadFromFile As System.Windows.Forms.LinkLabel
    Friend WithEvents tableLayoutMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents btnStdTextBoxColor As System.Windows.Forms.Button
    Friend WithEvents chkBoxFixColorForNotes As System.Windows.Forms.CheckBox

End Class
End Namespace
