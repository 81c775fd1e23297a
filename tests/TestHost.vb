' Test helper: starts the program as a user does (the host's start on a fresh copy of the shipped
' workbook, the trial started from the licence form), enters the sample project
' and presses the floating menu buttons.
Imports System.IO
Imports System.Reflection
Imports NetOffice.ExcelApi
Imports StandIn.Host

Public Module TestHost

    Public ReadOnly Property OutputDir As String = AppDomain.CurrentDomain.BaseDirectory

    ' A fresh copy of src/EVMtool_intl.xlsx in the temp folder.
    Public Function NewCopy() As String
        Dim target = Path.Combine(Path.GetTempPath(), "evm_" & Guid.NewGuid().ToString("N") & ".xlsx")
        File.Copy(Path.Combine(OutputDir, "EVMtool_intl.xlsx"), target)
        Return target
    End Function

    Public Function Open(path As String) As HostSession
        Return HostStart.Open(path, IO.Path.Combine(OutputDir, "EVMtool_intl.dll"))
    End Function

    ' Opens a fresh copy: Cancel on the licence form starts the 30-day trial.
    Public Function StartTrial(Optional path As String = Nothing) As HostSession
        Using d As New UserDialogs()
            d.Answer("LicenseForm", "Cancel").Answer("30", "OK").Answer("EVMtool Start", "OK")
            Dim s = Open(If(path, NewCopy()))
            d.AssertDone()
            Return s
        End Using
    End Function

    ' Closes the window answering the save prompt (No keeps the file as it was).
    Public Sub Finish(s As HostSession, Optional answer As String = "No")
        If s Is Nothing OrElse s.IsClosed Then Return
        Using d As New UserDialogs()
            d.Answer(IO.Path.GetFileName(s.Workbook.FullName), answer)
            s.Close()
        End Using
    End Sub

    Public Function Sheet(s As HostSession, name As String) As Worksheet
        Return CType(s.Workbook.Sheets(name), Worksheet)
    End Function

    Public Function Cell(s As HostSession, sheetName As String, address As String) As Object
        Return Sheet(s, sheetName).Range(address).Value
    End Function

    ' The sample project: two resources, a project with tasks A and B, status date
    ' 2024-04-10. Locked cells are entered with protection lifted.
    Public Sub EnterSampleProject(s As HostSession)
        Dim bs = Sheet(s, "Base")
        bs.Unprotect()
        bs.Range("C13").Value = "Alice" : bs.Range("C14").Value = "Bob"
        bs.Protect()
        Dim w = Sheet(s, "WBS")
        w.Unprotect()
        w.Range("G7").Value = "Project X" : w.Range("P7").Value = #4/1/2024# : w.Range("Q7").Value = #4/26/2024#
        w.Range("G9").Value = "Task A" : w.Range("P9").Value = #4/1/2024# : w.Range("Q9").Value = #4/12/2024# : w.Range("R9").Value = 10
        w.Range("J9").Value = 1 : w.Range("K9").Value = "Alice" : w.Range("L9").Value = #4/1/2024# : w.Range("M9").Value = #4/12/2024# : w.Range("N9").Value = 10
        w.Range("P10").Value = #4/1/2024# : w.Range("R10").Value = 9 : w.Range("S10").Value = 0.7
        w.Range("A9:S10").Copy(w.Range("A11"))
        w.Range("G11").Value = "Task B" : w.Range("P11").Value = #4/15/2024# : w.Range("Q11").Value = #4/26/2024# : w.Range("R11").Value = 20
        w.Range("J11").Value = 1 : w.Range("K11").Value = "Bob" : w.Range("L11").Value = #4/15/2024# : w.Range("M11").Value = #4/26/2024# : w.Range("N11").Value = 20
        w.Range("P12:S12").ClearContents()
        w.Range("CnfDate").Value = #4/10/2024#
        w.Protect()
    End Sub

    ' The sample project after one Set WBS, its rebuilt-calendar message answered.
    Public Function StartSampleProjectAfterSetWbs() As HostSession
        Dim s = StartTrial()
        EnterSampleProject(s)
        SetWbs(s, "have been rebuilt", "OK").AssertDone()
        Return s
    End Function

    Public Function OpenForm(typeName As String) As Form
        Return System.Windows.Forms.Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.GetType().Name = typeName)
    End Function

    ' Lets the windows run until cond holds or the time (ms) is up.
    Public Sub WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 3000)
        Dim sw = Diagnostics.Stopwatch.StartNew()
        Do Until cond() OrElse sw.ElapsedMilliseconds > ms
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ' Presses a control of a floating menu form (e.g. "MenuOfWbsSheetMainForm", "Button1").
    Public Sub Press(formType As String, controlName As String)
        Dim f = OpenForm(formType)
        Dim c = f.Controls.Find(controlName, True).First()
        If TypeOf c Is Button Then CType(c, Button).PerformClick() Else c.Focus()
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ' Chooses an item of a menu form's combo box as the user does.
    Public Sub Choose(formType As String, comboName As String, index As Integer)
        Dim cb = CType(OpenForm(formType).Controls.Find(comboName, True).First(), ComboBox)
        cb.SelectedIndex = index
        ' A user's choice also commits it (SelectionChangeCommitted), which setting the index doesn't.
        CallPrivate(cb, "OnSelectionChangeCommitted", EventArgs.Empty)
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ' Set WBS: the WBS main menu's first button, answering the dialogs given.
    Public Function SetWbs(s As HostSession, ParamArray answers As String()) As UserDialogs
        s.ActivateSheet("WBS")
        Dim d As New UserDialogs()
        For i = 0 To answers.Length - 1 Step 2
            d.Answer(answers(i), answers(i + 1))
        Next
        Press("MenuOfWbsSheetMainForm", "Button1")
        d.Dispose()
        Return d
    End Function

    ' The window's grid cell that shows a cell (address like "F11") of the active sheet.
    Public Function GridCell(s As HostSession, address As String) As DataGridViewCell
        Dim g = s.Window.Controls.OfType(Of DataGridView)().Single()
        Dim letters = address.TrimEnd("0123456789".ToCharArray())
        Dim col = g.Columns.Cast(Of DataGridViewColumn)().Single(Function(c) c.HeaderText = letters)
        Dim row = g.Rows.Cast(Of DataGridViewRow)().Single(Function(r) CStr(r.HeaderCell.Value) = address.Substring(letters.Length))
        Return g(col.Index, row.Index)
    End Function

    ' What the window shows in a cell once the program is idle again (Mono's DoEvents raises no Idle).
    Public Function Shown(s As HostSession, address As String) As String
        System.Windows.Forms.Application.RaiseIdle(EventArgs.Empty)
        Return CStr(GridCell(s, address).Value)
    End Function

    ' A key message (&H100 down, &H101 up, &H102 character) through the message loop to the window
    ' that holds Mono's keyboard focus, as a typed key goes. The program's loop lets that control
    ' pre-process it first (dialog keys such as Enter), which Mono's DoEvents doesn't.
    Public Sub PostKey(message As Integer, key As Integer)
        Dim swf = GetType(Form).Assembly
        Dim msg = swf.GetType("System.Windows.Forms.Msg")
        Dim post = swf.GetType("System.Windows.Forms.XplatUI").GetMethod("PostMessage", BindingFlags.NonPublic Or BindingFlags.Static, Nothing, {GetType(IntPtr), msg, GetType(IntPtr), GetType(IntPtr)}, Nothing)
        Dim focus = CType(swf.GetType("System.Windows.Forms.XplatUIX11").GetField("FocusWindow", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), IntPtr)
        Dim m = System.Windows.Forms.Message.Create(focus, message, New IntPtr(key), IntPtr.Zero), c = Control.FromHandle(focus)
        If c Is Nothing OrElse c.PreProcessControlMessage(m) <> PreProcessControlState.MessageProcessed Then post.Invoke(Nothing, {focus, [Enum].ToObject(msg, message), New IntPtr(key), IntPtr.Zero})
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ' Calls a private member of a first-commit class, for the few paths only the program reaches.
    Public Function CallPrivate(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).Invoke(target, args)
    End Function

End Module
