''' <summary>
''' The panel's jobs, through Main as the program opens it beside the host's stand-in, which
''' starts from the sample session (DOOR shared, WINDOW normal, active cell DOOR, scale 2 2 1).
''' </summary>
Public Class MainTests
    Implements IDisposable

    Private ReadOnly Output As New IO.StringWriter
    ''' <summary>
    ''' Reload in the constructor brings these shared settings back to their stored values, so
    ''' choices one test writes do not leak into the next.
    ''' </summary>
    Private ReadOnly Saved As PD_CellRotateTrim.My.MySettings = PD_CellRotateTrim.My.MySettings.Default
    Private Panel As Main

    Public Sub New()
        ' Clearing Host.Current makes the next New Application start a fresh host from
        ' session.txt; otherwise cells, model elements and the running command from an earlier
        ' test would carry over.
        Environment.SetEnvironmentVariable("MSTN_SESSION", IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "session.txt"))
        Host.Current = Nothing
        Saved.Reload()
        ' Must come before Open, because the panel's start already makes the host print.
        Console.SetOut(Output)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Panel?.Dispose()
        ' Puts a fresh auto-flushing writer on standard output back in place of the capture.
        Console.SetOut(New IO.StreamWriter(Console.OpenStandardOutput()) With {.AutoFlush = True})
    End Sub

    Private Sub Open()
        Panel = New Main
        Panel.Show()
    End Sub

    ''' <summary>
    ''' Invokes Control's protected On... method by name through reflection, firing the event as
    ''' user input would; the name must exist on Control.
    ''' </summary>
    Private Shared Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, New Object() {args})
    End Sub

    <Fact>
    Public Sub StartShowsTheActiveCellAndScaleAndRestoresTheSavedChoices()
        ' Set before Open so that the panel reads these saved choices while it starts.
        Saved.MirrorType = "垂直"
        Saved.RenkeiEnd = True
        Saved.OptionExpand = False
        Saved.MainLocation = New Point(120, 80)
        Open()
        Assert.True(Panel.TopMost)
        Assert.Equal(New Point(120, 80), Panel.Location)
        Assert.Equal("DOOR", Panel.txtCellName.Text)
        ' The session's scale 2 2 1 is expected with six decimals.
        Assert.Equal({"2.000000", "2.000000", "1.000000"}, {Panel.txtScaleX.Text, Panel.txtScaleY.Text, Panel.txtScaleZ.Text})
        Assert.Equal("垂直", Panel.cboMirror.Text)
        Assert.True(Panel.cmiRenkeiEnd.Checked)
        Assert.False(Panel.panelOption.Visible)
    End Sub

    <Fact>
    Public Sub MouseEnterFollowsTheHostButLeavesAFocusedScaleBoxAlone()
        Open()
        ' Run changes the host directly; the panel should only catch up on the next mouse enter.
        Host.Current.Run("activecell WINDOW")
        Host.Current.Run("scale 3 3 3")
        Raise(Panel, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal("WINDOW", Panel.txtCellName.Text)
        Assert.Equal("3.000000", Panel.txtScaleZ.Text)

        ' With a scale box focused, the cell name still follows the host but the scale boxes keep
        ' 3 although the host now holds 4.
        Panel.txtScaleY.Focus()
        Host.Current.Run("activecell DOOR")
        Host.Current.Run("scale 4 4 4")
        Raise(Panel, "OnMouseEnter", EventArgs.Empty)
        Assert.Equal("DOOR", Panel.txtCellName.Text)
        Assert.Equal("3.000000", Panel.txtScaleZ.Text)
    End Sub

    <Fact>
    Public Sub ScaleBoxesApplyNumbersOnEnterOrLeaveAndRefuseOtherText()
        Open()
        Panel.txtScaleX.Text = "4"
        ' The setter prints the applied scale: X becomes 4 while Y and Z keep the session's 2 and
        ' 1.
        Raise(Panel.txtScaleX, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        Assert.Contains("scale: 4 2 1", Output.ToString())
        Assert.Equal("4.000000", Panel.txtScaleX.Text)

        ' Snapshot of the output: text that is not a number must print nothing, and the box goes
        ' back to 1.000000.
        Dim printed As String = Output.ToString()
        Panel.txtScaleZ.Text = "abc"
        Raise(Panel.txtScaleZ, "OnLeave", EventArgs.Empty)
        Assert.Equal(printed, Output.ToString())
        Assert.Equal("1.000000", Panel.txtScaleZ.Text)
    End Sub

    <Fact>
    Public Sub AllScaleToggleFillsAllThreeBoxes()
        Open()
        ' Checking spreads X (2) over all three, and a later edit of Y (5) spreads the same way.
        Panel.chkAllScale.Checked = True
        Assert.Contains("scale: 2 2 2", Output.ToString())
        Panel.txtScaleY.Text = "5"
        Raise(Panel.txtScaleY, "OnLeave", EventArgs.Empty)
        Assert.Contains("scale: 5 5 5", Output.ToString())
        Assert.Equal("5.000000", Panel.txtScaleX.Text)
    End Sub

    <Fact>
    Public Sub ExpandButtonHidesAndShowsTheScalePanelAndSavesTheState()
        Open()
        Panel.btnExpand.PerformClick()
        Assert.False(Panel.panelOption.Visible)
        ' The collapsed panel is expected to be 90 high; expanding again expects the saved
        ' MainSize.
        Assert.Equal(90, Panel.Height)
        Assert.False(Saved.OptionExpand)
        Panel.btnExpand.PerformClick()
        Assert.True(Panel.panelOption.Visible)
        Assert.Equal(Saved.MainSize, Panel.Size)
    End Sub

    <Fact>
    Public Sub LinkEndIsSavedAndWhenOffTheUnloadLeavesThePanelOpen()
        Open()
        Panel.cmiRenkeiEnd.PerformClick()
        Assert.True(Saved.RenkeiEnd)
        Panel.cmiRenkeiEnd.PerformClick()
        Assert.False(Saved.RenkeiEnd)
        ' Raises Unload on every Application; with the link turned off the panel should stay
        ' visible.
        Host.Current.Run("unload a.dgn")
        Assert.True(Panel.Visible)
    End Sub

    <Fact>
    Public Sub RefreshRepaintsThePanel()
        Open()
        Dim painted As Integer = 0
        AddHandler Panel.Paint, Sub(sender, e) painted += 1
        Panel.cmiRefresh.PerformClick()
        Assert.True(painted > 0)
    End Sub

    ''' <summary>
    ''' Clicks Execute, feeds each session line to the host in turn, and returns every output line
    ''' printed since the test began.
    ''' </summary>
    Private Function Place(ByVal ParamArray lines() As String) As String()
        Panel.btnExecute.PerformClick()
        For Each line As String In lines
            Host.Current.Run(line)
        Next
        Return Output.ToString().Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub PlacesTheSharedActiveCellTurnedAboutThePickThenStartsOver()
        Open()
        Dim printed() As String = Place("point 50 0", "move 50 10", "point 50 10")
        ' With scale 2 each axis end lies 2 from the origin (50, 0): the x-axis end below it at
        ' (50, -2), the y-axis end to its right at (52, 0).
        Assert.Contains("redraw msdDrawingModeTemporary: shared cell DOOR (50.000, 0.000) (50.000, -2.000) (52.000, 0.000)", printed)
        ' The added line is expected third from the end, with a prompt as the very last line,
        ' showing that the locate starts over.
        Assert.Equal("added: shared cell DOOR (50.000, 0.000) (50.000, -2.000) (52.000, 0.000)", printed(printed.Length - 3))
        Assert.StartsWith("prompt: ", printed(printed.Length - 1))
    End Sub

    <Fact>
    Public Sub PlacesANormalCellWhenTheLibraryHoldsItSo()
        Open()
        Host.Current.Run("activecell WINDOW")
        Raise(Panel, "OnMouseEnter", EventArgs.Empty)
        ' WINDOW is not shared, so a plain cell is expected, its axis ends at (52, 0) and (50, 2).
        Assert.Contains("added: cell WINDOW (50.000, 0.000) (52.000, 0.000) (50.000, 2.000)", Place("point 50 0", "point 40 0"))
    End Sub

    <Theory>
    <InlineData("水平", "added: shared cell DOOR (50.000, 0.000) (50.000, -2.000) (48.000, 0.000)")>
    <InlineData("垂直", "added: shared cell DOOR (50.000, 0.000) (50.000, 2.000) (52.000, 0.000)")>
    Public Sub MirrorsAboutTheLineThroughThePickBeforeTurning(ByVal choice As String, ByVal added As String)
        Open()
        Panel.cboMirror.Text = choice
        Assert.Equal(choice, Saved.MirrorType)
        ' Against the unmirrored (50, -2) (52, 0), 水平 moves the y-axis end to 48 and 垂直 moves the
        ' x-axis end to +2.
        Assert.Contains(added, Place("point 50 0", "point 50 10"))
    End Sub

    <Fact>
    Public Sub AResetOrAPickOnNothingStartsTheLocateAgain()
        Open()
        ' The reset and the pick at (50, 30), which should find nothing, each restart the locate,
        ' so prompts are counted rather than matched.
        Dim printed() As String = Place("point 50 0", "reset", "point 50 30", "point 20 0", "point 20 10")
        Assert.Equal(4, Array.FindAll(printed, Function(line) line.StartsWith("prompt: ")).Length)
        Assert.Contains("added: shared cell DOOR (20.000, 0.000) (20.000, -2.000) (22.000, 0.000)", printed)
    End Sub

    <Fact>
    Public Sub TheManualLiesBesideTheProgram()
        ' The help button starts Torisetsu.pdf from the program's folder. Mono's shell start never
        ' hands a document to the desktop's opener, so the test stops at the file.
        Assert.True(IO.File.Exists(IO.Path.Combine(IO.Path.GetDirectoryName(New Uri(GetType(Main).Assembly.CodeBase).LocalPath), "Torisetsu.pdf")))
    End Sub
End Class
