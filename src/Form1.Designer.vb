<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.butResetReg = New System.Windows.Forms.Button()
        Me.butClose = New System.Windows.Forms.Button()
        Me.butResetSQL = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'butResetReg
        '
        Me.butResetReg.Location = New System.Drawing.Point(69, 29)
        Me.butResetReg.Name = "butResetReg"
        Me.butResetReg.Size = New System.Drawing.Size(291, 23)
        Me.butResetReg.TabIndex = 0
        Me.butResetReg.Text = "Reset PELLAREL SPM RegKeys"
        Me.butResetReg.UseVisualStyleBackColor = True
        '
        'butClose
        '
        Me.butClose.Location = New System.Drawing.Point(396, 85)
        Me.butClose.Name = "butClose"
        Me.butClose.Size = New System.Drawing.Size(75, 23)
        Me.butClose.TabIndex = 1
        Me.butClose.Text = "Close"
        Me.butClose.UseVisualStyleBackColor = True
        '
        'butResetSQL
        '
        Me.butResetSQL.Location = New System.Drawing.Point(69, 58)
        Me.butResetSQL.Name = "butResetSQL"
        Me.butResetSQL.Size = New System.Drawing.Size(291, 23)
        Me.butResetSQL.TabIndex = 0
        Me.butResetSQL.Text = "Reset SQL Server Settings"
        Me.butResetSQL.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(491, 122)
        Me.Controls.Add(Me.butClose)
        Me.Controls.Add(Me.butResetSQL)
        Me.Controls.Add(Me.butResetReg)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "Reset Registry Keys"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butResetReg As System.Windows.Forms.Button
    Friend WithEvents butClose As System.Windows.Forms.Button
    Friend WithEvents butResetSQL As System.Windows.Forms.Button

End Class
