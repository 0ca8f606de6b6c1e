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
        Me.lstSE = New System.Windows.Forms.ListBox
        Me.btnChange = New System.Windows.Forms.Button
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnClearAll = New System.Windows.Forms.Button
        Me.btnOpen = New System.Windows.Forms.Button
        Me.btnSave = New System.Windows.Forms.Button
        Me.btnCopyBLGR = New System.Windows.Forms.Button
        Me.btnCopyGRBL = New System.Windows.Forms.Button
        Me.ofdOpenWave = New System.Windows.Forms.OpenFileDialog
        Me.btnBootInstaller = New System.Windows.Forms.Button
        Me.btnPlay = New System.Windows.Forms.Button
        Me.btnMakePackage = New System.Windows.Forms.Button
        Me.sfdSaveZip = New System.Windows.Forms.SaveFileDialog
        Me.fbdSaveFiles = New System.Windows.Forms.FolderBrowserDialog
        Me.ofdOpenIni = New System.Windows.Forms.OpenFileDialog
        Me.sfdSaveIni = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'lstSE
        '
        Me.lstSE.FormattingEnabled = True
        Me.lstSE.ItemHeight = 12
        Me.lstSE.Location = New System.Drawing.Point(3, 1)
        Me.lstSE.Name = "lstSE"
        Me.lstSE.Size = New System.Drawing.Size(285, 304)
        Me.lstSE.TabIndex = 0
        '
        'btnChange
        '
        Me.btnChange.Location = New System.Drawing.Point(295, 30)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(96, 21)
        Me.btnChange.TabIndex = 1
        Me.btnChange.Text = "変更(&C)..."
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'btnClear
        '
        Me.btnClear.Location = New System.Drawing.Point(295, 57)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(96, 21)
        Me.btnClear.TabIndex = 2
        Me.btnClear.Text = "ｸﾘｱ(&E)"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnClearAll
        '
        Me.btnClearAll.Location = New System.Drawing.Point(295, 84)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(96, 21)
        Me.btnClearAll.TabIndex = 3
        Me.btnClearAll.Text = "全てｸﾘｱ(&L)"
        Me.btnClearAll.UseVisualStyleBackColor = True
        '
        'btnOpen
        '
        Me.btnOpen.Location = New System.Drawing.Point(295, 190)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(96, 21)
        Me.btnOpen.TabIndex = 4
        Me.btnOpen.Text = "開く(&O)..."
        Me.btnOpen.UseVisualStyleBackColor = True
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(294, 217)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(96, 21)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "保存(&S)..."
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCopyBLGR
        '
        Me.btnCopyBLGR.Location = New System.Drawing.Point(294, 111)
        Me.btnCopyBLGR.Name = "btnCopyBLGR"
        Me.btnCopyBLGR.Size = New System.Drawing.Size(96, 21)
        Me.btnCopyBLGR.TabIndex = 6
        Me.btnCopyBLGR.Text = "BL→GRｺﾋﾟｰ(&B)"
        Me.btnCopyBLGR.UseVisualStyleBackColor = True
        '
        'btnCopyGRBL
        '
        Me.btnCopyGRBL.Location = New System.Drawing.Point(294, 138)
        Me.btnCopyGRBL.Name = "btnCopyGRBL"
        Me.btnCopyGRBL.Size = New System.Drawing.Size(96, 21)
        Me.btnCopyGRBL.TabIndex = 7
        Me.btnCopyGRBL.Text = "GR→BLｺﾋﾟｰ(&G)"
        Me.btnCopyGRBL.UseVisualStyleBackColor = True
        '
        'btnBootInstaller
        '
        Me.btnBootInstaller.Location = New System.Drawing.Point(294, 271)
        Me.btnBootInstaller.Name = "btnBootInstaller"
        Me.btnBootInstaller.Size = New System.Drawing.Size(96, 21)
        Me.btnBootInstaller.TabIndex = 8
        Me.btnBootInstaller.Text = "ｲﾝｽﾄｰﾗ起動(&I)"
        Me.btnBootInstaller.UseVisualStyleBackColor = True
        '
        'btnPlay
        '
        Me.btnPlay.Location = New System.Drawing.Point(294, 3)
        Me.btnPlay.Name = "btnPlay"
        Me.btnPlay.Size = New System.Drawing.Size(96, 21)
        Me.btnPlay.TabIndex = 9
        Me.btnPlay.Text = "再生(&P)"
        Me.btnPlay.UseVisualStyleBackColor = True
        '
        'btnMakePackage
        '
        Me.btnMakePackage.Location = New System.Drawing.Point(294, 244)
        Me.btnMakePackage.Name = "btnMakePackage"
        Me.btnMakePackage.Size = New System.Drawing.Size(96, 21)
        Me.btnMakePackage.TabIndex = 10
        Me.btnMakePackage.Text = "作成(&M)..."
        Me.btnMakePackage.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(398, 305)
        Me.Controls.Add(Me.btnMakePackage)
        Me.Controls.Add(Me.btnPlay)
        Me.Controls.Add(Me.btnBootInstaller)
        Me.Controls.Add(Me.btnCopyGRBL)
        Me.Controls.Add(Me.btnCopyBLGR)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnOpen)
        Me.Controls.Add(Me.btnClearAll)
        Me.Controls.Add(Me.btnClear)
        Me.Controls.Add(Me.btnChange)
        Me.Controls.Add(Me.lstSE)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Crossfire SE Selector"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstSE As System.Windows.Forms.ListBox
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnOpen As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCopyBLGR As System.Windows.Forms.Button
    Friend WithEvents btnCopyGRBL As System.Windows.Forms.Button
    Friend WithEvents ofdOpenWave As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btnBootInstaller As System.Windows.Forms.Button
    Friend WithEvents btnPlay As System.Windows.Forms.Button
    Friend WithEvents btnMakePackage As System.Windows.Forms.Button
    Friend WithEvents sfdSaveZip As System.Windows.Forms.SaveFileDialog
    Friend WithEvents fbdSaveFiles As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofdOpenIni As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sfdSaveIni As System.Windows.Forms.SaveFileDialog

End Class
