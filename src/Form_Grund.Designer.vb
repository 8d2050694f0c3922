<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Grund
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
        Me.AktuellerDatensatz = New System.Windows.Forms.Label()
        Me.LabelGross = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'AktuellerDatensatz
        '
        Me.AktuellerDatensatz.AutoSize = True
        Me.AktuellerDatensatz.Location = New System.Drawing.Point(18, 13)
        Me.AktuellerDatensatz.Name = "AktuellerDatensatz"
        Me.AktuellerDatensatz.Size = New System.Drawing.Size(39, 13)
        Me.AktuellerDatensatz.TabIndex = 0
        Me.AktuellerDatensatz.Text = "Label1"
        '
        'LabelGross
        '
        Me.LabelGross.AutoSize = True
        Me.LabelGross.Location = New System.Drawing.Point(16, 200)
        Me.LabelGross.Name = "LabelGross"
        Me.LabelGross.Size = New System.Drawing.Size(39, 13)
        Me.LabelGross.TabIndex = 1
        Me.LabelGross.Text = "Label1"
        Me.LabelGross.Visible = False
        '
        'Form_Grund
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1354, 733)
        Me.Controls.Add(Me.LabelGross)
        Me.Controls.Add(Me.AktuellerDatensatz)
        Me.Name = "Form_Grund"
        Me.Text = "Observation V30. Jane Doe, Example University, Mai 2018."
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AktuellerDatensatz As System.Windows.Forms.Label
    Friend WithEvents LabelGross As System.Windows.Forms.Label
End Class
