<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DistributeLayerForm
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TConfig = New System.Windows.Forms.TextBox()
        Me.TZokusei = New System.Windows.Forms.TextBox()
        Me.OptD2 = New GarroRia.CheckBoxEx()
        Me.OptL4 = New GarroRia.RadioButtonEx()
        Me.OptL3 = New GarroRia.RadioButtonEx()
        Me.OptL2 = New GarroRia.RadioButtonEx()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OptS2 = New GarroRia.RadioButtonEx()
        Me.OptS1 = New GarroRia.RadioButtonEx()
        Me.CheckBox2 = New GarroRia.CheckBoxEx()
        Me.Cmd_実行 = New GarroRia.ButtonEx()
        Me.Cmd_中止 = New GarroRia.ButtonEx()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TConfig)
        Me.GroupBox1.Controls.Add(Me.TZokusei)
        Me.GroupBox1.Controls.Add(Me.OptD2)
        Me.GroupBox1.Controls.Add(Me.OptL4)
        Me.GroupBox1.Controls.Add(Me.OptL3)
        Me.GroupBox1.Controls.Add(Me.OptL2)
        Me.GroupBox1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(428, 155)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "レイヤ名作成パターン"
        '
        'TConfig
        '
        Me.TConfig.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!)
        Me.TConfig.Location = New System.Drawing.Point(205, 117)
        Me.TConfig.Name = "TConfig"
        Me.TConfig.Size = New System.Drawing.Size(208, 25)
        Me.TConfig.TabIndex = 7
        '
        'TZokusei
        '
        Me.TZokusei.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!)
        Me.TZokusei.Location = New System.Drawing.Point(205, 84)
        Me.TZokusei.Name = "TZokusei"
        Me.TZokusei.Size = New System.Drawing.Size(208, 25)
        Me.TZokusei.TabIndex = 6
        '
        'OptD2
        '
        Me.OptD2.AutoSize = True
        Me.OptD2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptD2.Location = New System.Drawing.Point(26, 59)
        Me.OptD2.Name = "OptD2"
        Me.OptD2.Size = New System.Drawing.Size(195, 21)
        Me.OptD2.TabIndex = 5
        Me.OptD2.Text = "複数インスタンスを別レイヤにする"
        Me.OptD2.UseVisualStyleBackColor = True
        '
        'OptL4
        '
        Me.OptL4.AutoSize = True
        Me.OptL4.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptL4.Location = New System.Drawing.Point(10, 117)
        Me.OptL4.Name = "OptL4"
        Me.OptL4.Size = New System.Drawing.Size(174, 21)
        Me.OptL4.TabIndex = 2
        Me.OptL4.Text = "コンフィギュレーションプロパティ"
        Me.OptL4.UseVisualStyleBackColor = True
        '
        'OptL3
        '
        Me.OptL3.AutoSize = True
        Me.OptL3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptL3.Location = New System.Drawing.Point(10, 86)
        Me.OptL3.Name = "OptL3"
        Me.OptL3.Size = New System.Drawing.Size(130, 21)
        Me.OptL3.TabIndex = 1
        Me.OptL3.Text = "ユーザ定義プロパティ"
        Me.OptL3.UseVisualStyleBackColor = True
        '
        'OptL2
        '
        Me.OptL2.AutoSize = True
        Me.OptL2.Checked = True
        Me.OptL2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptL2.Location = New System.Drawing.Point(10, 32)
        Me.OptL2.Name = "OptL2"
        Me.OptL2.Size = New System.Drawing.Size(65, 21)
        Me.OptL2.TabIndex = 0
        Me.OptL2.TabStop = True
        Me.OptL2.Text = "部品名"
        Me.OptL2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.OptS2)
        Me.GroupBox3.Controls.Add(Me.OptS1)
        Me.GroupBox3.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(12, 177)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(291, 91)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "サブアセンブリの振分け"
        '
        'OptS2
        '
        Me.OptS2.AutoSize = True
        Me.OptS2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptS2.Location = New System.Drawing.Point(10, 55)
        Me.OptS2.Name = "OptS2"
        Me.OptS2.Size = New System.Drawing.Size(133, 21)
        Me.OptS2.TabIndex = 1
        Me.OptS2.Text = "部品ごとに別のレイヤ"
        Me.OptS2.UseVisualStyleBackColor = True
        '
        'OptS1
        '
        Me.OptS1.AutoSize = True
        Me.OptS1.Checked = True
        Me.OptS1.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OptS1.Location = New System.Drawing.Point(10, 28)
        Me.OptS1.Name = "OptS1"
        Me.OptS1.Size = New System.Drawing.Size(96, 21)
        Me.OptS1.TabIndex = 0
        Me.OptS1.TabStop = True
        Me.OptS1.Text = "ひとつのレイヤ"
        Me.OptS1.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CheckBox2.Location = New System.Drawing.Point(22, 280)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(281, 21)
        Me.CheckBox2.TabIndex = 13
        Me.CheckBox2.Text = "コンフィギュレーションが異なる部品を別レイヤにする"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Cmd_実行
        '
        Me.Cmd_実行.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Cmd_実行.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmd_実行.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmd_実行.Location = New System.Drawing.Point(327, 238)
        Me.Cmd_実行.Name = "Cmd_実行"
        Me.Cmd_実行.Size = New System.Drawing.Size(111, 30)
        Me.Cmd_実行.TabIndex = 14
        Me.Cmd_実行.Text = "実行"
        Me.Cmd_実行.UseVisualStyleBackColor = True
        '
        'Cmd_中止
        '
        Me.Cmd_中止.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.Cmd_中止.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmd_中止.Font = New System.Drawing.Font("Yu Gothic UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cmd_中止.Location = New System.Drawing.Point(327, 274)
        Me.Cmd_中止.Name = "Cmd_中止"
        Me.Cmd_中止.Size = New System.Drawing.Size(111, 30)
        Me.Cmd_中止.TabIndex = 15
        Me.Cmd_中止.Text = "閉じる"
        Me.Cmd_中止.UseVisualStyleBackColor = True
        '
        'DistributeLayerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(450, 315)
        Me.Controls.Add(Me.CheckBox2)
        Me.Controls.Add(Me.Cmd_実行)
        Me.Controls.Add(Me.Cmd_中止)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DistributeLayerForm"
        Me.ShowIcon = False
        Me.Text = "構成部品レイヤ振分ツール"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OptD2 As System.Windows.Forms.CheckBox
    Friend WithEvents OptL4 As System.Windows.Forms.RadioButton
    Friend WithEvents OptL3 As System.Windows.Forms.RadioButton
    Friend WithEvents OptL2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents OptS2 As System.Windows.Forms.RadioButton
    Friend WithEvents OptS1 As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Cmd_実行 As System.Windows.Forms.Button
    Friend WithEvents Cmd_中止 As System.Windows.Forms.Button
    Friend WithEvents TZokusei As System.Windows.Forms.TextBox
    Friend WithEvents TConfig As System.Windows.Forms.TextBox
End Class
