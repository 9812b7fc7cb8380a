<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MBColorPickerHelper
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    Friend WithEvents MbColorPicker1 As MBColorPicker

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MbColorPicker1 = New MBColorPicker()
        Me.SuspendLayout()
        '
        'MbColorPicker1
        '
        Me.MbColorPicker1.Location = New System.Drawing.Point(0, 0)
        Me.MbColorPicker1.Name = "MbColorPicker1"
        Me.MbColorPicker1.SelectedColor = System.Drawing.Color.Black
        Me.MbColorPicker1.Size = New System.Drawing.Size(155, 146)
        Me.MbColorPicker1.TabIndex = 0
        '
        'MBColorPickerHelper
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(155, 145)
        Me.Controls.Add(Me.MbColorPicker1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "MBColorPickerHelper"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "MBColorPickerHelper"
        Me.ResumeLayout(False)

    End Sub

End Class
