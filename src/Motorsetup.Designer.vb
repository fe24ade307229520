<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Motorsetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.spindleapp = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'spindleapp
        '
        Me.spindleapp.AutoSize = True
        Me.spindleapp.Location = New System.Drawing.Point(32, 25)
        Me.spindleapp.Name = "spindleapp"
        Me.spindleapp.Size = New System.Drawing.Size(122, 17)
        Me.spindleapp.TabIndex = 0
        Me.spindleapp.Text = "Spindle application"
        Me.spindleapp.UseVisualStyleBackColor = True
        '
        'Motorsetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 81)
        Me.Controls.Add(Me.spindleapp)
        Me.Name = "Motorsetup"
        Me.Text = "Motorsetup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents spindleapp As System.Windows.Forms.CheckBox
End Class
