<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.btnFG = New System.Windows.Forms.Button()
        Me.btnDV = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'mainMenu1
        '
        Me.mainMenu1.MenuItems.Add(Me.MenuItem1)
        '
        'MenuItem1
        '
        Me.MenuItem1.Text = "EXIT"
        '
        'btnFG
        '
        Me.btnFG.Location = New System.Drawing.Point(49, 60)
        Me.btnFG.Name = "btnFG"
        Me.btnFG.Size = New System.Drawing.Size(131, 30)
        Me.btnFG.TabIndex = 0
        Me.btnFG.Text = "FG"
        '
        'btnDV
        '
        Me.btnDV.Location = New System.Drawing.Point(49, 107)
        Me.btnDV.Name = "btnDV"
        Me.btnDV.Size = New System.Drawing.Size(131, 30)
        Me.btnDV.TabIndex = 1
        Me.btnDV.Text = "DV"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(49, 155)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(131, 30)
        Me.Button1.TabIndex = 2
        Me.Button1.Text = "History"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.btnDV)
        Me.Controls.Add(Me.btnFG)
        Me.Menu = Me.mainMenu1
        Me.Name = "Form1"
        Me.Text = "RALRAREX Mobile v.24.06.2025"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnFG As System.Windows.Forms.Button
    Friend WithEvents btnDV As System.Windows.Forms.Button
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
