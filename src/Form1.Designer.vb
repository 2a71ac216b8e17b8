<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form 覆寫 Dispose 以清除元件清單。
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

    '為 Windows Form 設計工具的必要項
    Private components As System.ComponentModel.IContainer

    '注意: 以下為 Windows Form 設計工具所需的程序
    '可以使用 Windows Form 設計工具進行修改。
    '請不要使用程式碼編輯器進行修改。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.lblArgu = New System.Windows.Forms.Label()
        Me.lblWorkingDir = New System.Windows.Forms.Label()
        Me.lblHotKey = New System.Windows.Forms.Label()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.txtTarget = New System.Windows.Forms.TextBox()
        Me.txtArgu = New System.Windows.Forms.TextBox()
        Me.txtWorkingDir = New System.Windows.Forms.TextBox()
        Me.txtHotKey = New System.Windows.Forms.TextBox()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(102, 51)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 59)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Pin From Taskbar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(76, 134)
        Me.lblTarget.Margin = New System.Windows.Forms.Padding(3)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(41, 13)
        Me.lblTarget.TabIndex = 5
        Me.lblTarget.Text = "Target:"
        Me.lblTarget.Visible = False
        '
        'lblArgu
        '
        Me.lblArgu.AutoSize = True
        Me.lblArgu.Location = New System.Drawing.Point(76, 200)
        Me.lblArgu.Margin = New System.Windows.Forms.Padding(3)
        Me.lblArgu.Name = "lblArgu"
        Me.lblArgu.Size = New System.Drawing.Size(55, 13)
        Me.lblArgu.TabIndex = 6
        Me.lblArgu.Text = "Argument:"
        Me.lblArgu.Visible = False
        '
        'lblWorkingDir
        '
        Me.lblWorkingDir.AutoSize = True
        Me.lblWorkingDir.Location = New System.Drawing.Point(76, 228)
        Me.lblWorkingDir.Margin = New System.Windows.Forms.Padding(3)
        Me.lblWorkingDir.Name = "lblWorkingDir"
        Me.lblWorkingDir.Size = New System.Drawing.Size(64, 13)
        Me.lblWorkingDir.TabIndex = 7
        Me.lblWorkingDir.Text = "Working dir:"
        Me.lblWorkingDir.Visible = False
        '
        'lblHotKey
        '
        Me.lblHotKey.AutoSize = True
        Me.lblHotKey.Location = New System.Drawing.Point(10, 12)
        Me.lblHotKey.Margin = New System.Windows.Forms.Padding(3)
        Me.lblHotKey.Name = "lblHotKey"
        Me.lblHotKey.Size = New System.Drawing.Size(47, 13)
        Me.lblHotKey.TabIndex = 8
        Me.lblHotKey.Text = "Hot key:"
        '
        'lblDesc
        '
        Me.lblDesc.AutoSize = True
        Me.lblDesc.Location = New System.Drawing.Point(76, 172)
        Me.lblDesc.Margin = New System.Windows.Forms.Padding(3)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(63, 13)
        Me.lblDesc.TabIndex = 9
        Me.lblDesc.Text = "Description:"
        Me.lblDesc.Visible = False
        '
        'txtTarget
        '
        Me.txtTarget.Location = New System.Drawing.Point(172, 169)
        Me.txtTarget.Name = "txtTarget"
        Me.txtTarget.Size = New System.Drawing.Size(100, 20)
        Me.txtTarget.TabIndex = 10
        Me.txtTarget.Visible = False
        '
        'txtArgu
        '
        Me.txtArgu.Location = New System.Drawing.Point(172, 195)
        Me.txtArgu.Name = "txtArgu"
        Me.txtArgu.Size = New System.Drawing.Size(100, 20)
        Me.txtArgu.TabIndex = 11
        Me.txtArgu.Visible = False
        '
        'txtWorkingDir
        '
        Me.txtWorkingDir.Location = New System.Drawing.Point(172, 221)
        Me.txtWorkingDir.Name = "txtWorkingDir"
        Me.txtWorkingDir.Size = New System.Drawing.Size(100, 20)
        Me.txtWorkingDir.TabIndex = 12
        Me.txtWorkingDir.Visible = False
        '
        'txtHotKey
        '
        Me.txtHotKey.Location = New System.Drawing.Point(79, 9)
        Me.txtHotKey.Name = "txtHotKey"
        Me.txtHotKey.Size = New System.Drawing.Size(100, 20)
        Me.txtHotKey.TabIndex = 13
        '
        'txtDesc
        '
        Me.txtDesc.Location = New System.Drawing.Point(172, 134)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(100, 20)
        Me.txtDesc.TabIndex = 14
        Me.txtDesc.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 51)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(84, 59)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Unpin From Taskbar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.YellowGreen
        Me.ClientSize = New System.Drawing.Size(186, 109)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txtDesc)
        Me.Controls.Add(Me.txtHotKey)
        Me.Controls.Add(Me.txtWorkingDir)
        Me.Controls.Add(Me.txtArgu)
        Me.Controls.Add(Me.txtTarget)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.lblHotKey)
        Me.Controls.Add(Me.lblWorkingDir)
        Me.Controls.Add(Me.lblArgu)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(202, 149)
        Me.MinimumSize = New System.Drawing.Size(202, 149)
        Me.Name = "Form1"
        Me.Text = "Taskbar"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents lblArgu As System.Windows.Forms.Label
    Friend WithEvents lblWorkingDir As System.Windows.Forms.Label
    Friend WithEvents lblHotKey As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtTarget As System.Windows.Forms.TextBox
    Friend WithEvents txtArgu As System.Windows.Forms.TextBox
    Friend WithEvents txtWorkingDir As System.Windows.Forms.TextBox
    Friend WithEvents txtHotKey As System.Windows.Forms.TextBox
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button

End Class
