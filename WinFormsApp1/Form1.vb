' Builds and checks the tree of odd numbers that the odd Collatz step (3n + 1, then halve until
' odd) leads back to 1. The Go button grows a D-ary subtree from a root by recursion, giving each
' node its D smallest odd predecessors, and can stream the tree to a CSV file on the desktop.
' Other buttons turn a number into its list of predecessor slots counted from 1, and rebuild a
' number or a truncated tree from such a list. A verification run requires that round trip to
' return every odd number in a range. Form-level flags carry the run state across the re-entrant
' clicks that Application.DoEvents delivers.
Imports System.IO
Imports System.Text
Imports System.Net.Mail
Imports MailKit.Net.Smtp
Imports MailKit
Imports MimeKit
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlTypes
Imports System.Numerics
Imports System.Web

Public Class Form1
    ''' <summary>
    ''' RichText keeps only its last 2048 characters, cut after each finished node line and at the
    ''' end of a run.
    ''' </summary>
    Const MAXDUMPTEXT As Integer = 2048
    ''' <summary>
    ''' Zelkova rows are written only while ValidNumber is below this value, so a tree export holds
    ''' at most 3069 node rows.
    ''' </summary>
    Dim MAXZELKOVA As Integer = 3070
    Dim CollatzCsvFile As String = "CollatzTree.csv"
    Dim TrancatedTreeFile As String = "TrancatedTree.csv"
    Dim CollatzChainFile As String = "CollatzChain.csv"
    Dim CollatzNumberFile As String = "CollatzNumber.csv"
    ''' <summary>
    ''' Each ...Streaming flag is set when the matching StreamWriter below is opened and cleared
    ''' when it is closed; the code tests it before writing to or closing that writer.
    ''' </summary>
    Public CollatzStreaming As Boolean = False
    Public TrancatedStreaming As Boolean = False
    Public ChainStreaming As Boolean = False
    Public NumberStreaming As Boolean = False
    Dim CollatzStream As System.IO.StreamWriter = Nothing
    Dim TrancatedStream As System.IO.StreamWriter = Nothing
    Dim ChainStream As System.IO.StreamWriter = Nothing
    Dim NumberStream As System.IO.StreamWriter = Nothing
    ''' <summary>
    ''' Full export paths on the current user's desktop. Every writer is opened with append off, so
    ''' each export overwrites the previous file.
    ''' </summary>
    Dim CollatzFileName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\" & CollatzCsvFile
    Dim TrancatedFileName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\" & TrancatedTreeFile
    Dim ChainFileName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\" & CollatzChainFile
    Dim NumberFileName As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory) & "\" & CollatzNumberFile
    ''' <summary>
    ''' All exports are written as UTF-16, which keeps the Japanese header and names intact in the
    ''' CSV files.
    ''' </summary>
    Dim utf16Enc As System.Text.Encoding = System.Text.Encoding.GetEncoding("utf-16") 'use this encoding for reading or writing
    ''' <summary>
    ''' Header row for the Zelkova layout: 25 genealogy-style columns (number, sex, name, reading
    ''' and so on, up to parent numbers, relationship and spouse). ExportZelkovaCsv fills only some
    ''' of them.
    ''' </summary>
    Dim ZelkovaHeader As String = "番号,性別,氏名,よみ,所属,肩書き,生年月日,没年月日,郵便番号,現住所,本籍地,出生地,電話番号,携帯番号,E-mail,干支,星座,血液型,生没,婚歴,父母,父番号,母番号,続柄,配偶者"
    ''' <summary>
    ''' GoonFlag is true while a tree run started by the Go button is in progress, StopFlag asks
    ''' that run to unwind, and Working marks a sequence, number or truncation job as active.
    ''' </summary>
    Public GoonFlag As Boolean = False
    Public StopFlag As Boolean = False
    Public Working As Boolean = False
    ''' <summary>
    ''' Statistics for a tree run, reset by each Go click: the nodes generated, the descendant slots
    ''' lost below multiples of 3, the multiples of 3 met, the largest odd number seen and the
    ''' deepest level reached.
    ''' </summary>
    Dim ValidNumber As BigInteger = 0
    Dim VoidNumber As BigInteger = 0
    Dim Multi3Count As BigInteger = 0
    Dim MMOverFlow As BigInteger = 0
    Dim OddNumberMax As BigInteger = 0
    Dim MaxPathLength As BigInteger = 0
    ''' <summary>
    ''' D and H are the maximum degree and height of the requested tree. MAX and MIN bound its node
    ''' count, WX numbers the nodes as they are generated, and N is the root.
    ''' </summary>
    Dim D As BigInteger = 1
    Dim H As BigInteger = 1
    Dim i As BigInteger = 0
    Dim j As BigInteger = 0
    Dim MAX As BigInteger = 1
    Dim MIN As BigInteger = 1
    Dim WX As BigInteger = 0
    Dim N As BigInteger = 1
    ''' <summary>
    ''' Path length of the root, taken in Gobutton_Click and subtracted again in
    ''' GetRegularCollatzTree.
    ''' </summary>
    Dim Offset As BigInteger = 0
    ''' <summary>
    ''' Elapsed-time display state shared by the tree-run progress updates. Whole days appear as a
    ''' "d." prefix ahead of hh:mm:ss.
    ''' </summary>
    Dim SpendTimeSpan As TimeSpan = TimeSpan.Zero
    Dim days1 As Integer = 0
    Dim daystr1 As String = ""
    Dim Starttime1 As DateTime = Now
    ''' <summary>
    ''' RunFlag is true during a verification run. The sequence and number routines then skip screen
    ''' output and file export and only gather statistics.
    ''' </summary>
    Dim RunFlag As Boolean = False
    ''' <summary>
    ''' Holds the user's BranchCheck setting while a verification run forces it on; it is restored
    ''' afterwards.
    ''' </summary>
    Dim Copycheck As Boolean = True
    ''' <summary>
    ''' Sequence-panel statistics. MaxDegree is the largest branch slot met, MaxHeight the longest
    ''' path seen during verification and TreeHeight the step count of the current path. The Big...
    ''' fields hold the odd numbers at which these were seen, plus the largest number overall.
    ''' </summary>
    Dim MaxDegree As Integer = 0
    Dim MaxHeight As Integer = 0
    Dim TreeHeight As Integer = 0
    Dim BigMaxDegree As BigInteger = 0
    Dim BigMaxHeight As BigInteger = 0
    Dim BiggestNumber As BigInteger = 0

    ''' <summary>
    ''' Counts odd-to-odd Collatz steps from N to 1; each pass applies 3N + 1 and then shifts out
    ''' all factors of 2. Example: 3 gives 10 and then 5 (count 1), then 16 and 1 (count 2), so the
    ''' result is 2; N = 1 gives 0. Only odd N is expected, and the loop ends only when N reaches 1.
    ''' On an error a message is shown and the function returns the default 0.
    ''' </summary>
    Private Function GetPathLength(ByVal N As BigInteger) As BigInteger
        If N Mod 2 = 0 Then
            Stop
        End If
        On Error GoTo L0
        Dim Count As BigInteger = 0
        While N > 1
            Count += 1
            N = N * 3 + 1
            While N Mod 2 = 0
                N >>= 1
            End While
        End While
        Return Count
L0:
        MsgBox("ERROR: " & ErrorToString())
    End Function

    ''' <summary>
    ''' Node count of a complete D-ary tree of height H, 1 + D + ... + D^H, using the
    ''' geometric-series formula in exact BigInteger arithmetic. Example: D = 3, H = 2 gives (27 -
    ''' 1) / 2 = 13 = 1 + 3 + 9. D = 1 needs its own branch, since the formula would divide by zero,
    ''' and gives H + 1. H must fit an Int32 for Pow. On an error the result is 0 after a message.
    ''' </summary>
    Private Function GetMaxNumber(ByVal D As BigInteger, ByVal H As BigInteger) As BigInteger
        On Error GoTo L0
        Dim Result As BigInteger = 1
        If D = 1 Then
            Result = 1 + H
        Else
            Result = (BigInteger.Pow(D, CInt(H + 1)) - 1) / (D - 1)
        End If
        Return Result
L0:
        GetMaxNumber = 0
        MsgBox("ERROR: " & ErrorToString())
    End Function

    ''' <summary>
    ''' Computes the same geometric sum in Double and converts it to BigInteger. Large D or H
    ''' therefore lose precision or overflow to infinity; the conversion rejects infinity, and the
    ''' handler turns that into 0.
    ''' </summary>
    Private Function GetMinNumber(ByVal D As Double, ByVal H As Double) As BigInteger
        On Error GoTo L0
        Dim Result As Double = 1
        If D = 1 Then
            Result = 1 + H
        Else
            Result = (D ^ (H + 1) - 1) / (D - 1)
        End If
        Return CType(Result, BigInteger)
L0:
        GetMinNumber = 0
        MsgBox("ERROR: " & ErrorToString())
    End Function


    ''' <summary>
    ''' Runs on form load and whenever the degree or height box changes, and shows the node count of
    ''' the full tree for those limits. Example: degree 2 and height 3 show 15. Both values are
    ''' clamped to 32767; writing the clamped value back raises this handler again, which then finds
    ''' nothing to clamp. Changing a limit while a tree run is active only asks the run to stop.
    ''' When idle, the buttons are reset.
    ''' </summary>
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load, MaxDegree1.TextChanged, MaxHeight1.TextChanged
        On Error GoTo L0
        ' While either box is empty, as during typing, the display is left unchanged.
        If MaxDegree1.Text = "" Or MaxHeight1.Text = "" Then
            Return
        End If
        If GoonFlag Then
            StopFlag = True
        End If
        ' Parsed as BigInteger and narrowed to Integer. A value beyond the Int32 range raises an
        ' error, and Resume Next carries on at the following line.
        Dim D As Integer = BigInteger.Parse(MaxDegree1.Text)
        Dim H As Integer = BigInteger.Parse(MaxHeight1.Text)
        If D > 32767 Then
            D = 32767
            MaxDegree1.Text = Trim(Str(D))
            Application.DoEvents()
        End If
        If H > 32767 Then
            H = 32767
            MaxHeight1.Text = Trim(Str(H))
            Application.DoEvents()
        End If
        Dim MAX As BigInteger = GetMaxNumber(D, H)
        MaxNumber.Text = Trim(MAX.ToString)
        If GoonFlag = False Then
            ResetFlag()
        End If
        Return
L0:
        MsgBox("ERROR: " & ErrorToString())
        Resume Next
    End Sub

    ''' <summary>
    ''' Serves as both Go and Stop. On Go it validates the root, opens the export file if requested,
    ''' resets the statistics, computes MAX and MIN and runs the tree. On Stop it only sets StopFlag
    ''' and jumps to the common finish at L0. The original Go call, still on the stack below the
    ''' DoEvents that delivered this click, then notices StopFlag and unwinds.
    ''' </summary>
    Private Sub Gobutton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Gobutton.Click
        On Error GoTo L1
        If GoonFlag = False Then
            If CollatzStreaming Then
                Stop
            End If
            N = BigInteger.Parse(Start.Text)
            ' The tree holds odd numbers only. A multiple of 3 has no odd predecessor, because 3m
            ' + 1 is never divisible by 3, so both kinds of root are refused.
            If N Mod 2 = 0 Then
                MsgBox("Input an odd number in the Root number box!")
                Return
            End If
            If N Mod 3 = 0 Then
                MsgBox("A multiple of 3 doesn't have a subtree!")
                Return
            End If
            Offset = GetPathLength(N)
            ' One writer serves both export formats. ZelkovaCheck and ExportCSV are kept mutually
            ' exclusive by their CheckedChanged handlers.
            If ZelkovaCheck.Checked Or ExportCSV.Checked Then
                CollatzStreaming = True
                CollatzStream = New System.IO.StreamWriter(CollatzFileName, False, utf16Enc)
                If ZelkovaCheck.Checked Then
                    CollatzStream.WriteLine(ZelkovaHeader)
                End If
                Offset = GetPathLength(N)
            End If
            GoonFlag = True
            Gobutton.Text = "Stop"
            SpendTimeSpan = TimeSpan.Zero
        Else
            StopFlag = True
            GoTo L0
        End If
        RichText.Text = ""
        ValidNumber = 0
        VoidNumber = 0
        Multi3Count = 0
        MMOverFlow = 0
        OddNumberMax = 0
        MaxPathLength = 0
        TotalValidNumber.Text = Trim(ValidNumber.ToString)
        Totalmulti3Count.Text = Trim(Multi3Count.ToString)
        MaxOddNumber.Text = Trim(OddNumberMax.ToString)
        EffectiveTreeHeight.Text = Trim(MaxPathLength.ToString)
        VoidNodeCount.Text = Trim(VoidNumber.ToString)
        D = BigInteger.Parse(MaxDegree1.Text)
        H = BigInteger.Parse(MaxHeight1.Text)
        i = 0
        j = 0
        MAX = GetMaxNumber(D, H)
        ' MIN is D^H integer-divided by 3, plus (D + 1)^3, and is never above MAX. Example: D = 3,
        ' H = 4 gives 27 + 64 = 91 against MAX = 121. D = 2, H = 3 gives 2 + 27 = 29, which is
        ' capped to MAX = 15.
        MIN = BigInteger.Pow(D, CInt(H)) / 3 + BigInteger.Pow(D + 1, 3)
        If MIN > MAX Then
            MIN = MAX
        End If
        DispMIN.Text = MIN.ToString
        MaxNumber.Text = Trim(MAX.ToString)
        SpendTimeSpan = TimeSpan.Zero
        days1 = SpendTimeSpan.Days
        daystr1 = ""
        If days1 > 0 Then
            daystr1 = Trim(days1.ToString) & "."
        End If
        SpendTime.Text = daystr1 & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
        ' WX restarts at 0 so that the first generated node gets number 1, matching ValidNumber.
        WX = 0
        GetRegularCollatzTree()
' Common finish for a completed run and for a Stop click: it trims the dump, refreshes the
' counters and closes the export. The streaming flag is cleared together with the writer, so a
' later pass through here does not close the writer again.
L0:
        If RichText.TextLength > 0 Then
            RichText.Text = Strings.Right(RichText.Text, MAXDUMPTEXT)
            RichText.SelectionStart = RichText.Text.Length
            RichText.ScrollToCaret()
        End If
        TotalValidNumber.Text = Trim(ValidNumber.ToString)
        Totalmulti3Count.Text = Trim(Multi3Count.ToString)
        MaxOddNumber.Text = Trim(OddNumberMax.ToString)
        EffectiveTreeHeight.Text = Trim(MaxPathLength.ToString)
        days1 = SpendTimeSpan.Days
        daystr1 = ""
        If days1 > 0 Then
            daystr1 = Trim(days1.ToString) & "."
        End If
        SpendTime.Text = daystr1 & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
        GoonFlag = False
        Gobutton.Text = "Go"
        If CollatzStreaming Then
            CollatzStream.Close()
            CollatzStream = Nothing
            CollatzStreaming = False
        End If
        Return
' On an error the buttons are reset and any open export is closed, so the next run can reopen the
' file.
L1:
        MsgBox("ERROR: " & ErrorToString())
        ResetFlag()
        If CollatzStreaming Then
            If CollatzStream IsNot Nothing Then
                CollatzStream.Close()
            End If
            CollatzStream = Nothing
            CollatzStreaming = False
        End If
    End Sub

    ''' <summary>
    ''' Depth-first generator for one node and its subtree. The node takes the next sequence number
    ''' from WX (its Childnumber) and is counted, shown and exported, with oya as its parent number
    ''' and pos + 1 as its sibling position. It becomes a leaf when it is a multiple of 3 or height
    ''' has reached H. Otherwise its D smallest odd predecessors are listed first and then expanded
    ''' one by one at height + 1. Returns the node's number, or 0 when stopped.
    ''' </summary>
    Private Function CollatzTreeStructure(ByVal N As BigInteger, ByVal oya As BigInteger, ByVal pos As UInt64, ByVal height As UInt64, ByVal PathOffset As UInt64) As BigInteger
        Dim NodeCSV As String = ""
        CollatzTreeStructure = 0
        If StopFlag = True Then
            Return 0
        End If
        If N = 0 Then Stop
        ' A multiple of 3 stays in the tree but can have no odd predecessors, so it is always a
        ' leaf.
        Dim VoidFlag As Boolean = (N Mod 3 = 0)
        WX += 1
        Dim Childnumber As BigInteger = WX
        ValidNumber += 1
        TotalValidNumber.Text = Trim(ValidNumber.ToString)
        ' The MAXZELKOVA row limit applies only to the Zelkova format. The root row (height 0)
        ' gets parent 0 and position 0.
        If CollatzStreaming And ValidNumber < MAXZELKOVA Then
            If (ZelkovaCheck.Checked And ValidNumber < MAXZELKOVA) Then
                If height = 0 Then
                    ExportZelkovaCsv(CollatzStream, Trim(N.ToString), 0, Childnumber, 0, 0)
                Else
                    ExportZelkovaCsv(CollatzStream, Trim(N.ToString), oya, Childnumber, 1, pos + 1)
                End If
            End If
        End If
        If NotShow.Checked = False Then
            RichText.Text = RichText.Text & N.ToString
        End If
        If CollatzStreaming And ExportCSV.Checked Then
            NodeCSV = N.ToString
        End If
        If N > OddNumberMax Then
            OddNumberMax = N
            MaxOddNumber.Text = Trim(OddNumberMax.ToString)
        End If
        If height > MaxPathLength Then
            MaxPathLength = height
            EffectiveTreeHeight.Text = Trim(MaxPathLength.ToString)
        End If
        ' Leaf case: this node's output line holds only its own number.
        If VoidFlag Or height >= H Then
            If VoidFlag Then
                Multi3Count += 1
                Totalmulti3Count.Text = Trim(Multi3Count.ToString)
                ' Counts how many nodes a full D-ary subtree below this node would still have had.
                ' Example: with D = 2 and H = 3, a multiple of 3 at height 1 loses GetMaxNumber(2,
                ' 2) - 1 = 7 - 1 = 6 descendants.
                Dim VN As BigInteger = GetMaxNumber(D, H - height) - 1
                VoidNumber += VN
                VoidNodeCount.Text = Trim(VoidNumber.ToString)
            End If
            If CollatzStreaming And ExportCSV.Checked Then
                CollatzStream.WriteLine(NodeCSV)
            End If
            If NotShow.Checked = False Then
                RichText.Text = RichText.Text & vbCrLf
                RichText.Text = Strings.Right(RichText.Text, MAXDUMPTEXT)
                RichText.SelectionStart = RichText.Text.Length
                RichText.ScrollToCaret()
            End If
            SpendTimeSpan = Now - Starttime1
            days1 = SpendTimeSpan.Days
            daystr1 = ""
            If days1 > 0 Then
                daystr1 = Trim(days1.ToString) & "."
            End If
            SpendTime.Text = daystr1 & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
            Application.DoEvents()
            Return 0
        End If
        Application.DoEvents()
        ' The children are kept so they can be recursed into after this node's whole line has been
        ' written, which keeps each CSV line to one parent followed by its children.
        Dim Nodes(D) As BigInteger
        Dim Pos1 As UInt64 = 0
        ' The first child is the smallest odd m with 3m + 1 equal to N times a power of 2. Each
        ' next child is 4m + 1, because 3(4m + 1) + 1 = 4(3m + 1) reaches the same N. Example: N =
        ' 5 gives 3, 13, 53; N = 7 gives 9, 37, 149.
        Dim child As BigInteger = (GetEven(N) - 1) / 3
        For Pos1 = 0 To D - 1
            If Pos1 > 0 Then
                child = 4 * child + 1
            End If
            Nodes(Pos1) = child
            ' ValidNumber and WX both grow by one per visited node; Stop breaks into the debugger
            ' if they ever differ.
            If ValidNumber <> WX Then
                Stop
            End If
            If NotShow.Checked = False Then
                RichText.Text = RichText.Text & vbTab & Nodes(Pos1).ToString
            End If
            If CollatzStreaming And ExportCSV.Checked Then
                NodeCSV = NodeCSV & vbTab & Nodes(Pos1).ToString
            End If
            If Nodes(Pos1) > OddNumberMax Then
                OddNumberMax = Nodes(Pos1)
                MaxOddNumber.Text = Trim(OddNumberMax.ToString)
            End If
            If ValidNumber <> WX Then
                Stop
            End If
            SpendTimeSpan = Now - Starttime1
            days1 = SpendTimeSpan.Days
            daystr1 = ""
            If days1 > 0 Then
                daystr1 = Trim(days1.ToString) & "."
            End If
            SpendTime.Text = daystr1 & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
            If NotShow.Checked = False Then
                RichText.SelectionStart = RichText.Text.Length
                RichText.ScrollToCaret()
            End If
            Application.DoEvents()
            ' A Stop click delivered by the DoEvents just above is honoured here, before any child
            ' is expanded.
            If StopFlag Then
                GoTo L0
            End If
        Next
        If CollatzStreaming And ExportCSV.Checked Then
            CollatzStream.WriteLine(NodeCSV)
        End If
        If NotShow.Checked = False Then
            RichText.Text = RichText.Text & vbCrLf
            RichText.Text = Strings.Right(RichText.Text, MAXDUMPTEXT)
            RichText.SelectionStart = RichText.Text.Length
            RichText.ScrollToCaret()
        End If
        SpendTimeSpan = Now - Starttime1
        days1 = SpendTimeSpan.Days
        daystr1 = ""
        If days1 > 0 Then
            daystr1 = Trim(days1.ToString) & "."
        End If
        SpendTime.Text = daystr1 & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
        Application.DoEvents()
        ' Each child is expanded with this node's number as its parent and its zero-based slot.
        ' StopFlag is checked after each child returns, so one Stop unwinds the whole recursion.
        For Pos1 = 0 To D - 1
            CollatzTreeStructure(Nodes(Pos1), Childnumber, Pos1, height + 1, PathOffset)
            If StopFlag Then
                GoTo L0
            End If
        Next

        If NotShow.Checked = False Then
            RichText.SelectionStart = RichText.Text.Length
            RichText.ScrollToCaret()
        End If
        Application.DoEvents()
        Return Childnumber

L0:

    End Function

    ''' <summary>
    ''' Starts one tree run from root N, using the limits prepared by Gobutton_Click, and records
    ''' the elapsed time. The WX checks guard the node-numbering state before the recursion starts.
    ''' StopFlag is cleared at the end, so a Stop that ended this run does not cancel the next one.
    ''' </summary>
    Private Function GetRegularCollatzTree() As BigInteger
        GetRegularCollatzTree = 0
        Starttime1 = Now
        Application.DoEvents()
        Gobutton.Text = "Stop"
        If WX >= MAX Then
            Stop
        End If
        If WX >= MIN Then
            MsgBox("The node array size over：WX=" & WX.ToString & " MIN=" & MIN.ToString & " MAX=" & MAX.ToString)
            Return 0
        End If
        If ValidNumber <> WX Then
            Stop
        End If
        Dim PathLength As BigInteger = GetPathLength(N)
        ' Offset is the path length of the same root, taken in Gobutton_Click, so the difference
        ' is 0 and the run proceeds for any non-negative H.
        If PathLength - Offset > H Then
            Return 0
        End If
        CollatzTreeStructure(N, 0, 0, 0, 0)
        ' Drops the text up to the first line feed, so a long dump does not begin in the middle of
        ' a node line.
        If RichText.Text.Length >= MAXDUMPTEXT Then
            Dim pos As Integer = InStr(RichText.Text, vbLf, CompareMethod.Text)
            RichText.Text = Strings.Right(RichText.Text, RichText.Text.Length - pos)
        End If
        RichText.SelectionStart = RichText.Text.Length
        RichText.ScrollToCaret()
        If ValidNumber <> WX Then
            Stop
        End If
        SpendTimeSpan = Now - Starttime1
        Dim days As Integer = SpendTimeSpan.Days
        Dim daystr As String = ""
        If days > 0 Then
            daystr = Trim(days.ToString) & "."
        End If
        SpendTime.Text = daystr & Trim(SpendTimeSpan.ToString("hh\:mm\:ss"))
        Gobutton.Text = "Go"
        StopFlag = False
        Return 0
    End Function

    ''' <summary>
    ''' Returns the pos-th smallest odd predecessor of N, counting from 1, or 0 when N is a multiple
    ''' of 3 and has none. Example: N = 5 with pos = 3 steps from 3 to 13 to 53. A pos of 0 or 1
    ''' gives the first predecessor.
    ''' </summary>
    Private Function GetNodeNumber(ByVal N As BigInteger, ByVal pos As BigInteger) As BigInteger
        GetNodeNumber = 0
        If N Mod 3 = 0 Then
            Return 0
        End If
        Dim even As BigInteger = GetEven(N)
        If even = 0 Then
            Return 0
        End If
        N = (even - 1) / 3
        Dim i As BigInteger
        For i = 1 To pos - 1
            N *= 4
            N += 1
        Next
        Return N
    End Function

    ''' <summary>
    ''' Finds the smallest N times 2^k, with k at least 1, that is one more than a multiple of 3, so
    ''' (result - 1) / 3 is N's first odd predecessor. The second condition skips a predecessor
    ''' equal to N itself, which happens only for N = 1: 4 is rejected and 16 returned, giving 5.
    ''' Example: N = 7 gives 28, so the predecessor is 9. N must not be a multiple of 3, or no such
    ''' power exists and the loop does not end.
    ''' </summary>
    Private Function GetEven(ByVal N As BigInteger) As BigInteger
        Dim NN As BigInteger = N
        Do
            NN *= 2
        Loop While ((NN - 1) Mod 3) <> 0 Or (NN - 1) / 3 = N
        GetEven = NN
    End Function

    ''' <summary>
    ''' Writes one Zelkova row: "#" and the row number kodomo, a sex marker, the name namae, fifteen
    ''' empty fields, two fixed 1 fields, hubo, "#" and the parent row oya, an empty field, and
    ''' zokugara. The marker is the female one when kodomo is a multiple of 3 and male otherwise, so
    ''' it depends on the row number, not on the number in the name. Callers pass 0 as oya for a
    ''' root. Always returns 1.
    ''' </summary>
    Function ExportZelkovaCsv(ByVal SW As StreamWriter, ByVal namae As String, ByVal oya As BigInteger, ByVal kodomo As BigInteger, ByVal hubo As BigInteger, ByVal zokugara As BigInteger) As Integer
        ExportZelkovaCsv = 0
        ' A row may not name itself as its parent; Stop breaks into the debugger in that case.
        If oya = kodomo Then
            Stop
        End If
        Dim line1 As String = ""
        Dim Kubetu As String = ",男,"
        If kodomo Mod 3 = 0 Then
            Kubetu = ",女,"
        End If
        line1 = "#" & Trim(kodomo.ToString) & Kubetu & Trim(namae) & ",,,,,,,,,,,,,,,,1,1," & Trim(hubo.ToString) & ",#" & Trim(oya.ToString) & ",," & Trim(zokugara.ToString) & ","
        ' Removes the trailing comma, so the line ends at zokugara and the last header column
        ' stays absent.
        line1 = Strings.Left(line1, Len(line1) - 1)
        SW.WriteLine(line1)
        Return 1
    End Function

    ''' <summary>
    ''' Returns the tree panel to idle: it resets both button captions, clears both flags and syncs
    ''' word wrap with the two check boxes.
    ''' </summary>
    Private Sub ResetFlag()
        On Error GoTo L0
        Me.Gobutton.Text = "Go"
        Me.CancelBut.Text = "Quit"
        Me.StopFlag = False
        Me.GoonFlag = False
        RichText.WordWrap = CheckBox1.Checked
        RichText2.WordWrap = CheckBox2.Checked
        Return
L0:
        MsgBox("ERROR: " & ErrorToString())
    End Sub

    ''' <summary>
    ''' While a tree run is active this only requests a stop; when idle, End terminates the
    ''' application at once.
    ''' </summary>
    Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelBut.Click
        If GoonFlag Then
            StopFlag = True
        Else
            End
        End If
    End Sub

    ''' <summary>
    ''' Runs GetTheSequence once for the number in OddNumber after clearing the shown statistics.
    ''' Working keeps a second click from starting another run meanwhile. On an error, any open
    ''' chain export is closed.
    ''' </summary>
    Private Sub GetSequence_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GetSequence.Click
        On Error GoTo L0
        If Not Working Then
            Working = True
            BiggestNumber = 0
            MaxDegree = 0
            TreeHeight = 0
            BigMaxDegree = 0
            BigMaxHeight = 0
            BigNumber.Text = ""
            MaxDegree2.Text = ""
            TreeHeight2.Text = ""
            MaxDegreeOdd.Text = ""
            MaxHeightOdd.Text = ""
            RichText2.Text = ""
            BranchList.Text = ""
            GetTheSequence()
        End If
        Working = False
        Return
L0:
        MsgBox("ERROR: " & ErrorToString())
        If ChainStreaming Then
            ChainStreaming = False
            ChainStream.Close()
            ChainStream = Nothing
        End If
        Working = False
    End Sub

    ''' <summary>
    ''' Walks an odd number forward to 1 and, at each step, finds which predecessor slot of its
    ''' successor the number occupies, in the numbering GetNodeNumber uses. The slots are collected
    ''' root-first in branchs, so the list is the path from 1 back to the number. Example: 3 is slot
    ''' 1 of 5, and 5 is slot 1 of 1, giving "1, 1, "; GetTheNumber turns that list back into 3.
    ''' When RunFlag is set nothing goes to the screen or a file.
    ''' </summary>
    Private Sub GetTheSequence()
        If Not Working Then
            Return
        End If
        Dim branchs As String = ""
        If Not RunFlag Then
            MaxDegree = 0
            RichText2.Text = ""
            BigMaxDegree = 0
            BiggestNumber = 0
            BigNumber.Text = ""
        End If
        TreeHeight = 0
        Dim odd As BigInteger = BigInteger.Parse(OddNumber.Text)
        If odd Mod 2 = 0 Then
            MsgBox("Input an odd number in the Odd number box!")
            Working = False
            Return
        End If
        ' The chain is exported only outside verification runs.
        If ZelkovaCheck.Checked And Not RunFlag Then
            If ChainStreaming Then
                Stop
            End If
            ChainStreaming = True
            ChainStream = New System.IO.StreamWriter(ChainFileName, False, utf16Enc)
            If ZelkovaCheck.Checked Then
                ChainStream.WriteLine(ZelkovaHeader)
            End If
        End If
        Dim Parent As BigInteger = 0
        Dim ChildOrd As BigInteger = 0
        Dim Child As BigInteger = odd
        If Not RunFlag Then
            RichText2.Text = RichText2.Text & odd.ToString
            If odd > BiggestNumber Then
                BiggestNumber = odd
                BigNumber.Text = odd.ToString
            End If
            BigMaxHeight = odd
            MaxHeightOdd.Text = BigMaxHeight.ToString
            Application.DoEvents()
        End If

        While (odd <> 1)
            TreeHeight += 1
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & vbCrLf
            End If

            Dim tempval = odd
            Dim Count As Integer = 1
            ' Peels off 4m + 1 layers: m = (odd - 1) / 4 has the same successor, and each odd m
            ' sits one slot lower among the siblings. Reaching 1 stops the peeling, because 1 is
            ' not counted as its own predecessor. Example: 53 gives 13 and then 3, so Count = 3
            ' and 53 is slot 3 of 5. 9 gives 2, which is even, so 9 stays slot 1 of 7.
            While (((odd - 1) Mod 4) = 0)
                odd = (odd - 1) >> 2
                If odd = 1 Then
                    Exit While
                End If
                If odd Mod 2 > 0 Then
                    Count += 1
                End If
            End While
            If Not RunFlag And Working Then
                If (Count > MaxDegree) Then
                    MaxDegree = Count
                    BigMaxDegree = tempval
                    MaxDegree2.Text = Trim(MaxDegree.ToString)
                    MaxDegreeOdd.Text = BigMaxDegree.ToString
                    Application.DoEvents()
                End If
            End If
            ' Because 3(4m + 1) + 1 = 4(3m + 1), stepping from the peeled value reaches the same
            ' odd successor as stepping from the original number.
            odd = 3 * odd + 1
            While (odd Mod 2 = 0)
                odd >>= 1
            End While
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & odd.ToString & " [" & Trim(Count.ToString) & "]"
                If odd > BiggestNumber Then
                    BiggestNumber = odd
                    BigNumber.Text = odd.ToString
                End If
            End If
            branchs = Trim(Count.ToString) & ", " & branchs
            ChildOrd += 1
            If ChainStreaming And Not RunFlag Then
                ' Each chain row gets the number Parent + 1 and names the next row, ChildOrd + 1,
                ' as its parent, so the rows run from the starting number up to 1.
                ExportZelkovaCsv(ChainStream, Trim(Child.ToString), ChildOrd + 1, Parent + 1, 1, 1)
            End If
            Child = odd
            Parent = ChildOrd
            If Not RunFlag Then
                RichText2.SelectionStart = RichText2.Text.Length
                RichText2.ScrollToCaret()
            End If
            Application.DoEvents()
            ' A Verify click during the DoEvents above clears Working, which ends the walk early.
            If Not Working Then
                Exit While
            End If
        End While

        ' The final row is the number 1, written with hubo and zokugara set to 0.
        If ChainStreaming And Not RunFlag Then
            ChildOrd += 1
            ExportZelkovaCsv(ChainStream, Trim(odd.ToString), ChildOrd + 1, Parent + 1, 0, 0)
        End If

        If Working Then
            MaxDegree2.Text = Trim(MaxDegree.ToString)
            If Not RunFlag Then
                TreeHeight2.Text = Trim(TreeHeight.ToString)
            End If
            If BranchCheck.Checked Then
                BranchList.Text = branchs
            End If
        End If

        If ChainStreaming And Not RunFlag Then
            ChainStreaming = False
            ChainStream.Close()
            ChainStream = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Editing the root box returns the tree panel to idle.
    ''' </summary>
    Private Sub Start_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Start.TextChanged
        ResetFlag()
    End Sub

    ''' <summary>
    ''' Runs GetTheNumber on the branch list after clearing the statistics and OddNumber, which
    ''' receives the result. On an error the number export is closed and the branch list cleared.
    ''' </summary>
    Private Sub GetNumber_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GetNumber.Click
        On Error GoTo L0
        If Not Working Then
            Working = True
            BiggestNumber = 0
            MaxDegree = 0
            TreeHeight = 0
            BigMaxDegree = 0
            BigMaxHeight = 0
            BigNumber.Text = ""
            MaxDegree2.Text = ""
            TreeHeight2.Text = ""
            MaxDegreeOdd.Text = ""
            MaxHeightOdd.Text = ""
            OddNumber.Text = ""
            RichText2.Text = ""
            GetTheNumber()
        End If
        Working = False
        Return
L0:
        MsgBox("ERROR: " & ErrorToString())
        If NumberStreaming And Not RunFlag Then
            NumberStreaming = False
            NumberStream.Close()
            NumberStream = Nothing
        End If
        BranchList.Text = ""
        Working = False
    End Sub

    ''' <summary>
    ''' Inverse of GetTheSequence: starts at 1 and, for each comma-separated slot in BranchList,
    ''' moves to that slot's predecessor through GetNodeNumber, then writes the final node to
    ''' OddNumber. Example: "1, 3" goes from 1 to 5 to 53. The walk stops at an empty token, a slot
    ''' of 0, a multiple of 3 or a failed lookup. Outside verification runs, the tokens actually
    ''' used are written back to BranchList.
    ''' </summary>
    Private Sub GetTheNumber()
        If Not Working Then
            Return
        End If
        Dim strArray As String() = Split(BranchList.Text, ",", -1, CompareMethod.Binary)
        Dim branch As BigInteger = 0
        If Not RunFlag Then
            MaxDegree = 0
            BigMaxDegree = 0
            BiggestNumber = 0
            BigNumber.Text = ""
            RichText2.Text = ""
        ElseIf Not Working Then
            Return
        End If
        TreeHeight = 0
        Dim SS As String = ""
        If strArray.Length() = 0 Then
            Working = False
            Return
        End If
        If ZelkovaCheck.Checked And Not RunFlag Then
            If NumberStreaming Then
                Stop
            End If
            NumberStreaming = True
            NumberStream = New System.IO.StreamWriter(NumberFileName, False, utf16Enc)
            If ZelkovaCheck.Checked Then
                NumberStream.WriteLine(ZelkovaHeader)
            End If
        End If
        Dim ParentOrd As BigInteger = 0
        Dim ChildOrd As BigInteger = 0
        Dim node As BigInteger = 1

        If NumberStreaming And Not RunFlag Then
            ' The root row for 1 has number 1 and parent 0. Each later row gets ChildOrd + 1 and
            ' names the previous row as its parent.
            ExportZelkovaCsv(NumberStream, Trim(node.ToString), 0, ChildOrd + 1, 0, 0)
        End If
        ChildOrd += 1
        Dim Count As BigInteger = 0
        For Each s In strArray
            If node > BiggestNumber Then
                BiggestNumber = node
                BigNumber.Text = BiggestNumber.ToString
            End If
            s = Trim(s)
            ' Blank tokens end the walk, including the one that follows the trailing ", " written
            ' by GetTheSequence.
            If s = "" Or s = vbLf Or s = vbCrLf Then
                Exit For
            End If
            Count = BigInteger.Parse(s)
            ' A new maximum slot clears BigMaxDegree, so only nodes reached through that slot are
            ' recorded below.
            If Count > MaxDegree And Working Then
                BigMaxDegree = 0
                MaxDegree = Count
                MaxDegree2.Text = Trim(MaxDegree.ToString)
            End If
            If Count = 0 Then
                Exit For
            End If
            If node Mod 3 = 0 Then
                MsgBox("N=" & node.ToString & " is muliple of 3 pos=" & branch.ToString)
                Exit For
            End If
            TreeHeight += 1
            If Not RunFlag And Working Then
                TreeHeight2.Text = Trim(TreeHeight.ToString)
            End If
            Dim nextNode As BigInteger = GetNodeNumber(node, Count)
            If nextNode = 0 Then
                MsgBox("N=" & node.ToString & " Range Overflow pos=" & branch.ToString)
                Exit For
            End If
            SS = SS & s & ", "
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & node.ToString & " [" & Trim(Count.ToString) & "]" & vbCr
                If node > BiggestNumber Then
                    BiggestNumber = node
                    BigNumber.Text = BiggestNumber.ToString
                End If
            End If
            If NumberStreaming And Not RunFlag Then
                ExportZelkovaCsv(NumberStream, Trim(nextNode.ToString), ParentOrd + 1, ChildOrd + 1, 1, 1)
            End If
            node = nextNode
            branch = Count
            ' Keeps the largest node reached by a step that used the maximum slot; on a tie the
            ' later node wins.
            If branch = MaxDegree And node >= BigMaxDegree Then
                BigMaxDegree = node
                MaxDegreeOdd.Text = BigMaxDegree.ToString
            End If
            ParentOrd = ChildOrd
            ChildOrd += 1
            If Not RunFlag Then
                RichText2.SelectionStart = RichText2.Text.Length
                RichText2.ScrollToCaret()
            End If
            ' A Verify click during the DoEvents below clears Working and ends the walk.
            If Not Working Then
                Exit For
            End If
            UpdateTreeHeight(node)
            Application.DoEvents()
        Next
        If Working Then
            UpdateTreeHeight(node)
            MaxDegree2.Text = Trim(MaxDegree.ToString)
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & node.ToString
                BranchList.Text = SS
            End If
            ' The result goes to OddNumber, where the verification run reads it back.
            OddNumber.Text = Trim(node.ToString)
        End If

        If NumberStreaming And Not RunFlag Then
            NumberStreaming = False
            NumberStream.Close()
            NumberStream = Nothing
        End If
        If node = 0 Then
            Stop
        End If
    End Sub

    ''' <summary>
    ''' Outside verification, shows the current height and node. During verification, keeps the
    ''' longest path seen over all tested numbers in MaxHeight, together with the node N at that
    ''' height, preferring the larger N when lengths are equal.
    ''' </summary>
    Sub UpdateTreeHeight(ByVal N As BigInteger)
        If Not Working Then
            Return
        End If
        If Not RunFlag Then
            TreeHeight2.Text = Trim(TreeHeight.ToString)
            BigMaxHeight = N
            MaxHeightOdd.Text = BigMaxHeight.ToString
            OddNumber.Text = Trim(N.ToString)
            If N = 0 Then
                Stop
            End If
        Else
            If TreeHeight > MaxHeight And Working Then
                BigMaxHeight = N
                MaxHeight = TreeHeight
                TreeHeight2.Text = Trim(MaxHeight.ToString)
                MaxHeightOdd.Text = N.ToString
            ElseIf TreeHeight = MaxHeight And N >= BigMaxHeight Then
                BigMaxHeight = N
                MaxHeight = TreeHeight
                TreeHeight2.Text = Trim(MaxHeight.ToString)
                MaxHeightOdd.Text = N.ToString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lists the first Degree odd predecessors of N, in the order 4m + 1 produces them, as one
    ''' tab-separated line. Each is exported as a row with parent rx, number NextOrd and sibling
    ''' position i + 1. NextOrd is ByRef, so the caller's counter advances by Degree. Returns the
    ''' child in position pos, or N itself when N is a multiple of 3 or pos lies outside 1..Degree.
    ''' Example: N = 5, Degree = 3, pos = 2 lists 3, 13, 53 and returns 13.
    ''' </summary>
    Private Function DumpSuccessors(ByVal rx As BigInteger, ByRef NextOrd As BigInteger, ByVal N As BigInteger, ByVal Degree As Integer, ByVal pos As Integer, ByVal SW As StreamWriter) As BigInteger
        Dim odd As BigInteger = N
        DumpSuccessors = 0
        If Not RunFlag Then
            RichText2.Text = RichText2.Text & N.ToString
            UpdateTreeHeight2(N)
        End If
        If N Mod 3 = 0 Then
            Return odd
        End If
        Dim even As BigInteger = GetEven(N)
        If even = 0 Then
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & vbTab & "Overflow"
            End If
            Return odd
        End If
        Dim child As BigInteger = (even - 1) / 3
        Dim i As BigInteger
        For i = 0 To Degree - 1
            If i > 0 Then
                child = 4 * child + 1
            End If
            If Not RunFlag Then
                RichText2.Text = RichText2.Text & vbTab & child.ToString
                UpdateTreeHeight2(child)
            End If
            Dim zokugara As BigInteger = i + 1
            Dim hubo As BigInteger = 1
            If (Not SW Is Nothing) Then
                ExportZelkovaCsv(SW, Trim(child.ToString), rx, NextOrd, hubo, zokugara)
            End If
            If i + 1 = pos Then
                odd = child
            End If
            NextOrd += 1
        Next
        If Not RunFlag Then
            ' At this point child holds the last and largest sibling.
            If child > BigMaxDegree Then
                BigMaxDegree = child
                MaxDegreeOdd.Text = BigMaxDegree.ToString
            End If
            RichText2.Text = RichText2.Text & vbCrLf
        End If
        Return odd
    End Function

    ''' <summary>
    ''' Follows the slot list in BranchList from 1, like GetTheNumber, but at every step lists all
    ''' MaxDegree predecessors, where MaxDegree is the largest slot in the list. The export is
    ''' therefore a tree truncated to that width along the chosen path. The first pass over the list
    ''' finds MaxDegree and refuses a list containing 0; the second walks the path through
    ''' DumpSuccessors.
    ''' </summary>
    Private Sub TrancTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TrancTree.Click
        On Error GoTo L0
        If Not Working Then
            Dim strArray As String() = Split(BranchList.Text, ",", -1, CompareMethod.Binary)
            If strArray.Length() = 0 Then
                Return
            End If
            Working = True
            Dim branch As BigInteger = 0
            Dim TruncHeight As Integer = 0
            Dim SS As String = ""
            If Not RunFlag Then
                BiggestNumber = 0
                MaxDegree = 0
                TruncHeight = 0
                BigMaxDegree = 0
                BigMaxHeight = 0
                BigNumber.Text = ""
                MaxDegree2.Text = ""
                TreeHeight2.Text = ""
                MaxDegreeOdd.Text = ""
                MaxHeightOdd.Text = ""
                RichText2.Text = ""
                OddNumber.Text = ""
            End If
            If ZelkovaCheck.Checked Then
                If TrancatedStreaming Then
                    Stop
                End If
                TrancatedStreaming = True
                TrancatedStream = New System.IO.StreamWriter(TrancatedFileName, False, utf16Enc)
                If ZelkovaCheck.Checked Then
                    TrancatedStream.WriteLine(ZelkovaHeader)
                End If
            End If
            Dim Parent As BigInteger = 0
            Dim ChildOrd As BigInteger = 0
            Dim node As BigInteger = 1
            BigMaxDegree = 0
            For Each s In strArray
                s = Trim(s)
                If s = "" Or s = vbLf Or s = vbCrLf Then
                    Exit For
                End If
                Dim Count As BigInteger = BigInteger.Parse(s)
                If Count > MaxDegree Then
                    MaxDegree = Count
                End If
                If Count = 0 Then
                    If TrancatedStreaming Then
                        TrancatedStreaming = False
                        TrancatedStream.Close()
                        TrancatedStream = Nothing
                    End If
                    Working = False
                    Return
                End If
                If Not Working Then
                    Exit For
                End If
            Next
            MaxDegree2.Text = Trim(MaxDegree.ToString)

            ' The root 1 is row 1; siblings are numbered from 2 onwards.
            ChildOrd = ChildOrd + 1
            Application.DoEvents()
            If TrancatedStreaming Then
                ExportZelkovaCsv(TrancatedStream, Trim(node.ToString), 0, ChildOrd, 0, 0)
            End If
            Parent = ChildOrd
            ChildOrd += 1
            For Each s In strArray
                s = Trim(s)
                If s = "" Or s = vbLf Or s = vbCrLf Then
                    Exit For
                End If
                Dim Count As BigInteger = BigInteger.Parse(s)
                If Count = 0 Then
                    Exit For
                End If
                If node Mod 3 = 0 Then
                    MsgBox("N=" & node.ToString & " is muliple of 3 pos=" & branch.ToString)
                    Exit For
                End If
                ' DumpSuccessors numbers the MaxDegree siblings consecutively from ChildOrd, so
                ' the chosen child gets ChildOrd + Count - 1 and becomes the next parent. Example:
                ' with MaxDegree 3 and a first slot of 2, the siblings are numbered 2, 3, 4,
                ' number 3 is picked, and the next siblings start at 5.
                Dim ChosenOrd As BigInteger = ChildOrd + Count - 1
                TruncHeight += 1
                ' Cleared for each level, so UpdateTreeHeight2 shows the largest number among this
                ' node and its siblings.
                BigMaxHeight = 0
                MaxHeightOdd.Text = ""
                TreeHeight2.Text = Trim(TruncHeight.ToString)
                Dim NN As BigInteger = DumpSuccessors(Parent, ChildOrd, node, MaxDegree, Count, TrancatedStream)
                If NN = 0 Then
                    MsgBox("N=" & node.ToString & " Range Overflow pos=" & branch.ToString)
                    Exit For
                End If
                SS = SS & s & ", "
                node = NN
                branch = Count
                Parent = ChosenOrd
                RichText2.SelectionStart = RichText2.Text.Length
                RichText2.ScrollToCaret()
                Application.DoEvents()
                If Not Working Then
                    Exit For
                End If
            Next

            If Not RunFlag Then
                RichText2.Text = RichText2.Text & node.ToString
                If node > BiggestNumber Then
                    BiggestNumber = node
                    BigNumber.Text = BiggestNumber.ToString
                End If
                BigMaxHeight = node
                MaxHeightOdd.Text = BigMaxHeight.ToString
            End If
            TreeHeight2.Text = Trim(TruncHeight.ToString)
            If TrancatedStreaming Then
                TrancatedStreaming = False
                TrancatedStream.Close()
                TrancatedStream = Nothing
            End If
            BranchList.Text = SS
            OddNumber.Text = Trim(node.ToString)
            If node = 0 Then
                Stop
            End If
        End If
        Working = False
        Return
' Resume L1 clears the error state before the cleanup, which closes the export and clears the
' branch list.
L0:
        MsgBox("ERROR: " & ErrorToString())
        Resume L1
L1:
        If TrancatedStreaming Then
            TrancatedStreaming = False
            TrancatedStream.Close()
            TrancatedStream = Nothing
        End If
        BranchList.Text = ""
        Working = False
    End Sub

    ''' <summary>
    ''' Outside verification, shows N as the current number and raises the largest-number and
    ''' per-level maximum displays when N exceeds them.
    ''' </summary>
    Private Sub UpdateTreeHeight2(ByVal N As BigInteger)
        If Not RunFlag Then
            OddNumber.Text = Trim(N.ToString)
            If N = 0 Then
                Stop
            End If
            If N > BiggestNumber Then
                BiggestNumber = N
                BigNumber.Text = BiggestNumber.ToString
            End If
            If N > BigMaxHeight Then
                BigMaxHeight = N
                MaxHeightOdd.Text = BigMaxHeight.ToString
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the round trip for 2^Pow consecutive odd numbers starting at OddNumber. For each one,
    ''' GetTheSequence writes its slot list into BranchList, and GetTheNumber must rebuild the same
    ''' number into OddNumber. A mismatch throws, and the report then says where the run stopped.
    ''' Example: start 3 with power 4 tests the 16 odd numbers from 3 to 33. RunFlag silences the
    ''' per-number display and exports, and the panel's other buttons are hidden meanwhile.
    ''' </summary>
    Private Sub VerificationTest(ByVal sender As Object, ByVal e As EventArgs) Handles Running.Click
        ' Counts invocations of this handler still on the stack; a click during the run's DoEvents
        ' re-enters it.
        Static ReQAll As Integer = 0
        ReQAll += 1
        Dim s As String
        Dim Now1 As DateTimeOffset
        Dim Start As DateTime
        Dim SpentTime As TimeSpan
        Dim days As Integer
        Dim daystr As String
        On Error GoTo L4
        ' A second click while a number is being processed stops the run. Clearing Working ends
        ' the current walk, and clearing RunFlag ends the outer loop and selects the stopped
        ' report.
        If Working Then
            Working = False
            RunFlag = False
            ReQAll -= 1
            If ReQAll > 1 Then
                Stop
            End If
            Return
        End If
        s = ""
        If OddNumber.Text = "" Then
            MsgBox("Input an odd number in the Odd number box!")
            ReQAll -= 1
            Return
        End If
        Dim Odd1 As BigInteger = BigInteger.Parse(OddNumber.Text)
        If Odd1 Mod 2 = 0 Then
            MsgBox("Input an odd number in the Odd number box!")
            ReQAll -= 1
            Return
        End If

        Now1 = DateTimeOffset.UtcNow
        Start = DateTime.Now
        SpentTime = TimeSpan.Zero
        days = 0
        daystr = ""
        Dim Pow As Integer = Val(power.Text)
        Dim Times As BigInteger = BigInteger.Pow(2, Pow)
        Dim Header As String = Me.Text & vbCrLf & "Verification Test for the Collatz Tree Structure ( " & Now1.ToString("yy/MM/dd HH:mm") & " UTC )" & vbCrLf & "Start From " & Odd1.ToString & " up to " & (Odd1 + 2 * (Times - 1)).ToString & vbCrLf & "Total odd number count: " & Times.ToString & vbCrLf
        If RunFlag Then
            Stop
            GoTo No1
        End If
        BigMaxDegree = 0
        BigMaxHeight = 0
        BiggestNumber = 0
        RunFlag = True
        Running.Text = "Stop"
        GetNumber.Visible = False
        TrancTree.Visible = False
        GetSequence.Visible = False
        Label15.Visible = False
        Copycheck = BranchCheck.Checked
        BranchCheck.Enabled = False
        RichText2.Text = Header
        ' GetTheSequence fills BranchList only when BranchCheck is checked, and GetTheNumber reads
        ' it from there, so the box is forced on and the user's choice is saved in Copycheck.
        BranchCheck.Checked = True
        BranchList.Visible = False
        MaxDegree2.Text = ""
        TreeHeight2.Text = ""
        MaxDegree = 0
        BigMaxDegree = 0
        TreeHeight = 0
        MaxHeight = 0
        Dim Progress As Double = 0
        Dim odd As BigInteger = Odd1
        Dim i As BigInteger = 0
        For i = 0 To Times - 1
            If RunFlag = False Then
                Exit For
            End If
            OddNumber.Text = odd.ToString
            If odd = 0 Then
                Stop
            End If
            Working = True
            GetTheSequence()
            GetTheNumber()
            If Not Working Then
                Exit For
            End If
            Working = False
            ' GetTheNumber leaves its rebuilt number in OddNumber.
            Dim odd2 As BigInteger = BigInteger.Parse(OddNumber.Text)
            If odd <> odd2 Then
                Throw New Exception("Verification Test failed! at " & odd.ToString & vbCrLf & "ODD1=" & odd.ToString & " <> ODD2=" & odd2.ToString)
            End If

            odd += 2
            SpentTime = DateTime.Now - Start
            ' Progress is redrawn for i = 0, 128, 256 and so on. The time left is the average time
            ' per number so far times the numbers still to test. Example: 10 seconds spent after
            ' 129 of 1024 numbers leaves 10 / 129 × 895, about 69 seconds.
            If i Mod 128 = 0 Then
                Progress = CDbl(i + 1) / CDbl(Times) * 100
                days = SpentTime.Days
                daystr = ""
                If days > 0 Then
                    daystr = Trim(days.ToString) & "."
                End If
                RichText2.Text = Header & "Progress rate: " & Progress.ToString("F") & "%" & vbCrLf & "Time spent: " & daystr & SpentTime.ToString("hh\:mm\:ss") & vbCrLf
                Dim TimeLeft As TimeSpan = TimeSpan.FromTicks(SpentTime.Ticks / CDbl(i + 1) * CDbl(Times - i - 1))
                days = SpentTime.Days
                daystr = ""
                If TimeLeft.Days > 0 Then
                    daystr = Trim(TimeLeft.Days.ToString) & "."
                End If
                RichText2.Text = RichText2.Text & "Time left: " & daystr & TimeLeft.ToString("hh\:mm\:ss") & vbCrLf
            End If
            Application.DoEvents()
        Next
' Reached at the end of the loop and, through Resume No1, after an error. i then equals Times
' after a full run, or the index of the number being tested when the run was cut short.
No1:
        SpentTime = DateTime.Now - Start
        days = SpentTime.Days
        daystr = ""
        If days > 0 Then
            daystr = Trim(days.ToString) & "."
        End If

        Progress = CDbl(i) / CDbl(Times) * 100
        RichText2.Text = Header & "Big number : " & BigNumber.Text & vbCrLf & "Max degree: " & MaxDegree.ToString & " @ " & MaxDegreeOdd.Text & vbCrLf & "Tree height: " & MaxHeight.ToString & " @ " & MaxHeightOdd.Text & vbCrLf & "Progress rate: " & Progress.ToString("F") & "%" & vbCrLf & "Time spent: " & daystr & SpentTime.ToString("hh\:mm\:ss") & vbCrLf

        ' A RunFlag that is still set means the loop ran to the end, and odd already points past
        ' the last tested number.
        If RunFlag Then
            OddNumber.Text = odd.ToString
            If odd = 0 Then
                Stop
            End If
            RichText2.Text = RichText2.Text & "Verification Test Complete !" & vbCrLf & vbCrLf
        Else
            odd = BigInteger.Parse(OddNumber.Text)
            RichText2.Text = RichText2.Text & s & "Verification Test Stoped at " & odd.ToString & vbCrLf & vbCrLf
        End If
        RichText2.Text = RichText2.Text & "Click the mail button above and send the result to us (results@collatz-research.example) !!" & vbCrLf & "If you have any additional information, use the colored textbox as a sticky note." & vbCrLf & "Thanks in advance..." & vbCrLf
        RichText2.SelectionStart = RichText2.Text.Length
        RichText2.ScrollToCaret()
        BranchList.Text = "Enter any additional information here." & vbCrLf
        RunFlag = False
        ' RichText2_TextChanged disables the send button on every text change, so the button is
        ' enabled only after the last write to RichText2.
        SendMailBut.Enabled = True
        GetNumber.Visible = True
        TrancTree.Visible = True
        Label15.Visible = True
        BranchCheck.Checked = Copycheck
        BranchCheck.Enabled = True
        BranchList.Visible = True
        GetSequence.Visible = True
        Running.Text = "Verify"
        ReQAll -= 1
        Return
' Any error, including a failed round trip, is added to the report, ends the run and resumes at
' the summary.
L4:
        MsgBox("ERROR: " & ErrorToString())
        s = s & vbCrLf & ErrorToString() & vbCrLf
        RunFlag = False
        Resume No1
    End Sub

    ''' <summary>
    ''' Keeps the two export formats mutually exclusive. Unchecking the other box raises its
    ''' handler, which then finds nothing to change.
    ''' </summary>
    Private Sub ZelkovaCheck_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ZelkovaCheck.CheckedChanged
        If ZelkovaCheck.Checked And ExportCSV.Checked Then
            ExportCSV.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Mirror of the handler above, so checking either box clears the other.
    ''' </summary>
    Private Sub ExportCSV_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ExportCSV.CheckedChanged
        If ZelkovaCheck.Checked And ExportCSV.Checked Then
            ZelkovaCheck.Checked = False
        End If
    End Sub

    Private Sub RichText2_LinkClicked(ByVal sender As Object, ByVal e As LinkClickedEventArgs) Handles RichText2.LinkClicked
        MsgBox("RichText2 LinkClicked: " & e.ToString)
    End Sub

    ''' <summary>
    ''' SendTheResult is an Async Sub, so this call returns at its first Await, and On Error sees
    ''' only errors raised before that point. Send failures are handled inside SendTheResult's own
    ''' Try.
    ''' </summary>
    Private Sub SendMailBut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SendMailBut.Click
        On Error GoTo L0
        SendTheResult()
        Return
L0:
        MsgBox("ERROR: " & ErrorToString())

    End Sub


    ''' <summary>
    ''' Any change to the report blocks sending, until a finished verification run or a failed send
    ''' enables the button again.
    ''' </summary>
    Private Sub RichText2_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RichText2.TextChanged
        SendMailBut.Enabled = False
    End Sub

    Private Sub Hide_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NotShow.CheckedChanged
        ' Assigns the result of the comparison, so the dump is visible exactly when NotShow is
        ' unchecked; hiding it also clears it.
        RichText.Visible = NotShow.Checked = False
        If NotShow.Checked Then
            RichText.Text = ""
        End If
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox1.CheckedChanged
        RichText.WordWrap = CheckBox1.Checked
    End Sub

    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CheckBox2.CheckedChanged
        RichText2.WordWrap = CheckBox2.Checked
    End Sub

    ''' <summary>
    ''' Caps the exponent at 127, so a verification run covers at most 2^127 odd numbers. Writing
    ''' the capped value raises this handler once more, with no further change.
    ''' </summary>
    Private Sub power_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles power.TextChanged
        Dim Pow As Integer = Val(power.Text)
        If Pow > 127 Then
            power.Text = "127"
        End If
    End Sub

    ''' <summary>
    ''' Mails the report in RichText2, plus any note in BranchList, as a plain-text message through
    ''' MailKit. The server and port come from the SMTP_SERVER and SMTP_PORT environment variables
    ''' when they are set, and from built-in defaults otherwise. Connect, authenticate, send and
    ''' disconnect run in order inside one Try. On failure the error is shown and appended to the
    ''' report.
    ''' </summary>
    Async Sub SendTheResult()
        Dim subject As String = "The result of the Verification Test for Collatz Tree Structure"
        Dim messagetext As String = RichText2.Text
        If BranchList.Text.Length > 0 Then
            messagetext = messagetext & vbCrLf & vbCrLf & BranchList.Text & vbCrLf
        End If
        Dim fromName As String = "Zelkova Tree Club House manager"
        Dim fromAddress As String = "info@collatz-mailer.example"
        Dim toName As String = "Collatz Research Team"
        Dim toAddress As String = "results@collatz-research.example"

        'MimeKit.MimeMessageを作成
        Dim message As MimeMessage = New MimeMessage
        '送信元
        message.From.Add(New MailboxAddress(fromName, fromAddress))
        '送信先
        message.To.Add(New MailboxAddress(toName, toAddress))
        '件名
        message.Subject = subject

        '本文を指定
        Dim body As TextPart = New TextPart(MimeKit.Text.TextFormat.Text) '書式なしテキスト
        body.Text = messagetext
        message.Body = body

        Dim smtpServer As String = If(Environment.GetEnvironmentVariable("SMTP_SERVER"), "smtp.lolipop.jp")     'ロリポップ サーバー
        ' The port string, from the environment or the default, is converted to Integer here; a
        ' non-numeric value raises an error at this line.
        Dim smtpPort As Integer = If(Environment.GetEnvironmentVariable("SMTP_PORT"), "465")    'ポート
        Dim smtpUser As String = "info@collatz-mailer.example"
        Dim smtpPass As String = "YOUR_SMTP_PASSWORD"
        'SMTPで送信(MailKit使用)
        Using client As New MailKit.Net.Smtp.SmtpClient()
            Try
                'Secure SocketLayerを使用
                Await client.ConnectAsync(smtpServer, smtpPort, MailKit.Security.SecureSocketOptions.Auto)
                Await client.AuthenticateAsync(smtpUser, smtpPass)
                Await client.SendAsync(message)
                Await client.DisconnectAsync(True)
            Catch ex As Exception
                MsgBox("ERROR: " & ex.ToString)
                RichText2.Text = RichText2.Text & vbCrLf & ex.ToString & vbCrLf & vbCrLf & "ERROR: Failed to send the result." & vbCrLf
                RichText2.SelectionStart = RichText2.Text.Length
                RichText2.ScrollToCaret()
                ' Re-enabled after the error text has been appended, because that append disables
                ' the button through RichText2_TextChanged. This lets the user retry.
                SendMailBut.Enabled = True
                Return
            End Try
        End Using
        MsgBox("The test result was sent successfully!" & vbCrLf & "We greatly appreciate your cooperation with our project.")
        RichText2.Text = RichText2.Text & vbCrLf & "Your feedback was sent to us safely. " & vbCrLf & "Thank you for your greate contribution. " & vbCrLf
        RichText2.SelectionStart = RichText2.Text.Length
        RichText2.ScrollToCaret()
        ' After a successful send the button stays disabled until a new verification run enables
        ' it.
        SendMailBut.Enabled = False
    End Sub
End Class
