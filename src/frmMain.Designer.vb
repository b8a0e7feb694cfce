<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.btnServerPrint = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbSType = New System.Windows.Forms.ComboBox()
        Me.txtSPrinterDriver = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSParam = New System.Windows.Forms.TextBox()
        Me.txtSData = New System.Windows.Forms.TextBox()
        Me.txtSLayoutFile = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbCCommandType = New System.Windows.Forms.ComboBox()
        Me.tmrOutputResult = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmbCType = New System.Windows.Forms.ComboBox()
        Me.btnCliantPrint = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtCParam = New System.Windows.Forms.TextBox()
        Me.txtCData = New System.Windows.Forms.TextBox()
        Me.txtCLayoutFile = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtResponse = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnServerPrint
        '
        Me.btnServerPrint.Location = New System.Drawing.Point(205, 193)
        Me.btnServerPrint.Name = "btnServerPrint"
        Me.btnServerPrint.Size = New System.Drawing.Size(118, 26)
        Me.btnServerPrint.TabIndex = 12
        Me.btnServerPrint.Text = "サーバ発行"
        Me.btnServerPrint.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbSType)
        Me.GroupBox1.Controls.Add(Me.btnServerPrint)
        Me.GroupBox1.Controls.Add(Me.txtSPrinterDriver)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtSParam)
        Me.GroupBox1.Controls.Add(Me.txtSData)
        Me.GroupBox1.Controls.Add(Me.txtSLayoutFile)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(354, 237)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "サーバ発行リクエスト"
        '
        'cmbSType
        '
        Me.cmbSType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSType.FormattingEnabled = True
        Me.cmbSType.Items.AddRange(New Object() {"0 - CSVデータ", "1 - CSVファイル"})
        Me.cmbSType.Location = New System.Drawing.Point(120, 54)
        Me.cmbSType.Name = "cmbSType"
        Me.cmbSType.Size = New System.Drawing.Size(203, 20)
        Me.cmbSType.TabIndex = 19
        '
        'txtSPrinterDriver
        '
        Me.txtSPrinterDriver.Location = New System.Drawing.Point(120, 157)
        Me.txtSPrinterDriver.Name = "txtSPrinterDriver"
        Me.txtSPrinterDriver.Size = New System.Drawing.Size(203, 19)
        Me.txtSPrinterDriver.TabIndex = 14
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 160)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 12)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "プリンタドライバ"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 126)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(73, 12)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "発行パラメータ"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 12)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "プリントデータ"
        '
        'txtSParam
        '
        Me.txtSParam.Location = New System.Drawing.Point(120, 123)
        Me.txtSParam.Name = "txtSParam"
        Me.txtSParam.Size = New System.Drawing.Size(203, 19)
        Me.txtSParam.TabIndex = 10
        '
        'txtSData
        '
        Me.txtSData.Location = New System.Drawing.Point(120, 91)
        Me.txtSData.Name = "txtSData"
        Me.txtSData.Size = New System.Drawing.Size(203, 19)
        Me.txtSData.TabIndex = 9
        '
        'txtSLayoutFile
        '
        Me.txtSLayoutFile.Location = New System.Drawing.Point(120, 25)
        Me.txtSLayoutFile.Name = "txtSLayoutFile"
        Me.txtSLayoutFile.Size = New System.Drawing.Size(203, 19)
        Me.txtSLayoutFile.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "データ形式"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(83, 12)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "レイアウトファイル"
        '
        'cmbCCommandType
        '
        Me.cmbCCommandType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCCommandType.FormattingEnabled = True
        Me.cmbCCommandType.Items.AddRange(New Object() {"C0 - 電文返送（バイナリ）", "C1 - 電文返送（base64）"})
        Me.cmbCCommandType.Location = New System.Drawing.Point(120, 156)
        Me.cmbCCommandType.Name = "cmbCCommandType"
        Me.cmbCCommandType.Size = New System.Drawing.Size(203, 20)
        Me.cmbCCommandType.TabIndex = 20
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.cmbCType)
        Me.GroupBox2.Controls.Add(Me.cmbCCommandType)
        Me.GroupBox2.Controls.Add(Me.btnCliantPrint)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtCParam)
        Me.GroupBox2.Controls.Add(Me.txtCData)
        Me.GroupBox2.Controls.Add(Me.txtCLayoutFile)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Location = New System.Drawing.Point(405, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(354, 237)
        Me.GroupBox2.TabIndex = 20
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "クライアント発行リクエスト"
        '
        'cmbCType
        '
        Me.cmbCType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCType.FormattingEnabled = True
        Me.cmbCType.Items.AddRange(New Object() {"0 - CSVデータ", "1 - CSVファイル"})
        Me.cmbCType.Location = New System.Drawing.Point(120, 54)
        Me.cmbCType.Name = "cmbCType"
        Me.cmbCType.Size = New System.Drawing.Size(203, 20)
        Me.cmbCType.TabIndex = 19
        '
        'btnCliantPrint
        '
        Me.btnCliantPrint.Location = New System.Drawing.Point(205, 193)
        Me.btnCliantPrint.Name = "btnCliantPrint"
        Me.btnCliantPrint.Size = New System.Drawing.Size(118, 26)
        Me.btnCliantPrint.TabIndex = 12
        Me.btnCliantPrint.Text = "クライアント発行"
        Me.btnCliantPrint.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 160)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(53, 12)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "返送形式"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 126)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 12)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "発行パラメータ"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 12)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "プリントデータ"
        '
        'txtCParam
        '
        Me.txtCParam.Location = New System.Drawing.Point(120, 123)
        Me.txtCParam.Name = "txtCParam"
        Me.txtCParam.Size = New System.Drawing.Size(203, 19)
        Me.txtCParam.TabIndex = 10
        '
        'txtCData
        '
        Me.txtCData.Location = New System.Drawing.Point(120, 91)
        Me.txtCData.Name = "txtCData"
        Me.txtCData.Size = New System.Drawing.Size(203, 19)
        Me.txtCData.TabIndex = 9
        '
        'txtCLayoutFile
        '
        Me.txtCLayoutFile.Location = New System.Drawing.Point(120, 25)
        Me.txtCLayoutFile.Name = "txtCLayoutFile"
        Me.txtCLayoutFile.Size = New System.Drawing.Size(203, 19)
        Me.txtCLayoutFile.TabIndex = 7
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 57)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(57, 12)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "データ形式"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 12)
        Me.Label10.TabIndex = 5
        Me.Label10.Text = "レイアウトファイル"
        '
        'txtResponse
        '
        Me.txtResponse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtResponse.Location = New System.Drawing.Point(12, 276)
        Me.txtResponse.Multiline = True
        Me.txtResponse.Name = "txtResponse"
        Me.txtResponse.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtResponse.Size = New System.Drawing.Size(760, 124)
        Me.txtResponse.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(10, 261)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(53, 12)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "返送内容"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 412)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtResponse)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MinimumSize = New System.Drawing.Size(800, 450)
        Me.Name = "frmMain"
        Me.Text = "MLV5 Enterprise ソケット通信サンプル"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnServerPrint As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtSPrinterDriver As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtSParam As System.Windows.Forms.TextBox
    Friend WithEvents txtSData As System.Windows.Forms.TextBox
    Friend WithEvents txtSLayoutFile As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbSType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCCommandType As System.Windows.Forms.ComboBox
    Private WithEvents tmrOutputResult As System.Windows.Forms.Timer
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbCType As System.Windows.Forms.ComboBox
    Friend WithEvents btnCliantPrint As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtCParam As System.Windows.Forms.TextBox
    Friend WithEvents txtCData As System.Windows.Forms.TextBox
    Friend WithEvents txtCLayoutFile As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtResponse As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

End Class
