''' <summary>
''' Each job of the drop box, through Form1 as the program shows it: a .cvf file written to a
''' fresh folder is dragged onto Panel1, and any message box is answered with <c>answer</c>.
''' </summary>
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance under xUnit, so every test writes into a fresh random temp
    ''' folder, which Dispose removes.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' The timer in Drop sets this result on any other open form, so Cancel or OK is chosen before
    ''' the drop.
    ''' </summary>
    Private answer As DialogResult = DialogResult.OK
    Private boxShown As Boolean

    ' Position ( i 1 1 ) and Direction ( 0 i 0 ) for i = 1 to pairs, then EngineData.
    Private Shared Function Cab(pairs As Integer) As String
        ' For example, Cab(3) yields the header, three Position/Direction pairs with i = 1, 2 and
        ' 3, then EngineData and the closing bracket.
        Dim text As String = "Tr_CabViewFile (" & vbLf
        For i = 1 To pairs
            text &= "Position ( " & i & " 1 1 )" & vbLf & "Direction ( 0 " & i & " 0 )" & vbLf
        Next
        Return text & "EngineData ( x )" & vbLf & ")" & vbLf
    End Function

    ' Drops the file name (holding text) on a shown Form1 and returns the path of its _rv.cvf.
    Private Function Drop(name As String, text As String) As String
        Directory.CreateDirectory(folder)
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, text)
        ' Every 200 ms while the form runs, the timer closes any open form other than Form1 by
        ' setting its DialogResult, and records that a box appeared.
        Using form As New Form1(), timer As New Timer With {.Interval = 200}
            AddHandler timer.Tick, Sub()
                                       For Each box In Application.OpenForms.Cast(Of Form)().ToArray()
                                           If box IsNot form Then box.DialogResult = answer : boxShown = True
                                       Next
                                   End Sub
            form.Show()
            timer.Start()
            ' One args object serves both calls, so the Effect that DragEnter sets can be checked
            ' before the drop.
            Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, {file}), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
            Raise(form.Controls("Panel1"), "OnDragEnter", e)
            Assert.Equal(DragDropEffects.All, e.Effect)
            Raise(form.Controls("Panel1"), "OnDragDrop", e)
        End Using
        ' For example, "CAB.CVF" maps to "CAB_rv.cvf", keeping the name's case and replacing the
        ' extension.
        Return Path.Combine(folder, Path.GetFileNameWithoutExtension(name) & "_rv.cvf")
    End Function

    Private Shared Sub Raise(panel As Control, method As String, e As DragEventArgs)
        ' The protected handlers are reached by reflection, so an exception thrown inside them
        ' arrives wrapped in TargetInvocationException.
        GetType(Control).GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(panel, {e})
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub Start_shows_the_window_with_its_icon()
        Using form As New Form1()
            form.Show()
            Assert.True(form.Visible)
            ' Loading the icon is checked by its 16-pixel width.
            Assert.Equal(16, form.Icon.Width)
        End Using
    End Sub

    <Fact>
    Public Sub Convert_turns_the_cab_round_before_EngineData_and_copies_the_rest()
        Dim output = Drop("cab.cvf", String.Join(vbCrLf,
            "Tr_CabViewFile (", "	CabViewFile ( a.ace )",
            "	Position ( 0.5   2.1  3 )", "	Direction (  1 10 2 )",
            "	Position ( -1 2 -4.5 )", "	Direction ( 0 -20 0 )",
            "	Position ( 1 2 3 )", "	Direction ( 0 0 0 )",
            "	EngineData ( x )", "	Position ( 1 2 3 )", ")"))
        ' The first two bytes FF FE are the UTF-16 little-endian byte order mark.
        Assert.Equal({&HFF, &HFE}, IO.File.ReadAllBytes(output).Take(2).Select(Function(b) CInt(b)))
        ' Before EngineData, x and z are negated and y kept, so (0.5 2.1 3) becomes (-0.5 2.1 -3).
        ' The second Direction value moves 180 away from zero, so 10 becomes 190, -20 becomes -200
        ' and 0 becomes 180. Spacing is collapsed to single spaces, while lines after EngineData
        ' are copied unchanged.
        Assert.Equal({"Tr_CabViewFile (", "	CabViewFile ( a.ace )",
            "	Position ( -0.5 2.1 -3 )", "	Direction ( 1 190 2 )",
            "	Position ( 1 2 4.5 )", "	Direction ( 0 -200 0 )",
            "	Position ( -1 2 -3 )", "	Direction ( 0 180 0 )",
            "	EngineData ( x )", "	Position ( 1 2 3 )", ")"}, IO.File.ReadAllLines(output))
        ' A number that can't be read stops the drop, but both files are closed and the lines before it kept.
        Assert.Throws(Of TargetInvocationException)(Function() Drop("bad.cvf", "Tr_CabViewFile (" & vbLf & "Position ( a 1 1 )"))
        Assert.Equal({"Tr_CabViewFile ("}, IO.File.ReadAllLines(Path.Combine(folder, "bad_rv.cvf")))
    End Sub

    <Fact>
    Public Sub Refuse_a_file_that_is_not_cvf()
        Drop("cab.txt", Cab(3))
        ' Only the dropped file remains, so no _rv.cvf was written.
        Assert.Equal({"cab.txt"}, Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)))
    End Sub

    <Fact>
    Public Sub Overwrite_only_when_the_user_says_OK()
        Directory.CreateDirectory(folder)
        Dim output = Path.Combine(folder, "CAB_rv.cvf")
        IO.File.WriteAllText(output, "old")
        ' With Cancel, the overwrite prompt leaves the old content in place, and OK then replaces
        ' it.
        answer = DialogResult.Cancel
        Drop("CAB.CVF", Cab(3))
        Assert.True(boxShown)
        Assert.Equal("old", IO.File.ReadAllText(output))
        answer = DialogResult.OK
        Drop("CAB.CVF", Cab(3))
        Assert.Contains("Position ( -1 1 -1 )", IO.File.ReadAllLines(output))
    End Sub

    <Fact>
    Public Sub Warn_keeps_six_lines_of_twelve_and_asks_about_an_unusual_count()
        ' Twelve Position/Direction lines are cut to the first six without a prompt, which gives i
        ' = 1 to 3 turned round.
        Dim output = Drop("twelve.cvf", Cab(6))
        Assert.False(boxShown)
        Assert.Equal({"Tr_CabViewFile (",
            "Position ( -1 1 -1 )", "Direction ( 0 181 0 )", "Position ( -2 1 -1 )", "Direction ( 0 182 0 )",
            "Position ( -3 1 -1 )", "Direction ( 0 183 0 )", "EngineData ( x )", ")"}, IO.File.ReadAllLines(output))
        ' Four lines is an unusual count, so a box appears, and after OK all four lines are kept,
        ' seven in all.
        output = Drop("four.cvf", Cab(2))
        Assert.True(boxShown)
        Assert.Equal(7, IO.File.ReadAllLines(output).Length)
    End Sub

End Class
