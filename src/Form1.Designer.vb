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
        Me.components = New System.ComponentModel.Container
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.btn_Exec = New System.Windows.Forms.Button
        Me.btn_save = New System.Windows.Forms.Button
        Me.txt_BackDir = New System.Windows.Forms.TextBox
        Me.lbl_txt01 = New System.Windows.Forms.Label
        Me.btn_close = New System.Windows.Forms.Button
        Me.XlsCreator1 = New ExcelCreator.XlsCreator(Me.components)
        Me.SuspendLayout()
        '
        'btn_Exec
        '
        Me.btn_Exec.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_Exec.ForeColor = System.Drawing.Color.Blue
        Me.btn_Exec.Location = New System.Drawing.Point(30, 33)
        Me.btn_Exec.Name = "btn_Exec"
        Me.btn_Exec.Size = New System.Drawing.Size(69, 52)
        Me.btn_Exec.TabIndex = 0
        Me.btn_Exec.Text = "印刷"
        Me.btn_Exec.UseVisualStyleBackColor = True
        '
        'btn_save
        '
        Me.btn_save.Location = New System.Drawing.Point(30, 128)
        Me.btn_save.Name = "btn_save"
        Me.btn_save.Size = New System.Drawing.Size(69, 24)
        Me.btn_save.TabIndex = 1
        Me.btn_save.Text = "保存先"
        Me.btn_save.UseVisualStyleBackColor = True
        '
        'txt_BackDir
        '
        Me.txt_BackDir.Location = New System.Drawing.Point(105, 131)
        Me.txt_BackDir.Name = "txt_BackDir"
        Me.txt_BackDir.Size = New System.Drawing.Size(269, 19)
        Me.txt_BackDir.TabIndex = 2
        '
        'lbl_txt01
        '
        Me.lbl_txt01.AutoSize = True
        Me.lbl_txt01.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_txt01.ForeColor = System.Drawing.Color.Blue
        Me.lbl_txt01.Location = New System.Drawing.Point(103, 168)
        Me.lbl_txt01.Name = "lbl_txt01"
        Me.lbl_txt01.Size = New System.Drawing.Size(248, 12)
        Me.lbl_txt01.TabIndex = 5
        Me.lbl_txt01.Text = "※保存先を確認して、[印刷]ボタンを押して下さい。"
        '
        'btn_close
        '
        Me.btn_close.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_close.Location = New System.Drawing.Point(276, 33)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(75, 23)
        Me.btn_close.TabIndex = 6
        Me.btn_close.Text = "close"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'XlsCreator1
        '
        Me.XlsCreator1.DoubleMode = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(404, 213)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_close)
        Me.Controls.Add(Me.lbl_txt01)
        Me.Controls.Add(Me.txt_BackDir)
        Me.Controls.Add(Me.btn_save)
        Me.Controls.Add(Me.btn_Exec)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents btn_Exec As System.Windows.Forms.Button
    Friend WithEvents btn_save As System.Windows.Forms.Button
    Friend WithEvents txt_BackDir As System.Windows.Forms.TextBox
    Friend WithEvents lbl_txt01 As System.Windows.Forms.Label
    Friend WithEvents btn_close As System.Windows.Forms.Button
    Friend WithEvents XlsCreator1 As ExcelCreator.XlsCreator

End Class
