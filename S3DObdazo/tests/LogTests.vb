''' <summary>
''' Checks the log form and its helpers: Output filters by level and debug mode, the list sorts by
''' each column, and the detail line and save paths work. The parsing of level names and debug
''' ranges is checked with sample inputs. The integer config reader falls back to its default for an
''' out-of-range value.
''' </summary>
Public Class LogTests

    <Fact>
    Public Sub Log_ShowsOnStatusBarDoubleClick_SortsByColumnAndSaves()
        LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        ' The two messages go in reverse alphabetical order, so sorting on column 5 must reorder
        ' them ahead of the start line.
        gFrmLog.Output("b second", FrmLog.ErrorStates.ES_Error)
        gFrmLog.Output("a first", FrmLog.ErrorStates.ES_Warning)
        Dim texts As New List(Of String)
        Dim sLine As String = Nothing, sDate As String = Nothing
        ' The Errors.log file is deleted first so that its absence later shows that Cancel in the
        ' save dialog wrote nothing.
        File.Delete("Errors.log")
        WhenShown("FrmLog", Sub(f)
                                Dim lst As ListView = CType(f, FrmLog).lstLog
                                Run(f, "ColumnClick", lst, New ColumnClickEventArgs(5))
                                texts.AddRange(lst.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(5).Text))
                                lst.Items(0).Selected = True
                                sDate = lst.Items(0).Text
                                sLine = CType(f, FrmLog).txtActualLine.Text
                                ' The save dialog is answered with Cancel before Save is clicked,
                                ' since clicking opens it.
                                WhenShown("DialogForm", Sub(d) d.DialogResult = DialogResult.Cancel)
                                CType(f, FrmLog).btnSave.PerformClick()
                                CType(f, FrmLog).btnCancel.PerformClick()
                            End Sub)
        Run(oForm, "StatusStrip1_MouseDoubleClick", oForm.StatusStrip1, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))

        Assert.True(oForm.Enabled)
        Assert.Equal("a first", texts(0))
        Assert.Equal("b second", texts(1))
        Assert.StartsWith("Start Logging", texts(2))
        ' The detail line shows the date once, and Cancel in the save dialog writes no file.
        Assert.StartsWith(sDate & vbTab, sLine)
        Assert.DoesNotContain(sDate, sLine.Substring(1))
        Assert.False(File.Exists("Errors.log"))
        Dim sFile As String = Path.GetTempFileName
        Assert.True(gFrmLog.SaveToFile(sFile))
        Assert.Contains(File.ReadAllLines(sFile), Function(l) l.Contains("Error: ") AndAlso l.EndsWith("b second"))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub Log_WithAnEmptyAndALongMessage_SortsByEveryColumn()
        Dim oLog As New FrmLog
        ' An empty message and a 600-character message are the edge cases each column's sort must
        ' handle.
        oLog.Output("", FrmLog.ErrorStates.ES_Error)
        oLog.Output(New String("x"c, 600), FrmLog.ErrorStates.ES_Error)
        For iCol As Integer = 0 To 5
            Run(oLog, "ColumnClick", oLog.lstLog, New ColumnClickEventArgs(iCol))
        Next

        ' The long message takes rows of 259, 259 and 82 characters.
        Assert.Equal(5, oLog.lstLog.Items.Count)
        Assert.All(oLog.lstLog.Items.Cast(Of ListViewItem), Sub(i) Assert.Equal(6, i.SubItems.Count))
    End Sub

    <Fact>
    Public Sub Output_DropsMessagesAboveTheLevelAndDebugMessagesOutsideTheDebugMode()
        Dim oLog As New FrmLog
        oLog.Output("shown", FrmLog.ErrorStates.ES_Logfile)
        ' At the default level, ES_Logfile is shown and ES_Debug is dropped.
        oLog.Output("too low", FrmLog.ErrorStates.ES_Debug)
        ' "a-c" expands to "abc", so the message tagged "b" is shown and the one tagged "x" is
        ' dropped, even at the ES_Error level.
        oLog.DebugMode = "a-c"
        oLog.Output("debug b", FrmLog.ErrorStates.ES_Error, "b")
        oLog.Output("debug x", FrmLog.ErrorStates.ES_Error, "x")
        ' Once the level is "error", warnings are dropped; only "debug b" is counted as an error,
        ' because the dropped "x" message does not count.
        oLog.ErrorLevel = "error"
        oLog.Output("warning", FrmLog.ErrorStates.ES_Warning)

        Dim texts = oLog.lstLog.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(5).Text).ToList
        ' Skip(1) passes over the row the log holds from the start.
        Assert.Equal({"shown", "debug b"}, texts.Skip(1))
        Assert.Equal(1, oLog.ErrorMessages(FrmLog.ErrorStates.ES_Error))
    End Sub

    <Theory>
    <InlineData("warn", FrmLog.ErrorStates.ES_Warning)>
    <InlineData("WAR", FrmLog.ErrorStates.ES_Warning)>
    <InlineData("logging", FrmLog.ErrorStates.ES_Logfile)>
    <InlineData("32", FrmLog.ErrorStates.ES_Error)>
    <InlineData("xx", FrmLog.ErrorStates.ES_Tracking)>
    Public Sub ErrorLevelNumber_ReadsNamesFragmentsAndNumbers(ByVal sName As String, ByVal expected As FrmLog.ErrorStates)
        ' Names match by fragment and ignore case ("WAR" gives ES_Warning), numbers are read as
        ' levels, and an unknown name such as "xx" gives ES_Tracking.
        Assert.Equal(expected, FrmLog.ErrorLevelNumber(sName))
    End Sub

    <Theory>
    <InlineData("A-CX", "ABCX")>
    <InlineData("d-a", "da")>
    <InlineData("x-", "x")>
    <InlineData("-ab", "ab")>
    Public Sub ExpandDebugMode_ExpandsRanges(ByVal sIn As String, ByVal expected As String)
        ' An ascending range is filled in ("A-C" gives "ABC"); a descending range keeps only its
        ' ends, and a hyphen at either end is dropped.
        Assert.Equal(expected, FrmLog.expandDebugMode(sIn))
    End Sub

    <Fact>
    Public Sub GetInteger_FallsBackToTheDefaultOutsideTheRange()
        ConfigureHelper.StoreInteger("ObdazoTest", "Width", 120000)
        ' 120000 is out of the accepted range, so the default 300 comes back; 450 is inside the
        ' range and is returned as stored.
        Assert.Equal(300, ConfigureHelper.GetInteger("ObdazoTest", "Width", 300))
        ConfigureHelper.StoreInteger("ObdazoTest", "Width", 450)
        Assert.Equal(450, ConfigureHelper.GetInteger("ObdazoTest", "Width", 300))
    End Sub
End Class
