<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_About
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

    Friend WithEvents Button_Ok As System.Windows.Forms.Button
    Friend WithEvents TextBox_About As System.Windows.Forms.TextBox
    Friend WithEvents Label_Author As System.Windows.Forms.Label
    Friend WithEvents Label_AuthorName As System.Windows.Forms.Label
    Friend WithEvents Label_Program As System.Windows.Forms.Label
    Friend WithEvents Label_VersionNumber As System.Windows.Forms.Label
    Friend WithEvents Label_Version As System.Windows.Forms.Label
    Friend WithEvents Label_ProgName As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_About))
        Me.Button_Ok = New System.Windows.Forms.Button
        Me.Label_Program = New System.Windows.Forms.Label
        Me.Label_VersionNumber = New System.Windows.Forms.Label
        Me.TextBox_About = New System.Windows.Forms.TextBox
        Me.Label_Author = New System.Windows.Forms.Label
        Me.Label_AuthorName = New System.Windows.Forms.Label
        Me.Label_Version = New System.Windows.Forms.Label
        Me.Label_ProgName = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button_Ok
        '
        Me.Button_Ok.Location = New System.Drawing.Point(104, 192)
        Me.Button_Ok.Name = "Button_Ok"
        Me.Button_Ok.Size = New System.Drawing.Size(72, 24)
        Me.Button_Ok.TabIndex = 1
        Me.Button_Ok.Text = "Ok"
        '
        'Label_Program
        '
        Me.Label_Program.Location = New System.Drawing.Point(16, 8)
        Me.Label_Program.Name = "Label_Program"
        Me.Label_Program.Size = New System.Drawing.Size(112, 16)
        Me.Label_Program.TabIndex = 2
        Me.Label_Program.Text = "Program Name:"
        Me.Label_Program.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_VersionNumber
        '
        Me.Label_VersionNumber.Location = New System.Drawing.Point(136, 24)
        Me.Label_VersionNumber.Name = "Label_VersionNumber"
        Me.Label_VersionNumber.Size = New System.Drawing.Size(72, 16)
        Me.Label_VersionNumber.TabIndex = 2
        Me.Label_VersionNumber.Text = "Version#"
        Me.Label_VersionNumber.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBox_About
        '
        Me.TextBox_About.Location = New System.Drawing.Point(16, 64)
        Me.TextBox_About.Multiline = True
        Me.TextBox_About.Name = "TextBox_About"
        Me.TextBox_About.ReadOnly = True
        Me.TextBox_About.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_About.Size = New System.Drawing.Size(264, 120)
        Me.TextBox_About.TabIndex = 3
        '
        'Label_Author
        '
        Me.Label_Author.Location = New System.Drawing.Point(16, 40)
        Me.Label_Author.Name = "Label_Author"
        Me.Label_Author.Size = New System.Drawing.Size(112, 16)
        Me.Label_Author.TabIndex = 2
        Me.Label_Author.Text = "Author:"
        Me.Label_Author.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_AuthorName
        '
        Me.Label_AuthorName.Location = New System.Drawing.Point(136, 40)
        Me.Label_AuthorName.Name = "Label_AuthorName"
        Me.Label_AuthorName.Size = New System.Drawing.Size(136, 16)
        Me.Label_AuthorName.TabIndex = 2
        Me.Label_AuthorName.Text = "Author Name"
        Me.Label_AuthorName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Version
        '
        Me.Label_Version.Location = New System.Drawing.Point(16, 24)
        Me.Label_Version.Name = "Label_Version"
        Me.Label_Version.Size = New System.Drawing.Size(112, 16)
        Me.Label_Version.TabIndex = 2
        Me.Label_Version.Text = "Version:"
        Me.Label_Version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_ProgName
        '
        Me.Label_ProgName.Location = New System.Drawing.Point(136, 8)
        Me.Label_ProgName.Name = "Label_ProgName"
        Me.Label_ProgName.Size = New System.Drawing.Size(112, 16)
        Me.Label_ProgName.TabIndex = 2
        Me.Label_ProgName.Text = "ProgramName"
        Me.Label_ProgName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Form_About
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(296, 223)
        Me.Controls.Add(Me.TextBox_About)
        Me.Controls.Add(Me.Label_Program)
        Me.Controls.Add(Me.Button_Ok)
        Me.Controls.Add(Me.Label_VersionNumber)
        Me.Controls.Add(Me.Label_Author)
        Me.Controls.Add(Me.Label_AuthorName)
        Me.Controls.Add(Me.Label_Version)
        Me.Controls.Add(Me.Label_ProgName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Form_About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About VallaLor"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
