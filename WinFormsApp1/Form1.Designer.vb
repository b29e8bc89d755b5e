<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Gobutton = New Button()
        MaxDegree1 = New TextBox()
        MaxHeight1 = New TextBox()
        Label2 = New Label()
        Label3 = New Label()
        Label4 = New Label()
        MaxNumber = New TextBox()
        CancelBut = New Button()
        OddNumber = New TextBox()
        Label5 = New Label()
        GetSequence = New Button()
        TabControl1 = New TabControl()
        TabPage1 = New TabPage()
        NotShow = New CheckBox()
        CheckBox1 = New CheckBox()
        ExportCSV = New CheckBox()
        DispMIN = New TextBox()
        Label11 = New Label()
        VoidNodeCount = New TextBox()
        ZelkovaCheck = New CheckBox()
        SpendTime = New TextBox()
        Start = New TextBox()
        Label9 = New Label()
        Label6 = New Label()
        Label10 = New Label()
        Label12 = New Label()
        Label13 = New Label()
        TotalValidNumber = New TextBox()
        MaxOddNumber = New TextBox()
        Totalmulti3Count = New TextBox()
        EffectiveTreeHeight = New TextBox()
        Label1 = New Label()
        RichText = New RichTextBox()
        TabPage2 = New TabPage()
        CheckBox2 = New CheckBox()
        Label18 = New Label()
        Label17 = New Label()
        SendMailBut = New Button()
        BigNumber = New TextBox()
        Label16 = New Label()
        power = New TextBox()
        Label14 = New Label()
        MaxHeightOdd = New TextBox()
        MaxDegreeOdd = New TextBox()
        Running = New Button()
        BranchCheck = New CheckBox()
        Label15 = New Label()
        BranchList = New TextBox()
        RichText2 = New RichTextBox()
        Label7 = New Label()
        Label8 = New Label()
        TreeHeight2 = New TextBox()
        GetNumber = New Button()
        TrancTree = New Button()
        MaxDegree2 = New TextBox()
        TabControl1.SuspendLayout()
        TabPage1.SuspendLayout()
        TabPage2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Gobutton
        ' 
        Gobutton.BackColor = Color.Turquoise
        Gobutton.DialogResult = DialogResult.OK
        Gobutton.Location = New Point(519, 62)
        Gobutton.Margin = New Padding(3, 4, 3, 4)
        Gobutton.Name = "Gobutton"
        Gobutton.Size = New Size(97, 90)
        Gobutton.TabIndex = 0
        Gobutton.Text = "GO"
        Gobutton.UseVisualStyleBackColor = False
        ' 
        ' MaxDegree1
        ' 
        MaxDegree1.Location = New Point(134, 87)
        MaxDegree1.Margin = New Padding(3, 4, 3, 4)
        MaxDegree1.Name = "MaxDegree1"
        MaxDegree1.Size = New Size(100, 27)
        MaxDegree1.TabIndex = 1
        MaxDegree1.Text = "3"
        ' 
        ' MaxHeight1
        ' 
        MaxHeight1.Location = New Point(134, 135)
        MaxHeight1.Margin = New Padding(3, 4, 3, 4)
        MaxHeight1.Name = "MaxHeight1"
        MaxHeight1.Size = New Size(100, 27)
        MaxHeight1.TabIndex = 3
        MaxHeight1.Text = "8"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(74, 87)
        Label2.Name = "Label2"
        Label2.Size = New Size(58, 20)
        Label2.TabIndex = 4
        Label2.Text = "Degree"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(46, 138)
        Label3.Name = "Label3"
        Label3.Size = New Size(82, 20)
        Label3.TabIndex = 5
        Label3.Text = "Tree height"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(12, 187)
        Label4.Name = "Label4"
        Label4.Size = New Size(116, 20)
        Label4.TabIndex = 6
        Label4.Text = "Max node count"
        ' 
        ' MaxNumber
        ' 
        MaxNumber.Location = New Point(134, 184)
        MaxNumber.Margin = New Padding(3, 4, 3, 4)
        MaxNumber.MaxLength = 16777216
        MaxNumber.Name = "MaxNumber"
        MaxNumber.ReadOnly = True
        MaxNumber.Size = New Size(100, 27)
        MaxNumber.TabIndex = 7
        ' 
        ' CancelBut
        ' 
        CancelBut.DialogResult = DialogResult.Abort
        CancelBut.Location = New Point(519, 162)
        CancelBut.Margin = New Padding(3, 4, 3, 4)
        CancelBut.Name = "CancelBut"
        CancelBut.Size = New Size(97, 59)
        CancelBut.TabIndex = 1
        CancelBut.Text = "Quit"
        CancelBut.UseVisualStyleBackColor = True
        ' 
        ' OddNumber
        ' 
        OddNumber.BackColor = SystemColors.Window
        OddNumber.Location = New Point(123, 18)
        OddNumber.Margin = New Padding(3, 4, 3, 4)
        OddNumber.Name = "OddNumber"
        OddNumber.Size = New Size(300, 27)
        OddNumber.TabIndex = 1
        OddNumber.Text = "1"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(20, 21)
        Label5.Name = "Label5"
        Label5.Size = New Size(93, 20)
        Label5.TabIndex = 4
        Label5.Text = "Odd number"
        ' 
        ' GetSequence
        ' 
        GetSequence.DialogResult = DialogResult.OK
        GetSequence.Location = New Point(157, 180)
        GetSequence.Margin = New Padding(3, 4, 3, 4)
        GetSequence.Name = "GetSequence"
        GetSequence.Size = New Size(97, 59)
        GetSequence.TabIndex = 0
        GetSequence.Text = "Get  the sequence"
        GetSequence.UseVisualStyleBackColor = True
        ' 
        ' TabControl1
        ' 
        TabControl1.Controls.Add(TabPage1)
        TabControl1.Controls.Add(TabPage2)
        TabControl1.Location = New Point(12, 16)
        TabControl1.Margin = New Padding(3, 4, 3, 4)
        TabControl1.Name = "TabControl1"
        TabControl1.SelectedIndex = 0
        TabControl1.Size = New Size(694, 591)
        TabControl1.TabIndex = 9
        ' 
        ' TabPage1
        ' 
        TabPage1.Controls.Add(NotShow)
        TabPage1.Controls.Add(CheckBox1)
        TabPage1.Controls.Add(ExportCSV)
        TabPage1.Controls.Add(DispMIN)
        TabPage1.Controls.Add(Label11)
        TabPage1.Controls.Add(VoidNodeCount)
        TabPage1.Controls.Add(ZelkovaCheck)
        TabPage1.Controls.Add(SpendTime)
        TabPage1.Controls.Add(Start)
        TabPage1.Controls.Add(Label9)
        TabPage1.Controls.Add(Label6)
        TabPage1.Controls.Add(Label10)
        TabPage1.Controls.Add(Gobutton)
        TabPage1.Controls.Add(CancelBut)
        TabPage1.Controls.Add(Label12)
        TabPage1.Controls.Add(MaxDegree1)
        TabPage1.Controls.Add(Label13)
        TabPage1.Controls.Add(MaxNumber)
        TabPage1.Controls.Add(TotalValidNumber)
        TabPage1.Controls.Add(MaxOddNumber)
        TabPage1.Controls.Add(MaxHeight1)
        TabPage1.Controls.Add(Label4)
        TabPage1.Controls.Add(Totalmulti3Count)
        TabPage1.Controls.Add(Label2)
        TabPage1.Controls.Add(EffectiveTreeHeight)
        TabPage1.Controls.Add(Label3)
        TabPage1.Controls.Add(Label1)
        TabPage1.Controls.Add(RichText)
        TabPage1.Location = New Point(4, 29)
        TabPage1.Margin = New Padding(3, 4, 3, 4)
        TabPage1.Name = "TabPage1"
        TabPage1.Padding = New Padding(3, 4, 3, 4)
        TabPage1.Size = New Size(686, 558)
        TabPage1.TabIndex = 0
        TabPage1.Text = "Build Collatz Tree"
        TabPage1.UseVisualStyleBackColor = True
        ' 
        ' NotShow
        ' 
        NotShow.AutoSize = True
        NotShow.Location = New Point(166, 247)
        NotShow.Margin = New Padding(3, 4, 3, 4)
        NotShow.Name = "NotShow"
        NotShow.Size = New Size(63, 24)
        NotShow.TabIndex = 35
        NotShow.Text = "Hide"
        NotShow.UseVisualStyleBackColor = True
        ' 
        ' CheckBox1
        ' 
        CheckBox1.AutoSize = True
        CheckBox1.Location = New Point(26, 247)
        CheckBox1.Margin = New Padding(3, 4, 3, 4)
        CheckBox1.Name = "CheckBox1"
        CheckBox1.Size = New Size(100, 24)
        CheckBox1.TabIndex = 35
        CheckBox1.Text = "Wordwrap"
        CheckBox1.UseVisualStyleBackColor = True
        ' 
        ' ExportCSV
        ' 
        ExportCSV.AutoSize = True
        ExportCSV.Location = New Point(269, 247)
        ExportCSV.Margin = New Padding(3, 4, 3, 4)
        ExportCSV.Name = "ExportCSV"
        ExportCSV.Size = New Size(166, 24)
        ExportCSV.TabIndex = 34
        ExportCSV.Text = "Export plain CSV file"
        ExportCSV.UseVisualStyleBackColor = True
        ' 
        ' DispMIN
        ' 
        DispMIN.Location = New Point(0, 3)
        DispMIN.Name = "DispMIN"
        DispMIN.Size = New Size(178, 27)
        DispMIN.TabIndex = 33
        DispMIN.Visible = False
        ' 
        ' Label11
        ' 
        Label11.AutoSize = True
        Label11.ForeColor = Color.Black
        Label11.Location = New Point(244, 135)
        Label11.Name = "Label11"
        Label11.Size = New Size(118, 20)
        Label11.TabIndex = 32
        Label11.Text = "Void node count"
        ' 
        ' VoidNodeCount
        ' 
        VoidNodeCount.Location = New Point(368, 135)
        VoidNodeCount.Margin = New Padding(3, 4, 3, 4)
        VoidNodeCount.Name = "VoidNodeCount"
        VoidNodeCount.ReadOnly = True
        VoidNodeCount.Size = New Size(100, 27)
        VoidNodeCount.TabIndex = 31
        VoidNodeCount.Text = "0"
        ' 
        ' ZelkovaCheck
        ' 
        ZelkovaCheck.AutoSize = True
        ZelkovaCheck.Location = New Point(471, 247)
        ZelkovaCheck.Margin = New Padding(3, 4, 3, 4)
        ZelkovaCheck.Name = "ZelkovaCheck"
        ZelkovaCheck.Size = New Size(191, 24)
        ZelkovaCheck.TabIndex = 30
        ZelkovaCheck.Text = "Export Zelkova Tree CSV"
        ZelkovaCheck.UseVisualStyleBackColor = True
        ' 
        ' SpendTime
        ' 
        SpendTime.Location = New Point(368, 211)
        SpendTime.Margin = New Padding(3, 4, 3, 4)
        SpendTime.Name = "SpendTime"
        SpendTime.ReadOnly = True
        SpendTime.Size = New Size(100, 27)
        SpendTime.TabIndex = 29
        ' 
        ' Start
        ' 
        Start.Location = New Point(134, 40)
        Start.Margin = New Padding(3, 4, 3, 4)
        Start.Name = "Start"
        Start.Size = New Size(100, 27)
        Start.TabIndex = 8
        Start.Text = "1"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(281, 209)
        Label9.Name = "Label9"
        Label9.Size = New Size(82, 20)
        Label9.TabIndex = 27
        Label9.Text = "Time spent"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(32, 40)
        Label6.Name = "Label6"
        Label6.Size = New Size(96, 20)
        Label6.TabIndex = 9
        Label6.Text = "Root number"
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(270, 24)
        Label10.Name = "Label10"
        Label10.Size = New Size(92, 20)
        Label10.TabIndex = 28
        Label10.Text = "Max number"
        ' 
        ' Label12
        ' 
        Label12.AutoSize = True
        Label12.Location = New Point(268, 98)
        Label12.Name = "Label12"
        Label12.Size = New Size(94, 20)
        Label12.TabIndex = 25
        Label12.Text = "Multiple of 3"
        ' 
        ' Label13
        ' 
        Label13.AutoSize = True
        Label13.ForeColor = Color.Black
        Label13.Location = New Point(244, 172)
        Label13.Name = "Label13"
        Label13.Size = New Size(121, 20)
        Label13.TabIndex = 24
        Label13.Text = "Valid node count"
        ' 
        ' TotalValidNumber
        ' 
        TotalValidNumber.Location = New Point(368, 173)
        TotalValidNumber.Margin = New Padding(3, 4, 3, 4)
        TotalValidNumber.Name = "TotalValidNumber"
        TotalValidNumber.ReadOnly = True
        TotalValidNumber.Size = New Size(100, 27)
        TotalValidNumber.TabIndex = 23
        TotalValidNumber.Text = "0"
        ' 
        ' MaxOddNumber
        ' 
        MaxOddNumber.Location = New Point(368, 21)
        MaxOddNumber.Margin = New Padding(3, 4, 3, 4)
        MaxOddNumber.Name = "MaxOddNumber"
        MaxOddNumber.ReadOnly = True
        MaxOddNumber.Size = New Size(300, 27)
        MaxOddNumber.TabIndex = 23
        MaxOddNumber.Text = "0"
        ' 
        ' Totalmulti3Count
        ' 
        Totalmulti3Count.Location = New Point(368, 97)
        Totalmulti3Count.Margin = New Padding(3, 4, 3, 4)
        Totalmulti3Count.Name = "Totalmulti3Count"
        Totalmulti3Count.ReadOnly = True
        Totalmulti3Count.Size = New Size(100, 27)
        Totalmulti3Count.TabIndex = 23
        Totalmulti3Count.Text = "0"
        ' 
        ' EffectiveTreeHeight
        ' 
        EffectiveTreeHeight.Location = New Point(368, 59)
        EffectiveTreeHeight.Margin = New Padding(3, 4, 3, 4)
        EffectiveTreeHeight.Name = "EffectiveTreeHeight"
        EffectiveTreeHeight.ReadOnly = True
        EffectiveTreeHeight.Size = New Size(100, 27)
        EffectiveTreeHeight.TabIndex = 23
        EffectiveTreeHeight.Text = "0"
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(251, 61)
        Label1.Name = "Label1"
        Label1.Size = New Size(113, 20)
        Label1.TabIndex = 22
        Label1.Text = "Max tree height"
        ' 
        ' RichText
        ' 
        RichText.Location = New Point(22, 275)
        RichText.Margin = New Padding(3, 4, 3, 4)
        RichText.Name = "RichText"
        RichText.ReadOnly = True
        RichText.Size = New Size(640, 265)
        RichText.TabIndex = 10
        RichText.Text = ""
        RichText.WordWrap = False
        ' 
        ' TabPage2
        ' 
        TabPage2.BorderStyle = BorderStyle.FixedSingle
        TabPage2.Controls.Add(CheckBox2)
        TabPage2.Controls.Add(Label18)
        TabPage2.Controls.Add(Label17)
        TabPage2.Controls.Add(SendMailBut)
        TabPage2.Controls.Add(BigNumber)
        TabPage2.Controls.Add(Label16)
        TabPage2.Controls.Add(power)
        TabPage2.Controls.Add(Label14)
        TabPage2.Controls.Add(MaxHeightOdd)
        TabPage2.Controls.Add(MaxDegreeOdd)
        TabPage2.Controls.Add(Running)
        TabPage2.Controls.Add(BranchCheck)
        TabPage2.Controls.Add(Label15)
        TabPage2.Controls.Add(BranchList)
        TabPage2.Controls.Add(RichText2)
        TabPage2.Controls.Add(Label7)
        TabPage2.Controls.Add(Label8)
        TabPage2.Controls.Add(OddNumber)
        TabPage2.Controls.Add(TreeHeight2)
        TabPage2.Controls.Add(GetNumber)
        TabPage2.Controls.Add(TrancTree)
        TabPage2.Controls.Add(GetSequence)
        TabPage2.Controls.Add(MaxDegree2)
        TabPage2.Controls.Add(Label5)
        TabPage2.Location = New Point(4, 29)
        TabPage2.Margin = New Padding(3, 4, 3, 4)
        TabPage2.Name = "TabPage2"
        TabPage2.Padding = New Padding(3, 4, 3, 4)
        TabPage2.Size = New Size(686, 558)
        TabPage2.TabIndex = 1
        TabPage2.Text = "Get branch position"
        TabPage2.UseVisualStyleBackColor = True
        ' 
        ' CheckBox2
        ' 
        CheckBox2.AutoSize = True
        CheckBox2.Location = New Point(563, 298)
        CheckBox2.Margin = New Padding(3, 4, 3, 4)
        CheckBox2.Name = "CheckBox2"
        CheckBox2.Size = New Size(100, 24)
        CheckBox2.TabIndex = 30
        CheckBox2.Text = "Wordwrap"
        CheckBox2.UseVisualStyleBackColor = True
        ' 
        ' Label18
        ' 
        Label18.AutoSize = True
        Label18.Location = New Point(256, 141)
        Label18.Name = "Label18"
        Label18.Size = New Size(23, 20)
        Label18.TabIndex = 29
        Label18.Text = "@"
        ' 
        ' Label17
        ' 
        Label17.AutoSize = True
        Label17.Location = New Point(256, 101)
        Label17.Name = "Label17"
        Label17.Size = New Size(23, 20)
        Label17.TabIndex = 29
        Label17.Text = "@"
        ' 
        ' SendMailBut
        ' 
        SendMailBut.AutoSize = True
        SendMailBut.BackColor = Color.Transparent
        SendMailBut.Enabled = False
        SendMailBut.Image = CType(resources.GetObject("SendMailBut.Image"), Image)
        SendMailBut.Location = New Point(121, 250)
        SendMailBut.Margin = New Padding(0)
        SendMailBut.MinimumSize = New Size(57, 47)
        SendMailBut.Name = "SendMailBut"
        SendMailBut.Size = New Size(57, 47)
        SendMailBut.TabIndex = 28
        SendMailBut.UseVisualStyleBackColor = False
        ' 
        ' BigNumber
        ' 
        BigNumber.Location = New Point(123, 58)
        BigNumber.Margin = New Padding(3, 4, 3, 4)
        BigNumber.Name = "BigNumber"
        BigNumber.ReadOnly = True
        BigNumber.Size = New Size(300, 27)
        BigNumber.TabIndex = 25
        BigNumber.Text = "0"
        ' 
        ' Label16
        ' 
        Label16.AutoSize = True
        Label16.Location = New Point(27, 61)
        Label16.Name = "Label16"
        Label16.Size = New Size(86, 20)
        Label16.TabIndex = 26
        Label16.Text = "Big number"
        ' 
        ' power
        ' 
        power.Location = New Point(120, 297)
        power.Name = "power"
        power.Size = New Size(35, 27)
        power.TabIndex = 24
        power.Text = "13"
        ' 
        ' Label14
        ' 
        Label14.AutoSize = True
        Label14.Location = New Point(26, 300)
        Label14.Name = "Label14"
        Label14.Size = New Size(97, 20)
        Label14.TabIndex = 23
        Label14.Text = "Test count 2^"
        ' 
        ' MaxHeightOdd
        ' 
        MaxHeightOdd.Location = New Point(280, 138)
        MaxHeightOdd.Margin = New Padding(3, 4, 3, 4)
        MaxHeightOdd.Name = "MaxHeightOdd"
        MaxHeightOdd.ReadOnly = True
        MaxHeightOdd.Size = New Size(300, 27)
        MaxHeightOdd.TabIndex = 22
        MaxHeightOdd.Text = "0"
        ' 
        ' MaxDegreeOdd
        ' 
        MaxDegreeOdd.Location = New Point(280, 97)
        MaxDegreeOdd.Margin = New Padding(3, 4, 3, 4)
        MaxDegreeOdd.Name = "MaxDegreeOdd"
        MaxDegreeOdd.ReadOnly = True
        MaxDegreeOdd.Size = New Size(300, 27)
        MaxDegreeOdd.TabIndex = 21
        MaxDegreeOdd.Text = "0"
        ' 
        ' Running
        ' 
        Running.BackColor = Color.Turquoise
        Running.DialogResult = DialogResult.OK
        Running.Location = New Point(22, 208)
        Running.Margin = New Padding(3, 4, 3, 4)
        Running.Name = "Running"
        Running.Size = New Size(97, 90)
        Running.TabIndex = 20
        Running.Text = "Verify"
        Running.UseVisualStyleBackColor = False
        ' 
        ' BranchCheck
        ' 
        BranchCheck.AutoSize = True
        BranchCheck.Checked = True
        BranchCheck.CheckState = CheckState.Checked
        BranchCheck.Location = New Point(282, 298)
        BranchCheck.Margin = New Padding(3, 4, 3, 4)
        BranchCheck.Name = "BranchCheck"
        BranchCheck.Size = New Size(262, 24)
        BranchCheck.TabIndex = 19
        BranchCheck.Text = "Auto-copy branch ordinal numbers"
        BranchCheck.UseVisualStyleBackColor = True
        ' 
        ' Label15
        ' 
        Label15.AutoSize = True
        Label15.Location = New Point(276, 172)
        Label15.Name = "Label15"
        Label15.Size = New Size(354, 20)
        Label15.TabIndex = 18
        Label15.Text = "Enter a branch order sequence separated by comma" & vbCrLf
        ' 
        ' BranchList
        ' 
        BranchList.BackColor = Color.SeaShell
        BranchList.Location = New Point(280, 196)
        BranchList.Margin = New Padding(3, 4, 3, 4)
        BranchList.Multiline = True
        BranchList.Name = "BranchList"
        BranchList.ScrollBars = ScrollBars.Horizontal
        BranchList.Size = New Size(383, 96)
        BranchList.TabIndex = 17
        ' 
        ' RichText2
        ' 
        RichText2.Location = New Point(22, 327)
        RichText2.Margin = New Padding(3, 4, 3, 4)
        RichText2.Name = "RichText2"
        RichText2.ReadOnly = True
        RichText2.Size = New Size(640, 214)
        RichText2.TabIndex = 16
        RichText2.Text = ""
        RichText2.WordWrap = False
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(31, 141)
        Label7.Name = "Label7"
        Label7.Size = New Size(82, 20)
        Label7.TabIndex = 15
        Label7.Text = "Tree height"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(25, 101)
        Label8.Name = "Label8"
        Label8.Size = New Size(88, 20)
        Label8.TabIndex = 14
        Label8.Text = "Max degree"
        ' 
        ' TreeHeight2
        ' 
        TreeHeight2.Location = New Point(121, 138)
        TreeHeight2.Margin = New Padding(3, 4, 3, 4)
        TreeHeight2.Name = "TreeHeight2"
        TreeHeight2.ReadOnly = True
        TreeHeight2.Size = New Size(133, 27)
        TreeHeight2.TabIndex = 13
        TreeHeight2.Text = "0"
        ' 
        ' GetNumber
        ' 
        GetNumber.BackColor = Color.SeaShell
        GetNumber.DialogResult = DialogResult.OK
        GetNumber.Location = New Point(450, 21)
        GetNumber.Margin = New Padding(3, 4, 3, 4)
        GetNumber.Name = "GetNumber"
        GetNumber.Size = New Size(97, 59)
        GetNumber.TabIndex = 0
        GetNumber.Text = "Get the number"
        GetNumber.UseVisualStyleBackColor = False
        ' 
        ' TrancTree
        ' 
        TrancTree.BackColor = Color.SeaShell
        TrancTree.DialogResult = DialogResult.OK
        TrancTree.Location = New Point(563, 21)
        TrancTree.Margin = New Padding(3, 4, 3, 4)
        TrancTree.Name = "TrancTree"
        TrancTree.Size = New Size(97, 59)
        TrancTree.TabIndex = 0
        TrancTree.Text = "Truncated tree"
        TrancTree.UseVisualStyleBackColor = False
        ' 
        ' MaxDegree2
        ' 
        MaxDegree2.Location = New Point(121, 98)
        MaxDegree2.Margin = New Padding(3, 4, 3, 4)
        MaxDegree2.Name = "MaxDegree2"
        MaxDegree2.ReadOnly = True
        MaxDegree2.Size = New Size(133, 27)
        MaxDegree2.TabIndex = 12
        MaxDegree2.Text = "0"
        ' 
        ' Form1
        ' 
        AcceptButton = Gobutton
        AutoScaleDimensions = New SizeF(8F, 20F)
        AutoScaleMode = AutoScaleMode.Font
        CancelButton = CancelBut
        ClientSize = New Size(718, 609)
        Controls.Add(TabControl1)
        FormBorderStyle = FormBorderStyle.Fixed3D
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Margin = New Padding(3, 4, 3, 4)
        MaximizeBox = False
        Name = "Form1"
        SizeGripStyle = SizeGripStyle.Hide
        Text = "Collatz Regular Tree Generator V1.1.5  Zalrinor Laboratory 2022/01/29"
        TopMost = True
        TabControl1.ResumeLayout(False)
        TabPage1.ResumeLayout(False)
        TabPage1.PerformLayout()
        TabPage2.ResumeLayout(False)
        TabPage2.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents Gobutton As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents MaxNumber As TextBox
    Friend WithEvents CancelBut As Button
    Friend WithEvents OddNumber As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents GetSequence As Button
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents Start As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents MaxDegree2 As TextBox
    Friend WithEvents RichText As RichTextBox
    Friend WithEvents EffectiveTreeHeight As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents SpendTime As TextBox
    Friend WithEvents Totalmulti3Count As TextBox
    Friend WithEvents MaxOddNumber As TextBox
    Friend WithEvents TotalValidNumber As TextBox
    Friend WithEvents BranchList As TextBox
    Friend WithEvents RichText2 As RichTextBox
    Friend WithEvents GetNumber As Button
    Friend WithEvents TrancTree As Button
    Friend WithEvents Label15 As Label
    Friend WithEvents ZelkovaCheck As CheckBox
    Friend WithEvents BranchCheck As CheckBox
    Friend WithEvents Label11 As Label
    Friend WithEvents VoidNodeCount As TextBox
    Friend WithEvents DispMIN As TextBox
    Friend WithEvents Running As Button
    Friend WithEvents MaxDegree1 As TextBox
    Friend WithEvents MaxHeight1 As TextBox
    Friend WithEvents TreeHeight2 As TextBox
    Friend WithEvents MaxHeightOdd As TextBox
    Friend WithEvents MaxDegreeOdd As TextBox
    Friend WithEvents power As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents BigNumber As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents ExportCSV As CheckBox
    Friend WithEvents SendMailBut As Button
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents CheckBox2 As CheckBox
    Friend WithEvents NotShow As CheckBox
End Class
