<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fmMain))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CB5 = New System.Windows.Forms.ComboBox()
        Me.CB4 = New System.Windows.Forms.ComboBox()
        Me.CB3 = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TX3 = New System.Windows.Forms.TextBox()
        Me.TX2 = New System.Windows.Forms.TextBox()
        Me.TX1 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CB2 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.CB_Line3 = New System.Windows.Forms.ComboBox()
        Me.CB_Pen3 = New System.Windows.Forms.ComboBox()
        Me.CB_Color3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CB_Line2 = New System.Windows.Forms.ComboBox()
        Me.CB_Pen2 = New System.Windows.Forms.ComboBox()
        Me.CB_Color2 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CB_Line1 = New System.Windows.Forms.ComboBox()
        Me.CB_Pen1 = New System.Windows.Forms.ComboBox()
        Me.CB_Color1 = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CB1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Controls.Add(Me.CB5)
        Me.GroupBox1.Controls.Add(Me.CB4)
        Me.GroupBox1.Controls.Add(Me.CB3)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.TX3)
        Me.GroupBox1.Controls.Add(Me.TX2)
        Me.GroupBox1.Controls.Add(Me.TX1)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.CB2)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.CB1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Location = New System.Drawing.Point(22, 21)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox1.Size = New System.Drawing.Size(1204, 793)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(73, 623)
        Me.Label16.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(65, 21)
        Me.Label16.TabIndex = 19
        Me.Label16.Text = "ピッチ："
        '
        'CB5
        '
        Me.CB5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB5.FormattingEnabled = True
        Me.CB5.Location = New System.Drawing.Point(167, 618)
        Me.CB5.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB5.Name = "CB5"
        Me.CB5.Size = New System.Drawing.Size(118, 29)
        Me.CB5.TabIndex = 18
        '
        'CB4
        '
        Me.CB4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB4.FormattingEnabled = True
        Me.CB4.Location = New System.Drawing.Point(389, 726)
        Me.CB4.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB4.Name = "CB4"
        Me.CB4.Size = New System.Drawing.Size(152, 29)
        Me.CB4.TabIndex = 17
        '
        'CB3
        '
        Me.CB3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB3.FormattingEnabled = True
        Me.CB3.Items.AddRange(New Object() {"カレント", "設定"})
        Me.CB3.Location = New System.Drawing.Point(167, 726)
        Me.CB3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB3.Name = "CB3"
        Me.CB3.Size = New System.Drawing.Size(178, 29)
        Me.CB3.TabIndex = 16
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(26, 732)
        Me.Label15.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(111, 21)
        Me.Label15.TabIndex = 15
        Me.Label15.Text = "配置レイヤ："
        '
        'TX3
        '
        Me.TX3.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TX3.Location = New System.Drawing.Point(424, 620)
        Me.TX3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.TX3.Name = "TX3"
        Me.TX3.Size = New System.Drawing.Size(118, 28)
        Me.TX3.TabIndex = 14
        '
        'TX2
        '
        Me.TX2.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TX2.Location = New System.Drawing.Point(424, 569)
        Me.TX2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.TX2.Name = "TX2"
        Me.TX2.Size = New System.Drawing.Size(118, 28)
        Me.TX2.TabIndex = 13
        '
        'TX1
        '
        Me.TX1.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.TX1.Location = New System.Drawing.Point(167, 674)
        Me.TX1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.TX1.Name = "TX1"
        Me.TX1.Size = New System.Drawing.Size(118, 28)
        Me.TX1.TabIndex = 12
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(306, 623)
        Me.Label14.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(94, 21)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "内径 D1："
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(26, 679)
        Me.Label13.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(115, 21)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "はみ出し長："
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(317, 574)
        Me.Label12.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 21)
        Me.Label12.TabIndex = 9
        Me.Label12.Text = "谷径 D："
        '
        'CB2
        '
        Me.CB2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB2.FormattingEnabled = True
        Me.CB2.Location = New System.Drawing.Point(167, 567)
        Me.CB2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB2.Name = "CB2"
        Me.CB2.Size = New System.Drawing.Size(118, 29)
        Me.CB2.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(26, 574)
        Me.Label11.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(110, 21)
        Me.Label11.TabIndex = 7
        Me.Label11.Text = "ねじの呼び："
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.CB_Line3)
        Me.GroupBox4.Controls.Add(Me.CB_Pen3)
        Me.GroupBox4.Controls.Add(Me.CB_Color3)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Location = New System.Drawing.Point(587, 436)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox4.Size = New System.Drawing.Size(596, 166)
        Me.GroupBox4.TabIndex = 5
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "中心線"
        '
        'CB_Line3
        '
        Me.CB_Line3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Line3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Line3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Line3.FormattingEnabled = True
        Me.CB_Line3.Location = New System.Drawing.Point(117, 93)
        Me.CB_Line3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Line3.Name = "CB_Line3"
        Me.CB_Line3.Size = New System.Drawing.Size(438, 29)
        Me.CB_Line3.TabIndex = 5
        '
        'CB_Pen3
        '
        Me.CB_Pen3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Pen3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Pen3.FormattingEnabled = True
        Me.CB_Pen3.Items.AddRange(New Object() {"ペン1", "ペン2", "ペン3", "ペン4", "ペン5", "ペン6", "ペン7", "ペン8"})
        Me.CB_Pen3.Location = New System.Drawing.Point(380, 38)
        Me.CB_Pen3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Pen3.Name = "CB_Pen3"
        Me.CB_Pen3.Size = New System.Drawing.Size(176, 29)
        Me.CB_Pen3.TabIndex = 4
        '
        'CB_Color3
        '
        Me.CB_Color3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Color3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Color3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Color3.FormattingEnabled = True
        Me.CB_Color3.Location = New System.Drawing.Point(117, 37)
        Me.CB_Color3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Color3.Name = "CB_Color3"
        Me.CB_Color3.Size = New System.Drawing.Size(176, 29)
        Me.CB_Color3.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(48, 100)
        Me.Label8.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 21)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "線種："
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(314, 47)
        Me.Label9.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(54, 21)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "ペン："
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(28, 47)
        Me.Label10.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 21)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "表示色："
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CB_Line2)
        Me.GroupBox3.Controls.Add(Me.CB_Pen2)
        Me.GroupBox3.Controls.Add(Me.CB_Color2)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Location = New System.Drawing.Point(587, 231)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox3.Size = New System.Drawing.Size(596, 166)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "内円"
        '
        'CB_Line2
        '
        Me.CB_Line2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Line2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Line2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Line2.FormattingEnabled = True
        Me.CB_Line2.Location = New System.Drawing.Point(117, 93)
        Me.CB_Line2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Line2.Name = "CB_Line2"
        Me.CB_Line2.Size = New System.Drawing.Size(438, 29)
        Me.CB_Line2.TabIndex = 5
        '
        'CB_Pen2
        '
        Me.CB_Pen2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Pen2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Pen2.FormattingEnabled = True
        Me.CB_Pen2.Items.AddRange(New Object() {"ペン1", "ペン2", "ペン3", "ペン4", "ペン5", "ペン6", "ペン7", "ペン8"})
        Me.CB_Pen2.Location = New System.Drawing.Point(380, 38)
        Me.CB_Pen2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Pen2.Name = "CB_Pen2"
        Me.CB_Pen2.Size = New System.Drawing.Size(176, 29)
        Me.CB_Pen2.TabIndex = 4
        '
        'CB_Color2
        '
        Me.CB_Color2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Color2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Color2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Color2.FormattingEnabled = True
        Me.CB_Color2.Location = New System.Drawing.Point(117, 37)
        Me.CB_Color2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Color2.Name = "CB_Color2"
        Me.CB_Color2.Size = New System.Drawing.Size(176, 29)
        Me.CB_Color2.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 100)
        Me.Label5.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 21)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "線種："
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(314, 47)
        Me.Label6.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(54, 21)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "ペン："
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(28, 47)
        Me.Label7.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 21)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "表示色："
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CB_Line1)
        Me.GroupBox2.Controls.Add(Me.CB_Pen1)
        Me.GroupBox2.Controls.Add(Me.CB_Color1)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(587, 26)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.GroupBox2.Size = New System.Drawing.Size(596, 166)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "外円"
        '
        'CB_Line1
        '
        Me.CB_Line1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Line1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Line1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Line1.FormattingEnabled = True
        Me.CB_Line1.Location = New System.Drawing.Point(117, 93)
        Me.CB_Line1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Line1.Name = "CB_Line1"
        Me.CB_Line1.Size = New System.Drawing.Size(438, 29)
        Me.CB_Line1.TabIndex = 5
        '
        'CB_Pen1
        '
        Me.CB_Pen1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Pen1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Pen1.FormattingEnabled = True
        Me.CB_Pen1.Items.AddRange(New Object() {"ペン1", "ペン2", "ペン3", "ペン4", "ペン5", "ペン6", "ペン7", "ペン8"})
        Me.CB_Pen1.Location = New System.Drawing.Point(380, 38)
        Me.CB_Pen1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Pen1.Name = "CB_Pen1"
        Me.CB_Pen1.Size = New System.Drawing.Size(176, 29)
        Me.CB_Pen1.TabIndex = 4
        '
        'CB_Color1
        '
        Me.CB_Color1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CB_Color1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB_Color1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB_Color1.FormattingEnabled = True
        Me.CB_Color1.Location = New System.Drawing.Point(117, 37)
        Me.CB_Color1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB_Color1.Name = "CB_Color1"
        Me.CB_Color1.Size = New System.Drawing.Size(176, 29)
        Me.CB_Color1.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(48, 100)
        Me.Label4.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(63, 21)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "線種："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(314, 47)
        Me.Label3.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(54, 21)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "ペン："
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(28, 47)
        Me.Label2.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(84, 21)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "表示色："
        '
        'CB1
        '
        Me.CB1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CB1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CB1.FormattingEnabled = True
        Me.CB1.Items.AddRange(New Object() {"ブロック化しない", "ブロック化する", "詳細図ブロック化する"})
        Me.CB1.Location = New System.Drawing.Point(205, 455)
        Me.CB1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.CB1.Name = "CB1"
        Me.CB1.Size = New System.Drawing.Size(261, 29)
        Me.CB1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(92, 467)
        Me.Label1.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 21)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "ブロック化："
        '
        'PictureBox1
        '
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(40, 32)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(484, 412)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(453, 838)
        Me.btn_ok.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(138, 40)
        Me.btn_ok.TabIndex = 1
        Me.btn_ok.Text = "配置"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'btn_close
        '
        Me.btn_close.Location = New System.Drawing.Point(662, 838)
        Me.btn_close.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(138, 40)
        Me.btn_close.TabIndex = 2
        Me.btn_close.Text = "終了"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'fmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 21.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1250, 900)
        Me.Controls.Add(Me.btn_close)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(6, 5, 6, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ネジ穴作図"
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents CB1 As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents CB_Color1 As ComboBox
    Friend WithEvents CB_Line1 As ComboBox
    Friend WithEvents CB_Pen1 As ComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents CB_Line2 As ComboBox
    Friend WithEvents CB_Color2 As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents CB_Line3 As ComboBox
    Friend WithEvents CB_Pen3 As ComboBox
    Friend WithEvents CB_Color3 As ComboBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents CB_Pen2 As ComboBox
    Friend WithEvents CB2 As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents TX3 As TextBox
    Friend WithEvents TX2 As TextBox
    Friend WithEvents TX1 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents CB4 As ComboBox
    Friend WithEvents CB3 As ComboBox
    Friend WithEvents btn_ok As Button
    Friend WithEvents btn_close As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents CB5 As ComboBox
End Class
