Imports Xunit

' The "Get branch position" tab.
Public Class BranchTests
    Inherits FormTest

    ''' <summary>
    ''' Feeding 27 must yield a 41-entry branch list, matching the tree height of 41, while the log
    ''' opens with the start value and ends at "1 [1]".
    ''' </summary>
    <Fact>
    Sub GetSequenceWalksAnOddNumberDownToOne()
        Box("OddNumber") = "27"
        Click("GetSequence")
        Assert.Equal("41", Box("TreeHeight2"))
        Assert.Equal("3077", Box("BigNumber"))
        Assert.Equal("3", Box("MaxDegree2"))
        Assert.Equal("53", Box("MaxDegreeOdd"))
        Assert.StartsWith("1, 3, 1, 1, 2, 2, ", Box("BranchList"))
        ' The list ends with ", ", so RemoveEmptyEntries is needed to keep the trailing empty
        ' piece out of the count.
        Assert.Equal(41, Box("BranchList").Split({", "}, StringSplitOptions.RemoveEmptyEntries).Length)
        Dim log As String() = LogLines("RichText2")
        Assert.Equal({"27", "41 [1]"}, log.Take(2))
        Assert.Equal("1 [1]", log.Last())
    End Sub

    <Fact>
    Sub GetSequenceRefusesAnEvenNumber()
        ' An even start is rejected before any work, so the branch list box keeps its empty text.
        Box("OddNumber") = "8"
        Click("GetSequence")
        Assert.Equal({"Input an odd number in the Odd number box!"}, Messages)
        Assert.Equal("", Box("BranchList"))
    End Sub

    <Fact>
    Sub GetSequenceExportsTheChain()
        ' The check box turns on the CSV export, which ReadExport then reads back by file name.
        Check("ZelkovaCheck", True)
        Box("OddNumber") = "27"
        Click("GetSequence")
        Dim rows As String() = ReadExport("CollatzChain.csv")
        Assert.Equal(43, rows.Length)
        Assert.Equal("#1,男,27,,,,,,,,,,,,,,,,1,1,1,#2,,1", rows(1))
        Assert.Equal("#2,男,41,,,,,,,,,,,,,,,,1,1,1,#3,,1", rows(2))
    End Sub

    <Fact>
    Sub GetNumberRebuildsTheNumberFromTheBranchList()
        ' This list rebuilds 7 in five steps; the log runs from 1 upward and ends with the bare
        ' number 7.
        Box("BranchList") = "1, 2, 1, 1, 1, "
        Click("GetNumber")
        Assert.Equal("7", Box("OddNumber"))
        Assert.Equal("5", Box("TreeHeight2"))
        Assert.Equal({"1 [1]", "5 [2]", "13 [1]", "17 [1]", "11 [1]", "7"}, LogLines("RichText2"))
    End Sub

    <Fact>
    Sub SequenceAndNumberRoundTrip()
        ' GetNumber must invert GetSequence: for 1 and for 27 the rebuilt number equals the one
        ' typed.
        For Each odd As String In {"1", "27"}
            Box("OddNumber") = odd
            Click("GetSequence")
            Click("GetNumber")
            Assert.Equal(odd, Box("OddNumber"))
        Next
    End Sub

    <Fact>
    Sub GetNumberExportsThePath()
        Check("ZelkovaCheck", True)
        Box("BranchList") = "1, 2, 1, 1, 1, "
        Click("GetNumber")
        Dim rows As String() = ReadExport("CollatzNumber.csv")
        ' Seven rows are a header plus one row for each of the six logged numbers 1, 5, 13, 17, 11
        ' and 7.
        Assert.Equal(7, rows.Length)
        Assert.Equal("#1,男,1,,,,,,,,,,,,,,,,1,1,0,#0,,0", rows(1))
        Assert.Equal("#2,男,5,,,,,,,,,,,,,,,,1,1,1,#1,,1", rows(2))
        Assert.Equal("#6,女,7,,,,,,,,,,,,,,,,1,1,1,#5,,1", rows(6))
    End Sub

    <Fact>
    Sub TruncatedTreeGivesEachPathNodeTheWidestBranch()
        Check("ZelkovaCheck", True)
        Box("BranchList") = "1, 2, 1, 1, 1, "
        Click("TrancTree")
        ' Each log line holds a path node, its first child and its widest child, for example "1,
        ' 5, 21".
        Assert.Equal("7", Box("OddNumber"))
        Assert.Equal("2", Box("MaxDegree2"))
        Assert.Equal({"1" & vbTab & "5" & vbTab & "21", "5" & vbTab & "3" & vbTab & "13", "13" & vbTab & "17" & vbTab & "69",
                      "17" & vbTab & "11" & vbTab & "45", "11" & vbTab & "7" & vbTab & "29", "7"}, LogLines("RichText2"))
        Dim rows As String() = ReadExport("TrancatedTree.csv")
        ' Twelve rows are the header, the six path nodes and the five widest children; row 3 holds
        ' 21 under #1.
        Assert.Equal(12, rows.Length)
        Assert.Equal("#3,女,21,,,,,,,,,,,,,,,,1,1,1,#1,,2", rows(3))
        ' The children of 5, the first child of 1, hang on row #2.
        Assert.Equal("#5,男,13,,,,,,,,,,,,,,,,1,1,1,#2,,2", rows(5))
    End Sub

    <Fact>
    Sub TruncatedTreeClosesTheExportAtAZeroBranch()
        Check("ZelkovaCheck", True)
        ' A zero branch right after the first entry leaves the export with a single row.
        Box("BranchList") = "1, 0, "
        Click("TrancTree")
        Assert.Equal(1, ReadExport("TrancatedTree.csv").Length)
    End Sub

    <Fact>
    Sub TruncatedTreeStopsAtAMultipleOfThree()
        ' The walk stops at 3, a multiple of three, and reports its position in the only message.
        Box("BranchList") = "1, 1, 1, "
        Click("TrancTree")
        Assert.Equal({"N=3 is muliple of 3 pos=1"}, Messages)
    End Sub

    <Fact>
    Sub VerifyChecksEachOddNumberOfTheRange()
        ' With start 1 and power 3, the run covers 2^3 = 8 odd numbers, 1 to 15, and then leaves
        ' 17 in the box for the next run.
        Box("OddNumber") = "1"
        Box("power") = "3"
        Click("Running")
        Dim report As String = Box("RichText2")
        For Each line As String In {"Start From 1 up to 15", "Total odd number count: 8", "Big number : 53", "Max degree: 3 @ 53",
                                    "Tree height: 6 @ 9", "Progress rate: 100.00%", "Verification Test Complete !"}
            Assert.Contains(line, report)
        Next
        Assert.Equal("17", Box("OddNumber"))
        Assert.Equal("Verify", Box("Running"))
        Assert.True(Ctl(Of Button)("SendMailBut").Enabled)
    End Sub

    <Fact>
    Sub VerifyComparesTheRebuiltNumber()
        ' A number typed into the box during the run gives way to the one rebuilt from the branches.
        Dim typing As New Timer With {.Interval = 10}
        ' Every 10 ms the timer overwrites the start box with "1" while the run is busy; no
        ' mismatch message may follow.
        AddHandler typing.Tick, Sub() Ctl(Of TextBox)("OddNumber").Text = "1"
        Box("OddNumber") = "101"
        Box("power") = "5"
        typing.Start()
        Click("Running")
        typing.Dispose()
        Assert.Empty(Messages)
        Assert.Contains("Verification Test Complete !", Box("RichText2"))
    End Sub

    <Fact>
    Sub VerifyRefusesAnEmptyOrEvenStartAndCapsTheCount()
        Box("OddNumber") = ""
        Click("Running")
        Box("OddNumber") = "2"
        Click("Running")
        Assert.Equal({"Input an odd number in the Odd number box!", "Input an odd number in the Odd number box!"}, Messages)
        Assert.Equal("", Box("RichText2"))
        ' The power box clamps a typed 200 to 127.
        Box("power") = "200"
        Assert.Equal("127", Box("power"))
    End Sub

    <Fact>
    Sub ClickingALinkInTheReportShowsIt()
        Dim report As RichTextBox = Ctl(Of RichTextBox)("RichText2")
        ' OnLinkClicked is protected, so reflection raises LinkClicked without a real click; the
        ' handler's text lands in Messages.
        GetType(RichTextBox).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(report, {New LinkClickedEventArgs("https://example.org/FAQ.md#ssl-handshake-exception")})
        Assert.Equal({"RichText2 LinkClicked: System.Windows.Forms.LinkClickedEventArgs"}, Messages)
    End Sub
End Class
