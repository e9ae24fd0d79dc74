<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class vProgress
    Inherits baseView

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RoundGauge1 = New Global.Installer.RoundGauge()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Light", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(197, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(629, 40)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Please Wait..."
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(201, 410)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(624, 21)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Please Wait..."
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Segoe UI Semilight", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(202, 449)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(624, 54)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Please Wait..."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'RoundGauge1
        '
        Me.RoundGauge1.BackColor = System.Drawing.Color.Transparent
        Me.RoundGauge1.Location = New System.Drawing.Point(383, 105)
        Me.RoundGauge1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.RoundGauge1.Name = "RoundGauge1"
        Me.RoundGauge1.Size = New System.Drawing.Size(255, 255)
        Me.RoundGauge1.TabIndex = 2
        Me.RoundGauge1.Value = 0.0!
        Me.RoundGauge1.ValueFont = New System.Drawing.Font("Segoe UI Light", 48.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'vProgress
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.BackgroundImage = My.Resources.Resources.Install_BG1
        Me.Controls.Add(Me.RoundGauge1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Segoe UI Semilight", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "vProgress"
        Me.Size = New System.Drawing.Size(1025, 550)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents RoundGauge1 As RoundGauge
End Class
