<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReportsLogInfo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReportsLogInfo))
        Me.CmdOpen = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.CmdRef = New System.Windows.Forms.Button()
        Me.TxtPath = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdOpenMDB = New System.Windows.Forms.Button()
        Me.CmdStart = New System.Windows.Forms.Button()
        Me.lblPrevYMD = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtHHSt = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtHHEnd = New System.Windows.Forms.TextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.objProgressBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.objToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdOpen
        '
        Me.CmdOpen.Location = New System.Drawing.Point(355, 87)
        Me.CmdOpen.Name = "CmdOpen"
        Me.CmdOpen.Size = New System.Drawing.Size(44, 23)
        Me.CmdOpen.TabIndex = 131
        Me.CmdOpen.TabStop = False
        Me.CmdOpen.Text = "開く"
        Me.objToolTip.SetToolTip(Me.CmdOpen, "格納フォルダを開く")
        Me.CmdOpen.UseVisualStyleBackColor = True
        '
        'CmdClose
        '
        Me.CmdClose.BackColor = System.Drawing.Color.Silver
        Me.CmdClose.Location = New System.Drawing.Point(344, 9)
        Me.CmdClose.Name = "CmdClose"
        Me.CmdClose.Size = New System.Drawing.Size(55, 47)
        Me.CmdClose.TabIndex = 127
        Me.CmdClose.TabStop = False
        Me.CmdClose.Text = "閉じる"
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'CmdRef
        '
        Me.CmdRef.Location = New System.Drawing.Point(355, 63)
        Me.CmdRef.Name = "CmdRef"
        Me.CmdRef.Size = New System.Drawing.Size(44, 23)
        Me.CmdRef.TabIndex = 126
        Me.CmdRef.TabStop = False
        Me.CmdRef.Text = "参照"
        Me.objToolTip.SetToolTip(Me.CmdRef, "フォルダ参照ダイアログボックスを表示")
        Me.CmdRef.UseVisualStyleBackColor = True
        '
        'TxtPath
        '
        Me.TxtPath.BackColor = System.Drawing.Color.Navy
        Me.TxtPath.ForeColor = System.Drawing.Color.White
        Me.TxtPath.Location = New System.Drawing.Point(9, 63)
        Me.TxtPath.Multiline = True
        Me.TxtPath.Name = "TxtPath"
        Me.TxtPath.ReadOnly = True
        Me.TxtPath.Size = New System.Drawing.Size(340, 47)
        Me.TxtPath.TabIndex = 125
        Me.TxtPath.TabStop = False
        Me.objToolTip.SetToolTip(Me.TxtPath, "ドラッグドロップでフォルダを設定してください")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 47)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(169, 12)
        Me.Label1.TabIndex = 124
        Me.Label1.Text = "格納フォルダ(サブフォルダーも検索)"
        '
        'CmdOpenMDB
        '
        Me.CmdOpenMDB.Image = My.Resources.Resources.MSACCESS_0
        Me.CmdOpenMDB.Location = New System.Drawing.Point(283, 9)
        Me.CmdOpenMDB.Name = "CmdOpenMDB"
        Me.CmdOpenMDB.Size = New System.Drawing.Size(55, 48)
        Me.CmdOpenMDB.TabIndex = 129
        Me.CmdOpenMDB.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdOpenMDB, "Access起動。分析")
        Me.CmdOpenMDB.UseVisualStyleBackColor = True
        '
        'CmdStart
        '
        Me.CmdStart.BackColor = System.Drawing.SystemColors.Control
        Me.CmdStart.Image = My.Resources.Resources.iexplore_20
        Me.CmdStart.Location = New System.Drawing.Point(9, 9)
        Me.CmdStart.Name = "CmdStart"
        Me.CmdStart.Size = New System.Drawing.Size(55, 30)
        Me.CmdStart.TabIndex = 128
        Me.CmdStart.TabStop = False
        Me.objToolTip.SetToolTip(Me.CmdStart, "取込")
        Me.CmdStart.UseVisualStyleBackColor = False
        '
        'lblPrevYMD
        '
        Me.lblPrevYMD.BackColor = System.Drawing.Color.Green
        Me.lblPrevYMD.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblPrevYMD.ForeColor = System.Drawing.Color.White
        Me.lblPrevYMD.Location = New System.Drawing.Point(111, 113)
        Me.lblPrevYMD.Name = "lblPrevYMD"
        Me.lblPrevYMD.Size = New System.Drawing.Size(161, 23)
        Me.lblPrevYMD.TabIndex = 132
        Me.lblPrevYMD.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 118)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 133
        Me.Label2.Text = "前回処理日時"
        '
        'lblMessage
        '
        Me.lblMessage.BackColor = System.Drawing.Color.Yellow
        Me.lblMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMessage.Location = New System.Drawing.Point(84, 67)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(213, 26)
        Me.lblMessage.TabIndex = 134
        Me.lblMessage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 148)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 12)
        Me.Label3.TabIndex = 135
        Me.Label3.Text = "集計対象時間帯"
        '
        'txtHHSt
        '
        Me.txtHHSt.Location = New System.Drawing.Point(111, 145)
        Me.txtHHSt.MaxLength = 2
        Me.txtHHSt.Name = "txtHHSt"
        Me.txtHHSt.Size = New System.Drawing.Size(44, 19)
        Me.txtHHSt.TabIndex = 136
        Me.txtHHSt.TabStop = False
        Me.txtHHSt.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.objToolTip.SetToolTip(Me.txtHHSt, "開始時")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(161, 148)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(17, 12)
        Me.Label4.TabIndex = 137
        Me.Label4.Text = "～"
        '
        'txtHHEnd
        '
        Me.txtHHEnd.Location = New System.Drawing.Point(184, 145)
        Me.txtHHEnd.MaxLength = 2
        Me.txtHHEnd.Name = "txtHHEnd"
        Me.txtHHEnd.Size = New System.Drawing.Size(44, 19)
        Me.txtHHEnd.TabIndex = 138
        Me.txtHHEnd.TabStop = False
        Me.txtHHEnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.objToolTip.SetToolTip(Me.txtHHEnd, "終了時")
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.objProgressBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 189)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(403, 22)
        Me.StatusStrip1.TabIndex = 139
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'objProgressBar
        '
        Me.objProgressBar.Name = "objProgressBar"
        Me.objProgressBar.Size = New System.Drawing.Size(100, 16)
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.ForeColor = System.Drawing.Color.Green
        Me.Label5.Location = New System.Drawing.Point(109, 167)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(241, 12)
        Me.Label5.TabIndex = 140
        Me.Label5.Text = "※ 開始=99のときは、全て集計対象フラグ=1とする"
        '
        'frmReportsLogInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(403, 211)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.txtHHEnd)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtHHSt)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblPrevYMD)
        Me.Controls.Add(Me.CmdOpen)
        Me.Controls.Add(Me.CmdOpenMDB)
        Me.Controls.Add(Me.CmdStart)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdRef)
        Me.Controls.Add(Me.TxtPath)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReportsLogInfo"
        Me.Text = "レポート : コンピュータ状況"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmdOpen As System.Windows.Forms.Button
    Friend WithEvents CmdOpenMDB As System.Windows.Forms.Button
    Friend WithEvents CmdStart As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents CmdRef As System.Windows.Forms.Button
    Friend WithEvents TxtPath As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPrevYMD As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtHHSt As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtHHEnd As System.Windows.Forms.TextBox
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents objProgressBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents objToolTip As System.Windows.Forms.ToolTip

End Class
