Partial Class frmGastinfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents btngiBeenden As System.Windows.Forms.Button
    Friend WithEvents lblGastinfo As System.Windows.Forms.Label
    Friend WithEvents lblGastname As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.btngiBeenden = New System.Windows.Forms.Button
        Me.lblGastinfo = New System.Windows.Forms.Label
        Me.lblGastname = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btngiBeenden
        '
        Me.btngiBeenden.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btngiBeenden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btngiBeenden.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btngiBeenden.ForeColor = System.Drawing.Color.DarkBlue
        Me.btngiBeenden.Location = New System.Drawing.Point(240, 197)
        Me.btngiBeenden.Name = "btngiBeenden"
        Me.btngiBeenden.Size = New System.Drawing.Size(100, 25)
        Me.btngiBeenden.TabIndex = 13
        Me.btngiBeenden.Text = "Beenden"
        '
        'lblGastinfo
        '
        Me.lblGastinfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblGastinfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGastinfo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGastinfo.Location = New System.Drawing.Point(16, 16)
        Me.lblGastinfo.Name = "lblGastinfo"
        Me.lblGastinfo.Size = New System.Drawing.Size(324, 164)
        Me.lblGastinfo.TabIndex = 14
        '
        'lblGastname
        '
        Me.lblGastname.BackColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.lblGastname.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblGastname.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGastname.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblGastname.Location = New System.Drawing.Point(16, 195)
        Me.lblGastname.Name = "lblGastname"
        Me.lblGastname.Size = New System.Drawing.Size(212, 28)
        Me.lblGastname.TabIndex = 15
        Me.lblGastname.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmGastinfo
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.BackColor = System.Drawing.Color.CornflowerBlue
        Me.ClientSize = New System.Drawing.Size(356, 234)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblGastname)
        Me.Controls.Add(Me.lblGastinfo)
        Me.Controls.Add(Me.btngiBeenden)
        Me.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmGastinfo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub

End Class
