Imports SavePasswd.clsMain
Imports SavePasswd.modLog
Imports System.Diagnostics

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInput
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInput))
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtId = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtPasswd1 = New System.Windows.Forms.TextBox
        Me.txtPasswd2 = New System.Windows.Forms.TextBox
        Me.txtUrl = New System.Windows.Forms.TextBox
        Me.txtEtc = New System.Windows.Forms.TextBox
        Me.btnSet = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtTitle
        '
        Me.txtTitle.Location = New System.Drawing.Point(92, 13)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(582, 19)
        Me.txtTitle.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "タイトル"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "ＩＤ"
        '
        'txtId
        '
        Me.txtId.Location = New System.Drawing.Point(92, 38)
        Me.txtId.Name = "txtId"
        Me.txtId.Size = New System.Drawing.Size(582, 19)
        Me.txtId.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(77, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "パスワード１"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "パスワード２"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "ＵＲＬ"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 148)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "備考"
        '
        'txtPasswd1
        '
        Me.txtPasswd1.Location = New System.Drawing.Point(92, 64)
        Me.txtPasswd1.Name = "txtPasswd1"
        Me.txtPasswd1.Size = New System.Drawing.Size(582, 19)
        Me.txtPasswd1.TabIndex = 8
        '
        'txtPasswd2
        '
        Me.txtPasswd2.Location = New System.Drawing.Point(92, 92)
        Me.txtPasswd2.Name = "txtPasswd2"
        Me.txtPasswd2.Size = New System.Drawing.Size(582, 19)
        Me.txtPasswd2.TabIndex = 9
        '
        'txtUrl
        '
        Me.txtUrl.Location = New System.Drawing.Point(92, 120)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(582, 19)
        Me.txtUrl.TabIndex = 10
        '
        'txtEtc
        '
        Me.txtEtc.Location = New System.Drawing.Point(92, 145)
        Me.txtEtc.Multiline = True
        Me.txtEtc.Name = "txtEtc"
        Me.txtEtc.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtEtc.Size = New System.Drawing.Size(582, 282)
        Me.txtEtc.TabIndex = 11
        Me.txtEtc.WordWrap = False
        '
        'btnSet
        '
        Me.btnSet.Location = New System.Drawing.Point(565, 433)
        Me.btnSet.Name = "btnSet"
        Me.btnSet.Size = New System.Drawing.Size(109, 21)
        Me.btnSet.TabIndex = 13
        Me.btnSet.Text = "登　録"
        Me.btnSet.UseVisualStyleBackColor = True
        '
        'frmInput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 463)
        Me.Controls.Add(Me.btnSet)
        Me.Controls.Add(Me.txtEtc)
        Me.Controls.Add(Me.txtUrl)
        Me.Controls.Add(Me.txtPasswd2)
        Me.Controls.Add(Me.txtPasswd1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtId)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtTitle)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "情報確認／登録"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtId As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPasswd1 As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswd2 As System.Windows.Forms.TextBox
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents txtEtc As System.Windows.Forms.TextBox
    Friend WithEvents btnSet As System.Windows.Forms.Button
End Class
