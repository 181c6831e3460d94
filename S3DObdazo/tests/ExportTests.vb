Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

Public Class ExportTests

    ''' <summary>
    ''' Answers the next Select System dialog with the system at sPath, or cancels it.
    ''' </summary>
    Friend Shared Sub ChooseSystem(ByVal sPath As String)
        ' The callback given to WhenShown answers the "SelectSystem" dialog: a Nothing path clicks
        ' Cancel, any other path is set on the dialog before OK is clicked.
        WhenShown("SelectSystem", Sub(f)
                                      Dim oDialog As SelectSystem = f
                                      If sPath Is Nothing Then
                                          oDialog.btnCancel.PerformClick()
                                      Else
                                          oDialog.PathToSystem = sPath
                                          oDialog.btnOK.PerformClick()
                                      End If
                                  End Sub)
    End Sub

    ''' <summary>
    ''' Returns the top-level node texts in list order, so the asserts also check the order in which
    ''' supports were added.
    ''' </summary>
    Private Shared Function Listed(ByVal oForm As frmWitz) As String()
        Return oForm.trvExport.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
    End Function

    <Fact>
    Public Sub ExportList_IsFilledBySystemAndByPick_CheckedAndRemoved()
        Dim sConfig As String = LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = StartCommand(oCommand)

        ' The dialog is answered before the button is clicked, because the click opens it; Area
        ' 100 yields the two supports S-100 and S-101.
        ChooseSystem("SamplePlant\Area 100")
        oForm.btnAddSystem.PerformClick()
        Assert.Equal({"S-100", "S-101"}, Listed(oForm))

        oForm.btnAddSup.PerformClick()
        ' btnAddSup hands picking to the command, and a left mouse down on S-200 appends it after
        ' the system's supports.
        oCommand.OnMouseDown(ClientServiceProvider.GraphicViewMgr.ActiveView, MouseButtons.Left, ModelObject("S-200"))
        Assert.Equal({"S-100", "S-101", "S-200"}, Listed(oForm))

        ' After all checks are cleared, only node 1 (S-101) is checked, so Remove takes out
        ' exactly that one and leaves S-100 and S-200.
        oForm.btnSupUncheck.PerformClick()
        oForm.trvExport.Nodes(1).Checked = True
        oForm.btnRemoveSup.PerformClick()
        Assert.Equal({"S-100", "S-200"}, Listed(oForm))
        oForm.btnSupCheckAll.PerformClick()
        Assert.True(oForm.trvExport.Nodes.Cast(Of TreeNode).All(Function(n) n.Checked))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub RightClickOnAddSupportsInSystem_StoresTheStartSystemForTheNextStart()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        ChooseSystem("SamplePlant\Area 200")
        ' The right mouse button is sent straight to the MouseUp handler, which stores the chosen
        ' system as the start system instead of adding its supports.
        Run(oForm, "btnAddSystem_MouseUp", oForm.btnAddSystem, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Assert.Same(ModelObject("Area 200"), gParameters.StartExportSystem)
        oForm.Close()

        ' On the next start the stored Area 200 is loaded at once, so S-200 is listed before any
        ' button is pressed.
        oForm = StartCommand(Nothing)
        Assert.Equal({"S-200"}, Listed(oForm))
        ' Cancelling the dialog here must not change the stored path, which the fresh SelectSystem
        ' then reads back through gParameters.AddProperty.
        ChooseSystem(Nothing)
        oForm.btnAddSystem.PerformClick()
        oForm.Close()
        Dim oDialog As New SelectSystem
        gParameters.AddProperty("PathToSystem", oDialog, "", "SupportSystem")
        Assert.Equal("SamplePlant\Area 200", oDialog.PathToSystem)
        Assert.Same(ModelObject("Area 200"), oDialog.SystemObject)
    End Sub

    <Fact>
    Public Sub Export_WritesOneFinFilePerCheckedSupportThatReadsBackToItsSupportAndValues()
        Dim sConfig As String = LoadPlant()
        ' Starts with S-100 and S-200 already listed and writes into the config directory itself.
        Dim oForm As frmWitz = StartCommand(Nothing, "S-100", "S-200")
        oForm.txtExportDir.Text = sConfig

        oForm.btnExport.PerformClick()

        Assert.Equal("2 supports written.", StatusText(oForm))
        ' Files are named after the support's ObjectID plus .fin; the path also appears as a child
        ' node, and the support node is unchecked once written.
        Dim sFile As String = Path.Combine(sConfig, "00000100-0000-0000-0000-000000000000.fin")
        Assert.Equal("File: " & sFile, oForm.trvExport.Nodes(0).Nodes(0).Text)
        Assert.False(oForm.trvExport.Nodes(0).Checked)
        Dim lines = File.ReadAllLines(sFile)
        Assert.Contains("SUPPORTOBID 00000100-0000-0000-0000-000000000000", lines)
        Assert.Contains("LK_TYP 2", lines)
        Assert.Contains("FORCE_NORMAL 1 2 3 4 5 6", lines)
        ' An empty value such as RH_TYP is left out of the file, while a set value such as LK_TYP
        ' 2 is written.
        Assert.DoesNotContain(lines, Function(l) l.StartsWith("RH_TYP"))

        Dim oSupport As BusinessObject = ModelObject("S-100")
        ' Overwriting the values first lets the read-back show that CreateParts restores them from
        ' the file: LK_Typ goes from "9" back to "2", and FORCE_NORMAL from "" back to "1 2 3 4 5
        ' 6".
        oSupport.SetPropertyValue("9", "IJUAHgrDesignSupp", "LK_Typ")
        oSupport.SetPropertyValue("", "IJUAHgrDesignSupp", "FORCE_NORMAL")
        Dim oRead As New FinFile(New TreeView().Nodes.Add(sFile), sFile)
        Assert.Same(oSupport, oRead.Support)
        oRead.CreateParts(0, 0, False)
        Assert.Equal("2", CType(oSupport.GetPropertyValue("IJUAHgrDesignSupp", "LK_Typ"), PropertyValueString).PropValue)
        Assert.Equal("1 2 3 4 5 6", CType(oSupport.GetPropertyValue("IJUAHgrDesignSupp", "FORCE_NORMAL"), PropertyValueString).PropValue)

        Dim sEmpty As String = Path.Combine(sConfig, "00000200-0000-0000-0000-000000000000.fin")
        ' Apart from lines starting with //, BEGIN or END, a support with no set values leaves
        ' only its SUPPORTOBID line.
        Assert.Equal({"SUPPORTOBID 00000200-0000-0000-0000-000000000000"}, File.ReadAllLines(sEmpty).Where(Function(l) Not l.StartsWith("//") AndAlso Not l.StartsWith("BEGIN") AndAlso Not l.StartsWith("END")))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub Export_ReportsAMissingDirectoryAndAFileThatCantBeWritten()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing, "S-101")
        ' A missing directory stops the export with this status before any file is tried.
        oForm.txtExportDir.Text = Path.Combine(sConfig, "missing")
        oForm.btnExport.PerformClick()
        Assert.Equal("Directory does not exist: " & Path.Combine(sConfig, "missing"), StatusText(oForm))

        oForm.FileNameCreation = frmWitz.FileNameCreationMode.UseName
        ' With UseName the file would be S-101.fin, and a directory of that name makes writing
        ' fail: the status counts 1 error, the child node turns red and the support stays checked.
        Directory.CreateDirectory(Path.Combine(sConfig, "S-101.fin"))
        oForm.txtExportDir.Text = sConfig
        oForm.btnExport.PerformClick()

        Assert.Equal("1 Supports in error", StatusText(oForm))
        Assert.Equal(Color.Red, oForm.trvExport.Nodes(0).Nodes(0).ForeColor)
        Assert.True(oForm.trvExport.Nodes(0).Checked)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub ContextMenu_WritesOneFileByNameAndViewsIt()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing, "S-101")
        oForm.FileNameCreation = frmWitz.FileNameCreationMode.UseName
        Dim sViewed As String = Path.Combine(sConfig, "viewed.txt")
        UseCopyingEditor(sConfig, sViewed)
        ' An empty directory gives the same status with an empty path, and no S-101.fin appears in
        ' the working directory.
        oForm.txtExportDir.Text = ""
        ImportMenuTests.Choose(oForm, oForm.trvExport.Nodes(0), "write", "trvExport", "menuChoiceExport")
        Assert.Equal("Directory does not exist: ", StatusText(oForm))
        Assert.False(File.Exists("S-101.fin"))

        oForm.txtExportDir.Text = sConfig
        ImportMenuTests.Choose(oForm, oForm.trvExport.Nodes(0), "write", "trvExport", "menuChoiceExport")
        Assert.Equal("File written.", StatusText(oForm))
        Assert.True(File.Exists(Path.Combine(sConfig, "S-101.fin")))

        ImportMenuTests.Choose(oForm, oForm.trvExport.Nodes(0), "viewfile", "trvExport", "menuChoiceExport")
        ' The "viewfile" entry opens the written file in the editor set by UseCopyingEditor, whose
        ' copy must match the file byte for byte as text.
        Assert.Equal(File.ReadAllText(Path.Combine(sConfig, "S-101.fin")), WhenWritten(sViewed))
        oForm.Close()
    End Sub
End Class

Public Class TestTabTests

    ''' <summary>
    ''' Selects the pipe, chooses the Test Supports system and creates the supports, then aborts the
    ''' transaction; it returns the comma-separated ids kept in gParameters.TestSupports.
    ''' </summary>
    Private Shared Function CreateSupports(ByVal oForm As frmWitz, ByVal sPipe As String) As String()
        ClientServiceProvider.SelectSet.SelectedObjects.Add(ModelObject(sPipe))
        oForm.TabControl1.SelectedTab = oForm.TabTest
        ExportTests.ChooseSystem("SamplePlant\Area 100\Test Supports")
        oForm.btnCreateSupports.PerformClick()
        ClientServiceProvider.TransactionMgr.Abort()
        Return gParameters.TestSupports.Split(","c)
    End Function

    <Fact>
    Public Sub CreateSupports_PlacesOneEveryHalfMetreAlongThePipe_AndFilesWithoutObidTakeThemInTurn()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        Dim ids() As String = CreateSupports(oForm, "Pipe P-100")

        Assert.Equal("4 Supports placed.", StatusText(oForm))
        Dim oSystem As ISystem = ModelObject("Test Supports")
        Dim supports = oSystem.SystemChildren.Cast(Of DesignSupport).ToList
        Assert.Equal(ids, supports.Select(Function(s) s.ObjectID))
        ' A pipe starting at (0, 5, 3) along x gets a support every 0.5: at x 0.5, 1, 1.5 and 2,
        ' which gives 4 supports.
        Assert.Equal({"(0.5, 5, 3)", "(1, 5, 3)", "(1.5, 5, 3)", "(2, 5, 3)"}, supports.Select(Function(s) PosToString(s.SupportPosition)))

        File.Copy(Path.Combine(DataDir, "stk", "NoSupport.stk"), Path.Combine(sConfig, "second.stk"))
        oForm.TabControl1.SelectedTab = oForm.Import
        ' Both files have no SUPPORTOBID, so each takes the next test support in turn: the first
        ' file gets supports(0) and the second gets supports(1).
        Run(oForm, "trvFINFiles_DragDrop", oForm.trvFINFiles, New DragEventArgs(New DataObject(DataFormats.FileDrop,
            {Path.Combine(DataDir, "stk", "NoSupport.stk"), Path.Combine(sConfig, "second.stk")}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Assert.Equal({supports(0), supports(1)}, oForm.trvFINFiles.Nodes.Cast(Of TreeNode).Select(Function(n) CType(n.Tag, FinFile).Support))

        oForm.TabControl1.SelectedTab = oForm.TabTest
        oForm.btnTestClear.PerformClick()
        Assert.Equal("", gParameters.TestSupports)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub CreateSupports_CancelledSystemChoice_PlacesNothing()
        LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        Dim ids() As String = CreateSupports(oForm, "Pipe P-100")
        ' A second click with a cancelled choice must leave the stored ids and the 4 supports as
        ' they are.
        ExportTests.ChooseSystem(Nothing)
        oForm.btnCreateSupports.PerformClick()

        Assert.Equal(ids, gParameters.TestSupports.Split(","c))
        Assert.Equal(4, CType(ModelObject("Test Supports"), ISystem).SystemChildren.Count)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub CreateSupports_OnAPipeOfWholeHalfMetres_PutsTheLastOneOnItsEnd()
        LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        Dim ids() As String = CreateSupports(oForm, "Pipe P-101")

        Assert.Equal(4, ids.Length)
        ' On P-101 the last of the 4 supports lies on the pipe end at (0, 9, 3), with no extra
        ' support beyond it.
        Assert.Equal("(0, 9, 3)", PosToString(CType(ModelObject("Test Supports"), ISystem).SystemChildren.Cast(Of DesignSupport).Last.SupportPosition))
        oForm.Close()
    End Sub
End Class
