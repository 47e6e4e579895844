<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Main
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Main))
        Me.Btn_Run = New System.Windows.Forms.Button
        Me.lbl_ShopName = New System.Windows.Forms.Label
        Me.lbl_Version = New System.Windows.Forms.Label
        Me.lbl_Update = New System.Windows.Forms.Label
        Me.btn_End = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.btn_ClientSet = New System.Windows.Forms.Button
        Me.cmb_ShopSelect = New System.Windows.Forms.ComboBox
        Me.dgv_ListUpClient = New System.Windows.Forms.DataGridView
        Me.col_OkFlg = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.col_ShopCD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_ShopName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_ShopID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_ClientID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_ClientCD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.col_ClientName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.txt_ClientCD = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lbl_ClientCnt = New System.Windows.Forms.Label
        Me.lbl_MaxCnt = New System.Windows.Forms.Label
        Me.lbl_CntUp = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Btn_Advice = New System.Windows.Forms.Button
        CType(Me.dgv_ListUpClient, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Btn_Run
        '
        Me.Btn_Run.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Run.Location = New System.Drawing.Point(466, 510)
        Me.Btn_Run.Name = "Btn_Run"
        Me.Btn_Run.Size = New System.Drawing.Size(100, 40)
        Me.Btn_Run.TabIndex = 0
        Me.Btn_Run.Text = "更　新"
        Me.Btn_Run.UseVisualStyleBackColor = True
        '
        'lbl_ShopName
        '
        Me.lbl_ShopName.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_ShopName.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_ShopName.Location = New System.Drawing.Point(12, 9)
        Me.lbl_ShopName.Name = "lbl_ShopName"
        Me.lbl_ShopName.Size = New System.Drawing.Size(350, 25)
        Me.lbl_ShopName.TabIndex = 1
        Me.lbl_ShopName.Text = "店舗名"
        '
        'lbl_Version
        '
        Me.lbl_Version.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Version.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Version.Location = New System.Drawing.Point(368, 9)
        Me.lbl_Version.Name = "lbl_Version"
        Me.lbl_Version.Size = New System.Drawing.Size(140, 25)
        Me.lbl_Version.TabIndex = 2
        Me.lbl_Version.Text = "Ver"
        '
        'lbl_Update
        '
        Me.lbl_Update.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl_Update.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_Update.Location = New System.Drawing.Point(514, 9)
        Me.lbl_Update.Name = "lbl_Update"
        Me.lbl_Update.Size = New System.Drawing.Size(158, 25)
        Me.lbl_Update.TabIndex = 3
        Me.lbl_Update.Text = "Update"
        '
        'btn_End
        '
        Me.btn_End.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_End.Location = New System.Drawing.Point(572, 510)
        Me.btn_End.Name = "btn_End"
        Me.btn_End.Size = New System.Drawing.Size(100, 40)
        Me.btn_End.TabIndex = 4
        Me.btn_End.Text = "終　了"
        Me.btn_End.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(466, 482)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 25)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "F9"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(572, 482)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 25)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "F12"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_ClientSet
        '
        Me.btn_ClientSet.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn_ClientSet.Location = New System.Drawing.Point(168, 83)
        Me.btn_ClientSet.Name = "btn_ClientSet"
        Me.btn_ClientSet.Size = New System.Drawing.Size(150, 36)
        Me.btn_ClientSet.TabIndex = 2
        Me.btn_ClientSet.Text = "顧客追加"
        Me.btn_ClientSet.UseVisualStyleBackColor = True
        '
        'cmb_ShopSelect
        '
        Me.cmb_ShopSelect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_ShopSelect.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmb_ShopSelect.FormattingEnabled = True
        Me.cmb_ShopSelect.Location = New System.Drawing.Point(177, 410)
        Me.cmb_ShopSelect.Name = "cmb_ShopSelect"
        Me.cmb_ShopSelect.Size = New System.Drawing.Size(320, 32)
        Me.cmb_ShopSelect.TabIndex = 9
        '
        'dgv_ListUpClient
        '
        Me.dgv_ListUpClient.AllowUserToAddRows = False
        Me.dgv_ListUpClient.AllowUserToDeleteRows = False
        Me.dgv_ListUpClient.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("メイリオ", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_ListUpClient.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_ListUpClient.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_ListUpClient.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.col_OkFlg, Me.col_ShopCD, Me.col_ShopName, Me.col_ShopID, Me.col_ClientID, Me.col_ClientCD, Me.col_ClientName})
        DataGridViewCellStyle3 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_ListUpClient.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_ListUpClient.Location = New System.Drawing.Point(12, 125)
        Me.dgv_ListUpClient.Name = "dgv_ListUpClient"
        Me.dgv_ListUpClient.RowHeadersVisible = False
        Me.dgv_ListUpClient.RowTemplate.Height = 21
        Me.dgv_ListUpClient.Size = New System.Drawing.Size(660, 260)
        Me.dgv_ListUpClient.TabIndex = 10
        '
        'col_OkFlg
        '
        Me.col_OkFlg.Frozen = True
        Me.col_OkFlg.HeaderText = "対象"
        Me.col_OkFlg.Name = "col_OkFlg"
        Me.col_OkFlg.Width = 40
        '
        'col_ShopCD
        '
        DataGridViewCellStyle2 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.col_ShopCD.DefaultCellStyle = DataGridViewCellStyle2
        Me.col_ShopCD.Frozen = True
        Me.col_ShopCD.HeaderText = "店舗コード"
        Me.col_ShopCD.Name = "col_ShopCD"
        Me.col_ShopCD.ReadOnly = True
        Me.col_ShopCD.Width = 90
        '
        'col_ShopName
        '
        DataGridViewCellStyle4 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.col_ShopName.DefaultCellStyle = DataGridViewCellStyle4
        Me.col_ShopName.Frozen = True
        Me.col_ShopName.HeaderText = "店舗名"
        Me.col_ShopName.Name = "col_ShopName"
        Me.col_ShopName.ReadOnly = True
        Me.col_ShopName.Width = 165
        '
        'col_ShopID
        '
        Me.col_ShopID.Frozen = True
        Me.col_ShopID.HeaderText = "店舗ID"
        Me.col_ShopID.Name = "col_ShopID"
        Me.col_ShopID.ReadOnly = True
        Me.col_ShopID.Visible = False
        '
        'col_ClientID
        '
        Me.col_ClientID.Frozen = True
        Me.col_ClientID.HeaderText = "顧客ID"
        Me.col_ClientID.Name = "col_ClientID"
        Me.col_ClientID.ReadOnly = True
        Me.col_ClientID.Visible = False
        '
        'col_ClientCD
        '
        DataGridViewCellStyle5 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.col_ClientCD.DefaultCellStyle = DataGridViewCellStyle5
        Me.col_ClientCD.Frozen = True
        Me.col_ClientCD.HeaderText = "顧客コード"
        Me.col_ClientCD.Name = "col_ClientCD"
        Me.col_ClientCD.ReadOnly = True
        Me.col_ClientCD.Width = 90
        '
        'col_ClientName
        '
        DataGridViewCellStyle6 = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.col_ClientName.DefaultCellStyle = DataGridViewCellStyle6
        Me.col_ClientName.Frozen = True
        Me.col_ClientName.HeaderText = "顧客名"
        Me.col_ClientName.Name = "col_ClientName"
        Me.col_ClientName.ReadOnly = True
        Me.col_ClientName.Width = 235
        '
        'txt_ClientCD
        '
        Me.txt_ClientCD.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt_ClientCD.Location = New System.Drawing.Point(12, 83)
        Me.txt_ClientCD.MaxLength = 6
        Me.txt_ClientCD.Multiline = True
        Me.txt_ClientCD.Name = "txt_ClientCD"
        Me.txt_ClientCD.Size = New System.Drawing.Size(150, 36)
        Me.txt_ClientCD.TabIndex = 1
        Me.txt_ClientCD.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(90, 24)
        Me.Label3.TabIndex = 12
        Me.Label3.Text = "顧客コード"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(65, 413)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 29)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "移動先店舗"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_ClientCnt
        '
        Me.lbl_ClientCnt.Font = New System.Drawing.Font("メイリオ", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_ClientCnt.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_ClientCnt.Location = New System.Drawing.Point(344, 96)
        Me.lbl_ClientCnt.Name = "lbl_ClientCnt"
        Me.lbl_ClientCnt.Size = New System.Drawing.Size(120, 23)
        Me.lbl_ClientCnt.TabIndex = 14
        Me.lbl_ClientCnt.Text = "件数"
        Me.lbl_ClientCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_MaxCnt
        '
        Me.lbl_MaxCnt.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_MaxCnt.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_MaxCnt.Location = New System.Drawing.Point(122, 514)
        Me.lbl_MaxCnt.Name = "lbl_MaxCnt"
        Me.lbl_MaxCnt.Size = New System.Drawing.Size(60, 30)
        Me.lbl_MaxCnt.TabIndex = 15
        Me.lbl_MaxCnt.Text = "0"
        Me.lbl_MaxCnt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_CntUp
        '
        Me.lbl_CntUp.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl_CntUp.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_CntUp.Location = New System.Drawing.Point(30, 514)
        Me.lbl_CntUp.Name = "lbl_CntUp"
        Me.lbl_CntUp.Size = New System.Drawing.Size(60, 30)
        Me.lbl_CntUp.TabIndex = 16
        Me.lbl_CntUp.Text = "0"
        Me.lbl_CntUp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("メイリオ", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label7.Location = New System.Drawing.Point(92, 514)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(30, 30)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "/"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Btn_Advice
        '
        Me.Btn_Advice.Font = New System.Drawing.Font("メイリオ", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Btn_Advice.ForeColor = System.Drawing.Color.Red
        Me.Btn_Advice.Location = New System.Drawing.Point(190, 510)
        Me.Btn_Advice.Name = "Btn_Advice"
        Me.Btn_Advice.Size = New System.Drawing.Size(270, 40)
        Me.Btn_Advice.TabIndex = 19
        Me.Btn_Advice.Text = "はじめて利用する方は押してください。"
        Me.Btn_Advice.UseVisualStyleBackColor = True
        '
        'frm_Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 562)
        Me.Controls.Add(Me.Btn_Advice)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lbl_CntUp)
        Me.Controls.Add(Me.lbl_MaxCnt)
        Me.Controls.Add(Me.lbl_ClientCnt)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt_ClientCD)
        Me.Controls.Add(Me.dgv_ListUpClient)
        Me.Controls.Add(Me.cmb_ShopSelect)
        Me.Controls.Add(Me.btn_ClientSet)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_End)
        Me.Controls.Add(Me.lbl_Update)
        Me.Controls.Add(Me.lbl_Version)
        Me.Controls.Add(Me.lbl_ShopName)
        Me.Controls.Add(Me.Btn_Run)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "frm_Main"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "店舗移動ツール"
        CType(Me.dgv_ListUpClient, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Run As System.Windows.Forms.Button
    Friend WithEvents lbl_ShopName As System.Windows.Forms.Label
    Friend WithEvents lbl_Version As System.Windows.Forms.Label
    Friend WithEvents lbl_Update As System.Windows.Forms.Label
    Friend WithEvents btn_End As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_ClientSet As System.Windows.Forms.Button
    Friend WithEvents cmb_ShopSelect As System.Windows.Forms.ComboBox
    Friend WithEvents dgv_ListUpClient As System.Windows.Forms.DataGridView
    Friend WithEvents txt_ClientCD As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents col_OkFlg As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents col_ShopCD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_ShopName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_ShopID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_ClientID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_ClientCD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents col_ClientName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lbl_ClientCnt As System.Windows.Forms.Label
    Friend WithEvents lbl_MaxCnt As System.Windows.Forms.Label
    Friend WithEvents lbl_CntUp As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Btn_Advice As System.Windows.Forms.Button

End Class
