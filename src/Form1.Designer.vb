<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PictureBoxHS = New System.Windows.Forms.PictureBox()
        Me.ButtonMake = New System.Windows.Forms.Button()
        Me.ButtonRewind = New System.Windows.Forms.Button()
        Me.ButtonRun = New System.Windows.Forms.Button()
        Me.ButtonPause = New System.Windows.Forms.Button()
        Me.TextBoxSpeed = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonExport = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonReading = New System.Windows.Forms.Button()
        CType(Me.PictureBoxHS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBoxHS
        '
        Me.PictureBoxHS.Location = New System.Drawing.Point(0, 0)
        Me.PictureBoxHS.Name = "PictureBoxHS"
        Me.PictureBoxHS.Size = New System.Drawing.Size(541, 1440)
        Me.PictureBoxHS.TabIndex = 0
        Me.PictureBoxHS.TabStop = False
        '
        'ButtonMake
        '
        Me.ButtonMake.Location = New System.Drawing.Point(10, 568)
        Me.ButtonMake.Name = "ButtonMake"
        Me.ButtonMake.Size = New System.Drawing.Size(134, 29)
        Me.ButtonMake.TabIndex = 1
        Me.ButtonMake.Text = "Make"
        Me.ButtonMake.UseVisualStyleBackColor = True
        '
        'ButtonRewind
        '
        Me.ButtonRewind.Location = New System.Drawing.Point(149, 568)
        Me.ButtonRewind.Name = "ButtonRewind"
        Me.ButtonRewind.Size = New System.Drawing.Size(134, 29)
        Me.ButtonRewind.TabIndex = 2
        Me.ButtonRewind.Text = "Rewind"
        Me.ButtonRewind.UseVisualStyleBackColor = True
        '
        'ButtonRun
        '
        Me.ButtonRun.Location = New System.Drawing.Point(288, 568)
        Me.ButtonRun.Name = "ButtonRun"
        Me.ButtonRun.Size = New System.Drawing.Size(134, 29)
        Me.ButtonRun.TabIndex = 3
        Me.ButtonRun.Text = "Run"
        Me.ButtonRun.UseVisualStyleBackColor = True
        '
        'ButtonPause
        '
        Me.ButtonPause.Location = New System.Drawing.Point(427, 568)
        Me.ButtonPause.Name = "ButtonPause"
        Me.ButtonPause.Size = New System.Drawing.Size(134, 29)
        Me.ButtonPause.TabIndex = 4
        Me.ButtonPause.Text = "Pause"
        Me.ButtonPause.UseVisualStyleBackColor = True
        '
        'TextBoxSpeed
        '
        Me.TextBoxSpeed.Location = New System.Drawing.Point(149, 603)
        Me.TextBoxSpeed.Name = "TextBoxSpeed"
        Me.TextBoxSpeed.Size = New System.Drawing.Size(134, 19)
        Me.TextBoxSpeed.TabIndex = 5
        Me.TextBoxSpeed.Text = "1.0"
        Me.TextBoxSpeed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 606)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(36, 12)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Speed"
        '
        'ButtonExport
        '
        Me.ButtonExport.Location = New System.Drawing.Point(427, 599)
        Me.ButtonExport.Name = "ButtonExport"
        Me.ButtonExport.Size = New System.Drawing.Size(134, 29)
        Me.ButtonExport.TabIndex = 7
        Me.ButtonExport.Text = "Export"
        Me.ButtonExport.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.PictureBoxHS)
        Me.Panel1.Location = New System.Drawing.Point(12, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(559, 550)
        Me.Panel1.TabIndex = 8
        '
        'ButtonReading
        '
        Me.ButtonReading.Location = New System.Drawing.Point(289, 599)
        Me.ButtonReading.Name = "ButtonReading"
        Me.ButtonReading.Size = New System.Drawing.Size(134, 29)
        Me.ButtonReading.TabIndex = 6
        Me.ButtonReading.Text = "Reading"
        Me.ButtonReading.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(583, 639)
        Me.Controls.Add(Me.ButtonReading)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ButtonExport)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxSpeed)
        Me.Controls.Add(Me.ButtonPause)
        Me.Controls.Add(Me.ButtonRun)
        Me.Controls.Add(Me.ButtonRewind)
        Me.Controls.Add(Me.ButtonMake)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "BrariNix"
        CType(Me.PictureBoxHS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBoxHS As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonMake As System.Windows.Forms.Button
    Friend WithEvents ButtonRewind As System.Windows.Forms.Button
    Friend WithEvents ButtonRun As System.Windows.Forms.Button
    Friend WithEvents ButtonPause As System.Windows.Forms.Button
    Friend WithEvents TextBoxSpeed As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonExport As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonReading As System.Windows.Forms.Button
End Class
