' Drives the program's own Form1 as a user does: it finds controls by name, types into boxes,
' clicks buttons and closes the message boxes that the program opens.
Imports System.IO
Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public MustInherit Class FormTest
    Implements IDisposable

    Protected ReadOnly Form As WinFormsApp1.Form1
    ' A Desktop folder of the test's own, where the exports go; Mono takes it from
    ' XDG_DESKTOP_DIR before HOME, which it reads only once.
    Protected ReadOnly Desktop As String
    ' The texts of the message boxes closed so far, in order.
    Protected ReadOnly Messages As New List(Of String)
    ' Closes each message box soon after it opens, inside the box's own message loop.
    Private ReadOnly Closer As New Timer With {.Interval = 50}

    Sub New()
        Desktop = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Desktop")
        Directory.CreateDirectory(Desktop)
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Desktop)
        Form = New WinFormsApp1.Form1()
        Form.Show()
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()
        Application.DoEvents()
    End Sub

    Protected Function Ctl(Of T As Control)(ByVal name As String) As T
        Return CType(Form.Controls.Find(name, True)(0), T)
    End Function

    Protected Property Box(ByVal name As String) As String
        Get
            Return Ctl(Of Control)(name).Text
        End Get
        Set(ByVal value As String)
            Ctl(Of Control)(name).Text = value
            Application.DoEvents()
        End Set
    End Property

    Protected Sub Check(ByVal name As String, ByVal value As Boolean)
        Ctl(Of CheckBox)(name).Checked = value
    End Sub

    ' The lines of a log box, without their line ends.
    Protected Function LogLines(ByVal name As String) As String()
        Return Box(name).Replace(vbCr, vbLf).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    ' Clicks a button on the tab that holds it.
    Protected Sub Click(ByVal name As String)
        Dim button As Button = Ctl(Of Button)(name)
        Dim page As Control = button.Parent
        While Not TypeOf page Is TabPage
            page = page.Parent
        End While
        Ctl(Of TabControl)("TabControl1").SelectedTab = CType(page, TabPage)
        button.PerformClick()
        Application.DoEvents()
    End Sub

    ' Runs the action once, after the given time, from inside whatever the form is doing then.
    Protected Sub Later(ByVal milliseconds As Integer, ByVal action As Action)
        Dim once As New Timer With {.Interval = milliseconds}
        AddHandler once.Tick, Sub()
                                  once.Dispose()
                                  action()
                              End Sub
        once.Start()
    End Sub

    ' Lets the form work until the condition holds, for 30 s at the most.
    Protected Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim deadline As DateTime = DateTime.Now.AddSeconds(30)
        While Not condition() And DateTime.Now < deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Private Sub CloseMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        For Each open As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If open IsNot Form Then
                Dim text As FieldInfo = open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Messages.Add(If(text Is Nothing, open.Text, CStr(text.GetValue(open))))
                open.Close()
            End If
        Next
    End Sub

    Protected Function ReadExport(ByVal file As String) As String()
        Dim bytes As Byte() = IO.File.ReadAllBytes(Path.Combine(Desktop, file))
        Assert.Equal({&HFF, &HFE}, bytes.Take(2).Select(Function(b) CInt(b)))
        Return IO.File.ReadAllLines(Path.Combine(Desktop, file), Text.Encoding.Unicode)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Closer.Dispose()
        Form.Close()
        Form.Dispose()
    End Sub
End Class
