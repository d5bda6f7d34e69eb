<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnSeePasswd = New System.Windows.Forms.Button()
        Me.chkMyPasswd = New System.Windows.Forms.CheckBox()
        Me.btnUpd = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dgvList = New SavePasswd.clsDataGridView()
        Me.clmNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmTitle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmPasswd1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmPasswd2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmUrl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clmEtc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnWeb = New System.Windows.Forms.Button()
        Me.tmrLoop = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'btnNew
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(409, 230)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(154, 25)
        Me.btnNew.TabIndex = 3
        Me.btnNew.Text = "追　加"
        Me.btnNew.UseVisualStyleBackColor = True
        'btnSeePasswd
        Me.btnSeePasswd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSeePasswd.Location = New System.Drawing.Point(89, 230)
        Me.btnSeePasswd.Name = "btnSeePasswd"
        Me.btnSeePasswd.Size = New System.Drawing.Size(154, 25)
        Me.btnSeePasswd.TabIndex = 1
        Me.btnSeePasswd.Text = "パスワード表示ツール"
        Me.btnSeePasswd.UseVisualStyleBackColor = True
        Me.btnSeePasswd.Visible = False
        'chkMyPasswd
        Me.chkMyPasswd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkMyPasswd.AutoSize = True
        Me.chkMyPasswd.Location = New System.Drawing.Point(739, 7)
        Me.chkMyPasswd.Name = "chkMyPasswd"
        Me.chkMyPasswd.Size = New System.Drawing.Size(144, 16)
        Me.chkMyPasswd.TabIndex = 6
        Me.chkMyPasswd.Text = "起動時パスワード有効"
        Me.chkMyPasswd.UseVisualStyleBackColor = True
        'btnUpd
        Me.btnUpd.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUpd.Location = New System.Drawing.Point(569, 230)
        Me.btnUpd.Name = "btnUpd"
        Me.btnUpd.Size = New System.Drawing.Size(154, 25)
        Me.btnUpd.TabIndex = 4
        Me.btnUpd.Text = "更　新"
        Me.btnUpd.UseVisualStyleBackColor = True
        'btnDel
        Me.btnDel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDel.Location = New System.Drawing.Point(729, 230)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(154, 25)
        Me.btnDel.TabIndex = 5
        Me.btnDel.Text = "削　除"
        Me.btnDel.UseVisualStyleBackColor = True
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(473, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "セルを選択し「CTRL-C」キーを押すと選択したデータをクリップボードにコピーします"
        'dgvList
        Me.dgvList.AllowUserToAddRows = False
        Me.dgvList.AllowUserToDeleteRows = False
        Me.dgvList.AllowUserToResizeRows = False
        Me.dgvList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.clmNo, Me.clmKey, Me.clmTitle, Me.clmId, Me.clmPasswd1, Me.clmPasswd2, Me.clmUrl, Me.clmEtc})
        Me.dgvList.Location = New System.Drawing.Point(12, 26)
        Me.dgvList.Name = "dgvList"
        Me.dgvList.ReadOnly = True
        Me.dgvList.RowHeadersVisible = False
        Me.dgvList.RowTemplate.Height = 21
        Me.dgvList.Size = New System.Drawing.Size(871, 195)
        Me.dgvList.TabIndex = 0
        'clmNo
        Me.clmNo.HeaderText = "No."
        Me.clmNo.Name = "clmNo"
        Me.clmNo.ReadOnly = True
        'clmKey
        Me.clmKey.HeaderText = "キー"
        Me.clmKey.Name = "clmKey"
        Me.clmKey.ReadOnly = True
        Me.clmKey.Visible = False
        'clmTitle
        Me.clmTitle.HeaderText = "タイトル"
        Me.clmTitle.Name = "clmTitle"
        Me.clmTitle.ReadOnly = True
        'clmId
        Me.clmId.HeaderText = "ID"
        Me.clmId.Name = "clmId"
        Me.clmId.ReadOnly = True
        'clmPasswd1
        Me.clmPasswd1.HeaderText = "パスワード１"
        Me.clmPasswd1.Name = "clmPasswd1"
        Me.clmPasswd1.ReadOnly = True
        'clmPasswd2
        Me.clmPasswd2.HeaderText = "パスワード２"
        Me.clmPasswd2.Name = "clmPasswd2"
        Me.clmPasswd2.ReadOnly = True
        'clmUrl
        Me.clmUrl.HeaderText = "URL"
        Me.clmUrl.Name = "clmUrl"
        Me.clmUrl.ReadOnly = True
        'clmEtc
        Me.clmEtc.HeaderText = "備考"
        Me.clmEtc.Name = "clmEtc"
        Me.clmEtc.ReadOnly = True
        'btnWeb
        Me.btnWeb.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWeb.Location = New System.Drawing.Point(249, 230)
        Me.btnWeb.Name = "btnWeb"
        Me.btnWeb.Size = New System.Drawing.Size(154, 25)
        Me.btnWeb.TabIndex = 2
        Me.btnWeb.Text = "Webページ表示"
        Me.btnWeb.UseVisualStyleBackColor = True
        'tmrLoop
        Me.tmrLoop.Interval = 1000
        'frmMain
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(895, 263)
        Me.Controls.Add(Me.btnWeb)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnDel)
        Me.Controls.Add(Me.btnUpd)
        Me.Controls.Add(Me.chkMyPasswd)
        Me.Controls.Add(Me.btnSeePasswd)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.dgvList)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmMain"
        Me.Text = "パスワード管理ツール"
        CType(Me.dgvList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dgvList As clsDataGridView
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSeePasswd As System.Windows.Forms.Button
    Friend WithEvents chkMyPasswd As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpd As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents clmNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmPasswd1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmPasswd2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmUrl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clmEtc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnWeb As System.Windows.Forms.Button
    Friend WithEvents tmrLoop As System.Windows.Forms.Timer
End Class
