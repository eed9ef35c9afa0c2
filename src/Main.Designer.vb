<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.lblCellName = New System.Windows.Forms.Label()
        Me.txtCellName = New System.Windows.Forms.TextBox()
        Me.btnExecute = New System.Windows.Forms.Button()
        Me.CMS1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmiRenkeiEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmiRefresh = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblMirror = New System.Windows.Forms.Label()
        Me.btnExpand = New System.Windows.Forms.Button()
        Me.panelOption = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkAllScale = New System.Windows.Forms.CheckBox()
        Me.txtScaleZ = New System.Windows.Forms.TextBox()
        Me.txtScaleY = New System.Windows.Forms.TextBox()
        Me.txtScaleX = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboMirror = New System.Windows.Forms.ComboBox()
        Me.CMS1.SuspendLayout()
        Me.panelOption.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCellName
        '
        Me.lblCellName.AutoSize = True
        Me.lblCellName.Location = New System.Drawing.Point(16, 9)
        Me.lblCellName.Name = "lblCellName"
        Me.lblCellName.Size = New System.Drawing.Size(27, 12)
        Me.lblCellName.TabIndex = 0
        Me.lblCellName.Text = "Cell:"
        '
        'txtCellName
        '
        Me.txtCellName.Location = New System.Drawing.Point(45, 6)
        Me.txtCellName.Name = "txtCellName"
        Me.txtCellName.Size = New System.Drawing.Size(95, 19)
        Me.txtCellName.TabIndex = 1
        '
        'btnExecute
        '
        Me.btnExecute.Location = New System.Drawing.Point(144, 4)
        Me.btnExecute.Name = "btnExecute"
        Me.btnExecute.Size = New System.Drawing.Size(60, 22)
        Me.btnExecute.TabIndex = 2
        Me.btnExecute.Text = "配置"
        Me.btnExecute.UseVisualStyleBackColor = True
        '
        'CMS1
        '
        Me.CMS1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmiRenkeiEnd, Me.ToolStripMenuItem1, Me.cmiRefresh})
        Me.CMS1.Name = "CMS1"
        Me.CMS1.Size = New System.Drawing.Size(154, 54)
        '
        'cmiRenkeiEnd
        '
        Me.cmiRenkeiEnd.CheckOnClick = True
        Me.cmiRenkeiEnd.Name = "cmiRenkeiEnd"
        Me.cmiRenkeiEnd.Size = New System.Drawing.Size(153, 22)
        Me.cmiRenkeiEnd.Text = "連携終了する"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(150, 6)
        '
        'cmiRefresh
        '
        Me.cmiRefresh.Name = "cmiRefresh"
        Me.cmiRefresh.ShortcutKeys = System.Windows.Forms.Keys.F5
        Me.cmiRefresh.Size = New System.Drawing.Size(153, 22)
        Me.cmiRefresh.Text = "リフレッシュ(&R)"
        '
        'lblMirror
        '
        Me.lblMirror.AutoSize = True
        Me.lblMirror.Location = New System.Drawing.Point(12, 30)
        Me.lblMirror.Name = "lblMirror"
        Me.lblMirror.Size = New System.Drawing.Size(31, 12)
        Me.lblMirror.TabIndex = 3
        Me.lblMirror.Text = "鏡映:"
        '
        'btnExpand
        '
        Me.btnExpand.FlatAppearance.BorderSize = 0
        Me.btnExpand.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Control
        Me.btnExpand.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExpand.Location = New System.Drawing.Point(185, 38)
        Me.btnExpand.Name = "btnExpand"
        Me.btnExpand.Size = New System.Drawing.Size(18, 18)
        Me.btnExpand.TabIndex = 13
        Me.btnExpand.Text = "▼"
        Me.btnExpand.UseVisualStyleBackColor = True
        '
        'panelOption
        '
        Me.panelOption.Controls.Add(Me.GroupBox1)
        Me.panelOption.Controls.Add(Me.chkAllScale)
        Me.panelOption.Controls.Add(Me.txtScaleZ)
        Me.panelOption.Controls.Add(Me.txtScaleY)
        Me.panelOption.Controls.Add(Me.txtScaleX)
        Me.panelOption.Controls.Add(Me.Label3)
        Me.panelOption.Controls.Add(Me.Label2)
        Me.panelOption.Controls.Add(Me.Label1)
        Me.panelOption.Location = New System.Drawing.Point(0, 48)
        Me.panelOption.Name = "panelOption"
        Me.panelOption.Size = New System.Drawing.Size(180, 72)
        Me.panelOption.TabIndex = 15
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(22, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(150, 3)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        '
        'chkAllScale
        '
        Me.chkAllScale.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAllScale.AutoSize = True
        Me.chkAllScale.Image = CType(resources.GetObject("chkAllScale.Image"), System.Drawing.Image)
        Me.chkAllScale.Location = New System.Drawing.Point(148, 47)
        Me.chkAllScale.Name = "chkAllScale"
        Me.chkAllScale.Size = New System.Drawing.Size(22, 22)
        Me.chkAllScale.TabIndex = 21
        Me.chkAllScale.UseVisualStyleBackColor = True
        '
        'txtScaleZ
        '
        Me.txtScaleZ.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScaleZ.Location = New System.Drawing.Point(45, 50)
        Me.txtScaleZ.MaxLength = 50
        Me.txtScaleZ.Name = "txtScaleZ"
        Me.txtScaleZ.Size = New System.Drawing.Size(95, 19)
        Me.txtScaleZ.TabIndex = 20
        '
        'txtScaleY
        '
        Me.txtScaleY.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScaleY.Location = New System.Drawing.Point(45, 30)
        Me.txtScaleY.MaxLength = 50
        Me.txtScaleY.Name = "txtScaleY"
        Me.txtScaleY.Size = New System.Drawing.Size(95, 19)
        Me.txtScaleY.TabIndex = 19
        '
        'txtScaleX
        '
        Me.txtScaleX.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtScaleX.Location = New System.Drawing.Point(45, 10)
        Me.txtScaleX.MaxLength = 50
        Me.txtScaleX.Name = "txtScaleX"
        Me.txtScaleX.Size = New System.Drawing.Size(95, 19)
        Me.txtScaleX.TabIndex = 18
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(5, 53)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 12)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Z尺度:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 33)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 12)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Y尺度:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(5, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 12)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "X尺度:"
        '
        'cboMirror
        '
        Me.cboMirror.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboMirror.FormattingEnabled = True
        Me.cboMirror.Location = New System.Drawing.Point(45, 26)
        Me.cboMirror.Name = "cboMirror"
        Me.cboMirror.Size = New System.Drawing.Size(95, 20)
        Me.cboMirror.TabIndex = 4
        '
        'Main
        '
        Me.AcceptButton = Me.btnExecute
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(209, 120)
        Me.ContextMenuStrip = Me.CMS1
        Me.Controls.Add(Me.btnExpand)
        Me.Controls.Add(Me.cboMirror)
        Me.Controls.Add(Me.panelOption)
        Me.Controls.Add(Me.lblMirror)
        Me.Controls.Add(Me.btnExecute)
        Me.Controls.Add(Me.txtCellName)
        Me.Controls.Add(Me.lblCellName)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "MainLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = My.MySettings.Default.MainLocation
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Main"
        Me.Text = "セル回転トリム"
        Me.TopMost = True
        Me.CMS1.ResumeLayout(False)
        Me.panelOption.ResumeLayout(False)
        Me.panelOption.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCellName As System.Windows.Forms.Label
    Friend WithEvents txtCellName As System.Windows.Forms.TextBox
    Friend WithEvents btnExecute As System.Windows.Forms.Button
    Friend WithEvents CMS1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmiRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblMirror As System.Windows.Forms.Label
    Friend WithEvents cmiRenkeiEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnExpand As System.Windows.Forms.Button
    Friend WithEvents panelOption As System.Windows.Forms.Panel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkAllScale As System.Windows.Forms.CheckBox
    Friend WithEvents txtScaleZ As System.Windows.Forms.TextBox
    Friend WithEvents txtScaleY As System.Windows.Forms.TextBox
    Friend WithEvents txtScaleX As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboMirror As System.Windows.Forms.ComboBox

End Class
