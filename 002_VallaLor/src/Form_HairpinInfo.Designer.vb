<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_HairpinInfo
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents TextBox_Info As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TextBox_Info = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'TextBox_Info
        '
        Me.TextBox_Info.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox_Info.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.TextBox_Info.Multiline = True
        Me.TextBox_Info.Name = "TextBox_Info"
        Me.TextBox_Info.ReadOnly = True
        Me.TextBox_Info.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox_Info.TabIndex = 0
        '
        'Form_HairpinInfo
        '
        Me.ClientSize = New System.Drawing.Size(420, 320)
        Me.Controls.Add(Me.TextBox_Info)
        Me.Name = "Form_HairpinInfo"
        Me.Text = "Hairpin Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
