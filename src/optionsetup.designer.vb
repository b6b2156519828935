<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class optionsetup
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
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Dir_path_txt = New System.Windows.Forms.TextBox
        Me.Dir_path_btn = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.hotVkey_lst = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Subfix_fn_lst = New System.Windows.Forms.ComboBox
        Me.Prefix_fn_txt = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(288, 125)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 30)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "确实"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(379, 125)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 30)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Dir_path_txt)
        Me.GroupBox1.Controls.Add(Me.Dir_path_btn)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(442, 52)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "计划存放图像的目录"
        '
        'Dir_path_txt
        '
        Me.Dir_path_txt.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.Dir_path_txt.Location = New System.Drawing.Point(25, 19)
        Me.Dir_path_txt.Name = "Dir_path_txt"
        Me.Dir_path_txt.ReadOnly = True
        Me.Dir_path_txt.Size = New System.Drawing.Size(326, 19)
        Me.Dir_path_txt.TabIndex = 1
        '
        'Dir_path_btn
        '
        Me.Dir_path_btn.Location = New System.Drawing.Point(361, 17)
        Me.Dir_path_btn.Name = "Dir_path_btn"
        Me.Dir_path_btn.Size = New System.Drawing.Size(75, 23)
        Me.Dir_path_btn.TabIndex = 0
        Me.Dir_path_btn.Text = "设定目录"
        Me.Dir_path_btn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.hotVkey_lst)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(254, 71)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 47)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "快捷方式"
        '
        'hotVkey_lst
        '
        Me.hotVkey_lst.FormattingEnabled = True
        Me.hotVkey_lst.Items.AddRange(New Object() {"T", "G", "O"})
        Me.hotVkey_lst.Location = New System.Drawing.Point(81, 18)
        Me.hotVkey_lst.Name = "hotVkey_lst"
        Me.hotVkey_lst.Size = New System.Drawing.Size(52, 20)
        Me.hotVkey_lst.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(27, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Ctr+"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Subfix_fn_lst)
        Me.GroupBox3.Controls.Add(Me.Prefix_fn_txt)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 71)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(236, 84)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "选择图片格式"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 12)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "图像保存格式:"
        '
        'Subfix_fn_lst
        '
        Me.Subfix_fn_lst.FormattingEnabled = True
        Me.Subfix_fn_lst.Items.AddRange(New Object() {"JPEG Image (*.jpg)", "Windows Bitmap (*.bmp)", "GIF Image (*.gif)", "PNG Image (*.png)", "TIFF Image (*.tif)"})
        Me.Subfix_fn_lst.Location = New System.Drawing.Point(98, 19)
        Me.Subfix_fn_lst.Name = "Subfix_fn_lst"
        Me.Subfix_fn_lst.Size = New System.Drawing.Size(121, 20)
        Me.Subfix_fn_lst.TabIndex = 2
        '
        'Prefix_fn_txt
        '
        Me.Prefix_fn_txt.Location = New System.Drawing.Point(98, 53)
        Me.Prefix_fn_txt.Name = "Prefix_fn_txt"
        Me.Prefix_fn_txt.Size = New System.Drawing.Size(121, 19)
        Me.Prefix_fn_txt.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "图片文件前缀: "
        '
        'optionsetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(467, 166)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "optionsetup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Option"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Dir_path_txt As System.Windows.Forms.TextBox
    Friend WithEvents Dir_path_btn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Prefix_fn_txt As System.Windows.Forms.TextBox
    Friend WithEvents hotVkey_lst As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Subfix_fn_lst As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
End Class
