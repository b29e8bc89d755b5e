Imports Xunit

' The "Build Collatz Tree" tab.
Public Class BuildTreeTests
    Inherits FormTest

    ' Root 1, Degree 3, Tree height 2: a line a node, with its children after tabs.
    Shared ReadOnly TreeOfOneToHeightTwo As String() = {"1" & vbTab & "5" & vbTab & "21" & vbTab & "85", "5" & vbTab & "3" & vbTab & "13" & vbTab & "53", "3", "13", "53", "21",
        "85" & vbTab & "113" & vbTab & "453" & vbTab & "1813", "113", "453", "1813"}

    ''' <summary>
    ''' 9841 is 1 + 3 + 9 + ... + 3^8, the node count that the degree-3, height-8 run in the stop
    ''' test is said to reach in full.
    ''' </summary>
    <Fact>
    Sub StartShowsBothTabsAndTheMaxNodeCount()
        Dim tabs As TabControl = Ctl(Of TabControl)("TabControl1")
        ' The tab titles are compared in page order, so swapping the two pages fails this test.
        Assert.Equal({"Build Collatz Tree", "Get branch position"}, tabs.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text))
        Assert.Equal("9841", Box("MaxNumber"))
    End Sub

    <Fact>
    Sub MaxNodeCountFollowsDegreeAndHeight()
        Box("MaxDegree1") = "2"
        Box("MaxHeight1") = "3"
        ' With degree 2 and height 3 the count is 1 + 2 + 4 + 8 = 15, one power of the degree for
        ' each level from the root down.
        Assert.Equal("15", Box("MaxNumber"))
        ' A degree above 32767 is cut to 32767: 1 + 32767 nodes for height 1.
        Box("MaxHeight1") = "1"
        ' The height is set to 1 first, because each Box assignment pumps messages and the count
        ' is recomputed from both boxes after every change.
        Box("MaxDegree1") = "40000"
        Assert.Equal("32767", Box("MaxDegree1"))
        Assert.Equal("32768", Box("MaxNumber"))
        ' An empty box leaves the count as it is.
        Box("MaxHeight1") = ""
        Assert.Equal("32768", Box("MaxNumber"))
    End Sub

    ''' <summary>
    ''' The assertions after each call read the results as soon as Click returns, so they rely on
    ''' the run finishing inside the button's click.
    ''' </summary>
    Private Sub Grow(ByVal root As String, ByVal degree As String, ByVal height As String)
        Box("Start") = root
        Box("MaxDegree1") = degree
        Box("MaxHeight1") = height
        Click("Gobutton")
    End Sub

    <Fact>
    Sub GoGrowsTheTreeFromTheRoot()
        Grow("1", "3", "2")
        ' The ten nodes are 1, 5, 21, 85 and their listed children; 21 gets no children because it
        ' is a multiple of 3.
        Assert.Equal("10", Box("TotalValidNumber"))
        Assert.Equal("3", Box("VoidNodeCount"))
        ' The multiples of 3 in this tree are 3, 21 and 453.
        Assert.Equal("3", Box("Totalmulti3Count"))
        Assert.Equal("1813", Box("MaxOddNumber"))
        Assert.Equal("2", Box("EffectiveTreeHeight"))
        Assert.Equal(TreeOfOneToHeightTwo, LogLines("RichText"))
        ' The label returns to Go once the run is over; during a run the same button stops the
        ' tree.
        Assert.Equal("Go", Box("Gobutton"))
    End Sub

    <Fact>
    Sub GoRefusesAnEvenRootAndAMultipleOfThree()
        Grow("4", "3", "2")
        Grow("9", "3", "2")
        ' Both refusals arrive as message boxes, and Closer records them in the order they opened.
        Assert.Equal({"Input an odd number in the Root number box!", "A multiple of 3 doesn't have a subtree!"}, Messages)
        Assert.Equal("0", Box("TotalValidNumber"))
    End Sub

    <Fact>
    Sub PlainCsvListsEachNodeWithItsChildren()
        Check("ZelkovaCheck", True)
        Check("ExportCSV", True)
        ' Checking ExportCSV after ZelkovaCheck clears ZelkovaCheck, so the two export modes
        ' exclude each other and the last one checked wins.
        Assert.False(Ctl(Of CheckBox)("ZelkovaCheck").Checked)
        Grow("1", "3", "2")
        ' The plain export repeats the log lines with their tab separators, and ReadExport also
        ' requires the UTF-16 little-endian mark at its start.
        Assert.Equal(TreeOfOneToHeightTwo, ReadExport("CollatzTree.csv"))
    End Sub

    <Fact>
    Sub ZelkovaCsvHasTheHeaderAndARowANode()
        Check("ExportCSV", True)
        Check("ZelkovaCheck", True)
        Assert.False(Ctl(Of CheckBox)("ExportCSV").Checked)
        Grow("1", "3", "2")
        Dim rows As String() = ReadExport("CollatzTree.csv")
        ' There is one header row plus one row for each of the ten nodes.
        Assert.Equal(11, rows.Length)
        Assert.StartsWith("番号,性別,氏名,", rows(0))
        Assert.Equal(25, rows(0).Split(","c).Length)
        ' Rows are numbered in visiting order; the second column follows the row number.
        Assert.Equal("#1,男,1,,,,,,,,,,,,,,,,1,1,0,#0,,0", rows(1))
        Assert.Equal("#2,男,5,,,,,,,,,,,,,,,,1,1,1,#1,,1", rows(2))
        Assert.Equal("#3,女,3,,,,,,,,,,,,,,,,1,1,1,#2,,1", rows(3))
        ' Depth-first order is 1, 5, 3, 13, 53, 21, 85, 113, which makes 113 row 8; its #7 refers
        ' to the row of 85, just as #2 in row 3 refers to the row of 5.
        Assert.Equal("#8,男,113,,,,,,,,,,,,,,,,1,1,1,#7,,1", rows(8))
    End Sub

    <Fact>
    Sub GoAgainOrQuitStopsTheGrowingTree()
        For Each name As String In {"Gobutton", "CancelBut"}
            ' A WinForms timer ticks only while messages are pumped, so this click lands during
            ' the Grow run, 100 ms after it starts.
            Later(100, Sub() Ctl(Of Button)(name).PerformClick())
            Grow("1", "3", "8")
            ' The whole tree would count 9841 valid and void nodes.
            Assert.InRange(CInt(Box("TotalValidNumber")), 1, 9840 - CInt(Box("VoidNodeCount")))
            Assert.Equal("Go", Box("Gobutton"))
        Next
    End Sub

    <Fact>
    Sub HideClearsTheLogAndWordwrapWrapsEachTabsLog()
        Grow("1", "3", "1")
        ' Hiding the log empties it, and the next run leaves it empty while the counters still
        ' update.
        Check("NotShow", True)
        Assert.False(Ctl(Of RichTextBox)("RichText").Visible)
        Assert.Equal("", Box("RichText"))
        Grow("1", "3", "2")
        Assert.Equal("", Box("RichText"))
        Assert.Equal("10", Box("TotalValidNumber"))
        Check("CheckBox1", True)
        Assert.True(Ctl(Of RichTextBox)("RichText").WordWrap)
        ' CheckBox1 wraps only the first tab's log; RichText2 stays unwrapped until CheckBox2 is
        ' checked.
        Assert.False(Ctl(Of RichTextBox)("RichText2").WordWrap)
        Check("CheckBox2", True)
        Assert.True(Ctl(Of RichTextBox)("RichText2").WordWrap)
    End Sub
End Class
