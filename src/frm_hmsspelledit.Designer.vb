<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_hmsspelledit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_hmsspelledit))
        Me.BtnCloseWhole = New System.Windows.Forms.Button()
        Me.btnreplaceall = New System.Windows.Forms.Button()
        Me.edit_error = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.edit_replace = New System.Windows.Forms.TextBox()
        Me.list_suggestion = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnreplaceword = New System.Windows.Forms.Button()
        Me.btnignoreword = New System.Windows.Forms.Button()
        Me.btnignoreall = New System.Windows.Forms.Button()
        Me.BtnCloseThis = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'BtnCloseWhole
        '
        resources.ApplyResources(Me.BtnCloseWhole, "BtnCloseWhole")
        Me.BtnCloseWhole.Name = "BtnCloseWhole"
        '
        'btnreplaceall
        '
        resources.ApplyResources(Me.btnreplaceall, "btnreplaceall")
        Me.btnreplaceall.Name = "btnreplaceall"
        '
        'edit_error
        '
        resources.ApplyResources(Me.edit_error, "edit_error")
        Me.edit_error.Name = "edit_error"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'edit_replace
        '
        resources.ApplyResources(Me.edit_replace, "edit_replace")
        Me.edit_replace.Name = "edit_replace"
        '
        'list_suggestion
        '
        Me.list_suggestion.FormattingEnabled = True
        resources.ApplyResources(Me.list_suggestion, "list_suggestion")
        Me.list_suggestion.Name = "list_suggestion"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'btnreplaceword
        '
        resources.ApplyResources(Me.btnreplaceword, "btnreplaceword")
        Me.btnreplaceword.Name = "btnreplaceword"
        '
        'btnignoreword
        '
        resources.ApplyResources(Me.btnignoreword, "btnignoreword")
        Me.btnignoreword.Name = "btnignoreword"
        '
        'btnignoreall
        '
        resources.ApplyResources(Me.btnignoreall, "btnignoreall")
        Me.btnignoreall.Name = "btnignoreall"
        '
        'BtnCloseThis
        '
        resources.ApplyResources(Me.BtnCloseThis, "BtnCloseThis")
        Me.BtnCloseThis.Name = "BtnCloseThis"
        '
        'frm_hmsspelledit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.BtnCloseThis)
        Me.Controls.Add(Me.btnignoreall)
        Me.Controls.Add(Me.btnignoreword)
        Me.Controls.Add(Me.btnreplaceword)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.list_suggestion)
        Me.Controls.Add(Me.edit_replace)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnCloseWhole)
        Me.Controls.Add(Me.btnreplaceall)
        Me.Controls.Add(Me.edit_error)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_hmsspelledit"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BtnCloseWhole As System.Windows.Forms.Button
    Friend WithEvents btnreplaceall As System.Windows.Forms.Button
    Friend WithEvents edit_error As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents edit_replace As System.Windows.Forms.TextBox
    Friend WithEvents list_suggestion As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnreplaceword As System.Windows.Forms.Button
    Friend WithEvents btnignoreword As System.Windows.Forms.Button
    Friend WithEvents btnignoreall As System.Windows.Forms.Button
    Friend WithEvents BtnCloseThis As System.Windows.Forms.Button
End Class
