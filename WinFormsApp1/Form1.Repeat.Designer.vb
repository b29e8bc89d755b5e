<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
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
