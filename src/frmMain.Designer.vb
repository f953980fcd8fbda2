<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rbLinux = New System.Windows.Forms.RadioButton
        Me.rbWindows = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rbRad = New System.Windows.Forms.RadioButton
        Me.rbSat = New System.Windows.Forms.RadioButton
        Me.btnUncompress = New System.Windows.Forms.Button
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.btnASCII = New System.Windows.Forms.Button
        Me.btnShapefile = New System.Windows.Forms.Button
        Me.txtActivity = New System.Windows.Forms.TextBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbLinux)
        Me.GroupBox1.Controls.Add(Me.rbWindows)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(149, 73)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Platform"
        '
        'rbLinux
        '
        Me.rbLinux.AutoSize = True
        Me.rbLinux.Location = New System.Drawing.Point(7, 43)
        Me.rbLinux.Name = "rbLinux"
        Me.rbLinux.Size = New System.Drawing.Size(72, 17)
        Me.rbLinux.TabIndex = 1
        Me.rbLinux.Text = "Linux/*nix"
        Me.rbLinux.UseVisualStyleBackColor = True
        '
        'rbWindows
        '
        Me.rbWindows.AutoSize = True
        Me.rbWindows.Checked = True
        Me.rbWindows.Location = New System.Drawing.Point(7, 20)
        Me.rbWindows.Name = "rbWindows"
        Me.rbWindows.Size = New System.Drawing.Size(69, 17)
        Me.rbWindows.TabIndex = 0
        Me.rbWindows.TabStop = True
        Me.rbWindows.Text = "Windows"
        Me.rbWindows.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbRad)
        Me.GroupBox2.Controls.Add(Me.rbSat)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 92)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(149, 73)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Data Input"
        '
        'rbRad
        '
        Me.rbRad.AutoSize = True
        Me.rbRad.Location = New System.Drawing.Point(7, 44)
        Me.rbRad.Name = "rbRad"
        Me.rbRad.Size = New System.Drawing.Size(95, 17)
        Me.rbRad.TabIndex = 1
        Me.rbRad.Text = "Level III Radar"
        Me.rbRad.UseVisualStyleBackColor = True
        '
        'rbSat
        '
        Me.rbSat.AutoSize = True
        Me.rbSat.Checked = True
        Me.rbSat.Location = New System.Drawing.Point(7, 20)
        Me.rbSat.Name = "rbSat"
        Me.rbSat.Size = New System.Drawing.Size(136, 17)
        Me.rbSat.TabIndex = 0
        Me.rbSat.TabStop = True
        Me.rbSat.Text = "Uncompressed Satellite"
        Me.rbSat.UseVisualStyleBackColor = True
        '
        'btnUncompress
        '
        Me.btnUncompress.Location = New System.Drawing.Point(6, 19)
        Me.btnUncompress.Name = "btnUncompress"
        Me.btnUncompress.Size = New System.Drawing.Size(136, 23)
        Me.btnUncompress.TabIndex = 3
        Me.btnUncompress.Text = "Uncompress"
        Me.btnUncompress.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.btnUncompress)
        Me.GroupBox3.Location = New System.Drawing.Point(16, 174)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(148, 54)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Uncompress Data"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'btnASCII
        '
        Me.btnASCII.Location = New System.Drawing.Point(171, 26)
        Me.btnASCII.Name = "btnASCII"
        Me.btnASCII.Size = New System.Drawing.Size(216, 23)
        Me.btnASCII.TabIndex = 5
        Me.btnASCII.Text = "Run ASCII Grid Converter"
        Me.btnASCII.UseVisualStyleBackColor = True
        '
        'btnShapefile
        '
        Me.btnShapefile.Location = New System.Drawing.Point(171, 55)
        Me.btnShapefile.Name = "btnShapefile"
        Me.btnShapefile.Size = New System.Drawing.Size(216, 23)
        Me.btnShapefile.TabIndex = 6
        Me.btnShapefile.Text = "Run SHP Shapefile Converter"
        Me.btnShapefile.UseVisualStyleBackColor = True
        '
        'txtActivity
        '
        Me.txtActivity.Location = New System.Drawing.Point(171, 92)
        Me.txtActivity.Multiline = True
        Me.txtActivity.Name = "txtActivity"
        Me.txtActivity.ReadOnly = True
        Me.txtActivity.Size = New System.Drawing.Size(216, 124)
        Me.txtActivity.TabIndex = 7
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 235)
        Me.Controls.Add(Me.txtActivity)
        Me.Controls.Add(Me.btnShapefile)
        Me.Controls.Add(Me.btnASCII)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmMain"
        Me.Text = "NOAAPORT GIS Toolkit"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbLinux As System.Windows.Forms.RadioButton
    Friend WithEvents rbWindows As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbRad As System.Windows.Forms.RadioButton
    Friend WithEvents rbSat As System.Windows.Forms.RadioButton
    Friend WithEvents btnUncompress As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btnASCII As System.Windows.Forms.Button
    Friend WithEvents btnShapefile As System.Windows.Forms.Button
    Friend WithEvents txtActivity As System.Windows.Forms.TextBox

End Class
