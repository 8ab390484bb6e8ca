<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.WebBrowser1 = New System.Windows.Forms.WebBrowser()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ListView7 = New System.Windows.Forms.ListView()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.TextBox9 = New System.Windows.Forms.TextBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ListView3 = New System.Windows.Forms.ListView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBox8 = New System.Windows.Forms.TextBox()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.ListView4 = New System.Windows.Forms.ListView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox7 = New System.Windows.Forms.TextBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.ComboBox3 = New System.Windows.Forms.ComboBox()
        Me.ComboBox6 = New System.Windows.Forms.ComboBox()
        Me.ComboBox7 = New System.Windows.Forms.ComboBox()
        Me.ComboBox4 = New System.Windows.Forms.ComboBox()
        Me.ComboBox8 = New System.Windows.Forms.ComboBox()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button24 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ListView5 = New System.Windows.Forms.ListView()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TextBox10 = New System.Windows.Forms.TextBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.ListView6 = New System.Windows.Forms.ListView()
        Me.ColumnHeader69 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader70 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader71 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader88 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader89 = New System.Windows.Forms.ColumnHeader()
        Me.StatusStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4, Me.TabPage5, Me.TabPage6})
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox3, Me.CheckBox2, Me.CheckBox1, Me.CheckBox4, Me.CheckBox6, Me.CheckBox7, Me.CheckBox8, Me.CheckBox9, Me.CheckBox10, Me.CheckBox5, Me.Label1, Me.ComboBox2, Me.Button4, Me.Button3, Me.Label18, Me.WebBrowser1})
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "设置"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label5, Me.TextBox1, Me.Label6, Me.TextBox2, Me.Button1, Me.Button2, Me.Label8, Me.Label10, Me.ListView1, Me.ListView7, Me.ListView2, Me.TextBox9, Me.Button6, Me.Button10, Me.Button20, Me.Button21, Me.Button9, Me.Button15})
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "抢拍列表"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label19, Me.TextBox5, Me.Button11, Me.Label21, Me.TextBox6, Me.Button12, Me.Button22, Me.Button17, Me.Button23, Me.Label7, Me.ListView3})
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "拍卖搜索"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.TextBox8, Me.Button14, Me.Button13, Me.ListView4})
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "一口价搜索"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label3, Me.TextBox7, Me.ComboBox1, Me.ComboBox3, Me.ComboBox6, Me.ComboBox7, Me.ComboBox4, Me.ComboBox8, Me.Button18, Me.Button5, Me.Button19, Me.Button7, Me.Button24, Me.Label16, Me.Label17, Me.ListView5})
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Text = "历史价格"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'TabPage6
        '
        Me.TabPage6.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label14, Me.TextBox3, Me.Label15, Me.TextBox10, Me.Button8, Me.Button16, Me.ListView6})
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Text = "出价设置"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(12, 12)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox3.Text = "最后几秒自动出价"
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(12, 38)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox2.Text = "提前出价(剩余55秒内)"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(12, 64)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox1.Text = "扫描时计算最高出价"
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(12, 90)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox4.Text = "未设出价时按原价10%自动出价"
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(12, 116)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox6.Text = "按历史成交价计算二手价"
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(12, 142)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox7.Text = "计算未使用商品"
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(12, 168)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox8.Text = "计算使用过商品"
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(12, 194)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox9.Text = "计算维修过商品"
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(12, 220)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox10.Text = "只按设置的最高出价"
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(12, 246)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(260, 22)
        Me.CheckBox5.Text = "保留"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 282)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 20)
        Me.Label1.Text = "每秒最多出价："
        '
        'ComboBox2
        '
        Me.ComboBox2.Location = New System.Drawing.Point(124, 279)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(80, 20)
        Me.ComboBox2.DropDownStyle = ComboBoxStyle.DropDownList
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 314)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(110, 28)
        Me.Button4.Text = "保存设置"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(130, 314)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 28)
        Me.Button3.Text = "使用帮助"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(12, 352)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(420, 40)
        Me.Label18.Text = ""
        '
        'WebBrowser1
        '
        Me.WebBrowser1.Location = New System.Drawing.Point(440, 12)
        Me.WebBrowser1.Name = "WebBrowser1"
        Me.WebBrowser1.Size = New System.Drawing.Size(520, 500)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.Text = "拍卖ID："
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(70, 7)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 21)
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(180, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 20)
        Me.Label6.Text = "最高出价："
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(252, 7)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(80, 21)
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(340, 5)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 25)
        Me.Button1.Text = "计算出价"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(436, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 25)
        Me.Button2.Text = "添加抢拍"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(540, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 20)
        Me.Label8.Text = "暂无抢拍"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(670, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 20)
        Me.Label10.Text = ""
        '
        'ListView1
        '
        Me.ListView1.Location = New System.Drawing.Point(8, 36)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(760, 180)
        Me.ListView1.View = System.Windows.Forms.View.Details
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Columns.Add("拍卖ID", 70)
        Me.ListView1.Columns.Add("商品名称", 100)
        Me.ListView1.Columns.Add("最高出价", 70)
        Me.ListView1.Columns.Add("当前价格", 70)
        Me.ListView1.Columns.Add("资格", 70)
        Me.ListView1.Columns.Add("状态", 100)
        Me.ListView1.Columns.Add("结束时间", 70)
        Me.ListView1.Columns.Add("剩余秒数", 70)
        Me.ListView1.Columns.Add("出价人", 70)
        Me.ListView1.Columns.Add("原价", 70)
        Me.ListView1.Columns.Add("市场价", 70)
        Me.ListView1.Columns.Add("商品ID", 70)
        Me.ListView1.Columns.Add("日志", 100)
        Me.ListView1.Columns.Add("出价次数", 70)
        '
        'ListView7
        '
        Me.ListView7.Location = New System.Drawing.Point(8, 222)
        Me.ListView7.Name = "ListView7"
        Me.ListView7.Size = New System.Drawing.Size(760, 120)
        Me.ListView7.View = System.Windows.Forms.View.Details
        Me.ListView7.FullRowSelect = True
        Me.ListView7.HideSelection = False
        Me.ListView7.Columns.Add("拍卖ID", 70)
        Me.ListView7.Columns.Add("商品名称", 100)
        Me.ListView7.Columns.Add("最高出价", 70)
        Me.ListView7.Columns.Add("当前价格", 70)
        Me.ListView7.Columns.Add("资格", 70)
        Me.ListView7.Columns.Add("状态", 100)
        Me.ListView7.Columns.Add("结束时间", 70)
        Me.ListView7.Columns.Add("剩余秒数", 70)
        Me.ListView7.Columns.Add("出价人", 70)
        Me.ListView7.Columns.Add("原价", 70)
        Me.ListView7.Columns.Add("市场价", 70)
        Me.ListView7.Columns.Add("商品ID", 70)
        Me.ListView7.Columns.Add("日志", 100)
        Me.ListView7.Columns.Add("出价次数", 70)
        '
        'ListView2
        '
        Me.ListView2.Location = New System.Drawing.Point(8, 348)
        Me.ListView2.Name = "ListView2"
        Me.ListView2.Size = New System.Drawing.Size(760, 150)
        Me.ListView2.View = System.Windows.Forms.View.Details
        Me.ListView2.FullRowSelect = True
        Me.ListView2.HideSelection = False
        Me.ListView2.Columns.Add("拍卖ID", 70)
        Me.ListView2.Columns.Add("商品名称", 100)
        Me.ListView2.Columns.Add("最高出价", 70)
        Me.ListView2.Columns.Add("当前价格", 70)
        Me.ListView2.Columns.Add("资格", 70)
        Me.ListView2.Columns.Add("状态", 100)
        Me.ListView2.Columns.Add("结束时间", 70)
        Me.ListView2.Columns.Add("剩余秒数", 70)
        Me.ListView2.Columns.Add("出价人", 70)
        Me.ListView2.Columns.Add("原价", 70)
        Me.ListView2.Columns.Add("市场价", 70)
        Me.ListView2.Columns.Add("商品ID", 70)
        Me.ListView2.Columns.Add("日志", 100)
        Me.ListView2.Columns.Add("出价次数", 70)
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(776, 36)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(190, 300)
        Me.TextBox9.Multiline = True
        Me.TextBox9.ScrollBars = ScrollBars.Vertical
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(776, 342)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(190, 24)
        Me.Button6.Text = "打开抢拍页"
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(776, 368)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(190, 24)
        Me.Button10.Text = "抢拍历史价"
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(776, 394)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(190, 24)
        Me.Button20.Text = "打开观察页"
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(776, 420)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(190, 24)
        Me.Button21.Text = "观察历史价"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(776, 446)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(190, 24)
        Me.Button9.Text = "打开失败页"
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(776, 472)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(190, 24)
        Me.Button15.Text = "失败历史价"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(8, 10)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(60, 20)
        Me.Label19.Text = "关键词："
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(70, 7)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(160, 21)
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(238, 5)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(90, 25)
        Me.Button11.Text = "搜索拍卖"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(340, 10)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 20)
        Me.Label21.Text = "最高出价："
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(412, 7)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(80, 21)
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(500, 5)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(90, 25)
        Me.Button12.Text = "添加抢拍"
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(596, 5)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(110, 25)
        Me.Button22.Text = "添加并保存出价"
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(712, 5)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(80, 25)
        Me.Button17.Text = "打开页面"
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(798, 5)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(80, 25)
        Me.Button23.Text = "历史价格"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(884, 10)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(90, 20)
        Me.Label7.Text = ""
        '
        'ListView3
        '
        Me.ListView3.Location = New System.Drawing.Point(8, 36)
        Me.ListView3.Name = "ListView3"
        Me.ListView3.Size = New System.Drawing.Size(960, 470)
        Me.ListView3.View = System.Windows.Forms.View.Details
        Me.ListView3.FullRowSelect = True
        Me.ListView3.HideSelection = False
        Me.ListView3.Columns.Add("拍卖ID", 70)
        Me.ListView3.Columns.Add("商品名称", 100)
        Me.ListView3.Columns.Add("原价", 70)
        Me.ListView3.Columns.Add("市场价", 70)
        Me.ListView3.Columns.Add("资格", 70)
        Me.ListView3.Columns.Add("剩余秒数", 100)
        Me.ListView3.Columns.Add("结束时间", 70)
        Me.ListView3.Columns.Add("商品ID", 70)
        Me.ColumnHeader69.Text = "历史最低价"
        Me.ListView3.Columns.Add(Me.ColumnHeader69)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.Text = "关键词："
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(70, 7)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(160, 21)
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(238, 5)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(90, 25)
        Me.Button14.Text = "搜索一口价"
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(334, 5)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(90, 25)
        Me.Button13.Text = "打开页面"
        '
        'ListView4
        '
        Me.ListView4.Location = New System.Drawing.Point(8, 36)
        Me.ListView4.Name = "ListView4"
        Me.ListView4.Size = New System.Drawing.Size(960, 470)
        Me.ListView4.View = System.Windows.Forms.View.Details
        Me.ListView4.FullRowSelect = True
        Me.ListView4.HideSelection = False
        Me.ListView4.Columns.Add("拍卖ID", 70)
        Me.ListView4.Columns.Add("商品名称", 100)
        Me.ListView4.Columns.Add("原价", 70)
        Me.ListView4.Columns.Add("市场价", 70)
        Me.ListView4.Columns.Add("状态", 70)
        Me.ListView4.Columns.Add("一口价", 100)
        Me.ListView4.Columns.Add("折扣", 70)
        Me.ColumnHeader70.Text = "商品ID"
        Me.ListView4.Columns.Add(Me.ColumnHeader70)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 10)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 20)
        Me.Label3.Text = "ID/名称："
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(70, 7)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(120, 21)
        '
        'ComboBox1
        '
        Me.ComboBox1.Location = New System.Drawing.Point(196, 7)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox1.Items.AddRange(New Object() {"全部", "未使用", "使用过", "维修过"})
        '
        'ComboBox3
        '
        Me.ComboBox3.Location = New System.Drawing.Point(288, 7)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox3.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox3.Items.AddRange(New Object() {"原价", "0-100", "100-300", "300-500", "500-1000", "1000-3000", "3000-100000", "无原价"})
        '
        'ComboBox6
        '
        Me.ComboBox6.Location = New System.Drawing.Point(380, 7)
        Me.ComboBox6.Name = "ComboBox6"
        Me.ComboBox6.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox6.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox6.Items.AddRange(New Object() {"成交价", "0-50", "50-100", "100-300", "300-500", "500-1000", "1000-100000"})
        '
        'ComboBox7
        '
        Me.ComboBox7.Location = New System.Drawing.Point(472, 7)
        Me.ComboBox7.Name = "ComboBox7"
        Me.ComboBox7.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox7.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox7.Items.AddRange(New Object() {"折扣", "0-0.3", "0.3-0.5", "0.5-0.7", "0.7-0.9", "0.9-1", "全部折扣"})
        '
        'ComboBox4
        '
        Me.ComboBox4.Location = New System.Drawing.Point(564, 7)
        Me.ComboBox4.Name = "ComboBox4"
        Me.ComboBox4.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox4.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox4.Items.AddRange(New Object() {"最近100", "最近500", "最近1000", "最近3000"})
        '
        'ComboBox8
        '
        Me.ComboBox8.Location = New System.Drawing.Point(656, 7)
        Me.ComboBox8.Name = "ComboBox8"
        Me.ComboBox8.Size = New System.Drawing.Size(88, 20)
        Me.ComboBox8.DropDownStyle = ComboBoxStyle.DropDownList
        Me.ComboBox8.Items.AddRange(New Object() {"默认排序", "按价格", "按结束时间", "按记录时间"})
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(8, 34)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(90, 25)
        Me.Button18.Text = "拍卖历史"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(104, 34)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(90, 25)
        Me.Button5.Text = "一口价历史"
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(200, 34)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(90, 25)
        Me.Button19.Text = "打开页面"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(296, 34)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(90, 25)
        Me.Button7.Text = "标记售出"
        '
        'Button24
        '
        Me.Button24.Location = New System.Drawing.Point(392, 34)
        Me.Button24.Name = "Button24"
        Me.Button24.Size = New System.Drawing.Size(110, 25)
        Me.Button24.Text = "导出统计表"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(510, 38)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(200, 20)
        Me.Label16.Text = ""
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(716, 38)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(250, 20)
        Me.Label17.Text = ""
        '
        'ListView5
        '
        Me.ListView5.Location = New System.Drawing.Point(8, 64)
        Me.ListView5.Name = "ListView5"
        Me.ListView5.Size = New System.Drawing.Size(960, 440)
        Me.ListView5.View = System.Windows.Forms.View.Details
        Me.ListView5.FullRowSelect = True
        Me.ListView5.HideSelection = False
        Me.ListView5.Columns.Add("拍卖ID", 70)
        Me.ListView5.Columns.Add("商品名称", 100)
        Me.ListView5.Columns.Add("成交价", 70)
        Me.ListView5.Columns.Add("原价", 70)
        Me.ListView5.Columns.Add("折扣", 70)
        Me.ListView5.Columns.Add("结束时间", 100)
        Me.ListView5.Columns.Add("商品ID", 70)
        Me.ListView5.Columns.Add("出价人", 70)
        Me.ListView5.Columns.Add("状态", 70)
        Me.ColumnHeader71.Text = "备注"
        Me.ListView5.Columns.Add(Me.ColumnHeader71)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 10)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(90, 20)
        Me.Label14.Text = "关键词/ID："
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(100, 7)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(140, 21)
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(250, 10)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(90, 20)
        Me.Label15.Text = "最高出价/系数："
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(342, 7)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(80, 21)
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(430, 5)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(80, 25)
        Me.Button8.Text = "保存"
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(516, 5)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(80, 25)
        Me.Button16.Text = "删除"
        '
        'ListView6
        '
        Me.ListView6.Location = New System.Drawing.Point(8, 36)
        Me.ListView6.Name = "ListView6"
        Me.ListView6.Size = New System.Drawing.Size(960, 470)
        Me.ListView6.View = System.Windows.Forms.View.Details
        Me.ListView6.FullRowSelect = True
        Me.ListView6.HideSelection = False
        Me.ListView6.Columns.Add("关键词/ID", 70)
        Me.ListView6.Columns.Add("最高出价", 100)
        Me.ListView6.Columns.Add("设置日期", 70)
        Me.ListView6.Columns.Add("历史均价", 70)
        Me.ColumnHeader88.Text = "最低成交价"
        Me.ListView6.Columns.Add(Me.ColumnHeader88)
        Me.ColumnHeader89.Text = "商品名称"
        Me.ListView6.Columns.Add(Me.ColumnHeader89)
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(984, 561)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
End Class
