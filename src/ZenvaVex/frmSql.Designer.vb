<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSql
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
        Me.lstTable = New System.Windows.Forms.ListBox()
        Me.lstField = New System.Windows.Forms.ListBox()
        Me.txtSQL = New System.Windows.Forms.TextBox()
        Me.cmdExecute = New System.Windows.Forms.Button()
        Me.cmdReLogon = New System.Windows.Forms.Button()
        Me.dgvResult = New System.Windows.Forms.DataGridView()
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstTable
        '
        Me.lstTable.Location = New System.Drawing.Point(12, 12)
        Me.lstTable.Name = "lstTable"
        Me.lstTable.Size = New System.Drawing.Size(200, 250)
        Me.lstTable.TabIndex = 3
        '
        'lstField
        '
        Me.lstField.Location = New System.Drawing.Point(12, 270)
        Me.lstField.Name = "lstField"
        Me.lstField.Size = New System.Drawing.Size(200, 250)
        Me.lstField.TabIndex = 4
        '
        'txtSQL
        '
        Me.txtSQL.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtSQL.Location = New System.Drawing.Point(220, 12)
        Me.txtSQL.Multiline = True
        Me.txtSQL.Name = "txtSQL"
        Me.txtSQL.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtSQL.Size = New System.Drawing.Size(530, 120)
        Me.txtSQL.TabIndex = 0
        '
        'cmdExecute
        '
        Me.cmdExecute.Location = New System.Drawing.Point(220, 140)
        Me.cmdExecute.Name = "cmdExecute"
        Me.cmdExecute.Size = New System.Drawing.Size(100, 28)
        Me.cmdExecute.TabIndex = 1
        Me.cmdExecute.Text = "実行"
        Me.cmdExecute.UseVisualStyleBackColor = True
        '
        'cmdReLogon
        '
        Me.cmdReLogon.Location = New System.Drawing.Point(650, 140)
        Me.cmdReLogon.Name = "cmdReLogon"
        Me.cmdReLogon.Size = New System.Drawing.Size(100, 28)
        Me.cmdReLogon.TabIndex = 2
        Me.cmdReLogon.Text = "再ログオン"
        Me.cmdReLogon.UseVisualStyleBackColor = True
        '
        'dgvResult
        '
        Me.dgvResult.AllowUserToAddRows = False
        Me.dgvResult.Location = New System.Drawing.Point(220, 176)
        Me.dgvResult.Name = "dgvResult"
        Me.dgvResult.ReadOnly = True
        Me.dgvResult.Size = New System.Drawing.Size(530, 344)
        Me.dgvResult.TabIndex = 5
        '
        'frmSql
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(762, 532)
        Me.Controls.Add(Me.dgvResult)
        Me.Controls.Add(Me.cmdReLogon)
        Me.Controls.Add(Me.cmdExecute)
        Me.Controls.Add(Me.txtSQL)
        Me.Controls.Add(Me.lstField)
        Me.Controls.Add(Me.lstTable)
        Me.Name = "frmSql"
        CType(Me.dgvResult, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstTable As System.Windows.Forms.ListBox
    Friend WithEvents lstField As System.Windows.Forms.ListBox
    Friend WithEvents txtSQL As System.Windows.Forms.TextBox
    Friend WithEvents cmdExecute As System.Windows.Forms.Button
    Friend WithEvents cmdReLogon As System.Windows.Forms.Button
    Friend WithEvents dgvResult As System.Windows.Forms.DataGridView
End Class
