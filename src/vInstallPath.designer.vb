<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class vInstallPath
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
        Me.edPath = New System.Windows.Forms.TextBox()
        Me.SN_Button1 = New Global.Installer.SN_Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Segoe UI Semibold", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(346, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(351, 32)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "SELECT INSTALLATION FOLDER"
        '
        'edPath
        '
        Me.edPath.Location = New System.Drawing.Point(273, 251)
        Me.edPath.Name = "edPath"
        Me.edPath.ReadOnly = True
        Me.edPath.Size = New System.Drawing.Size(502, 27)
        Me.edPath.TabIndex = 1
        '
        'SN_Button1
        '
        Me.SN_Button1.ButtonText = "..."
        Me.SN_Button1.Location = New System.Drawing.Point(782, 251)
        Me.SN_Button1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.SN_Button1.Name = "SN_Button1"
        Me.SN_Button1.Size = New System.Drawing.Size(40, 27)
        Me.SN_Button1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(269, 211)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(511, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Please select the folder where you want to install Depence on your machine." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(269, 335)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(456, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Depence requires at least 3GB free diskspace (10GB recommended)"
        '
        'Panel1
        '
        Me.Panel1.BackgroundImage = My.Resources.Resources.Install_BG1
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1025, 159)
        Me.Panel1.TabIndex = 4
        '
        'vInstallPath
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SN_Button1)
        Me.Controls.Add(Me.edPath)
        Me.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "vInstallPath"
        Me.Size = New System.Drawing.Size(1025, 550)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents edPath As TextBox
    Friend WithEvents SN_Button1 As SN_Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel1 As Panel
End Class
