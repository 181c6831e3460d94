Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

Public Class ImportMenuTests

    ''' <summary>
    ''' Right-clicks the node as the user does and chooses the context menu entry with sTag.
    ''' </summary>
    Friend Shared Sub Choose(ByVal oForm As frmWitz, ByVal oNode As TreeNode, ByVal sTag As String, ByVal sTree As String, ByVal sHandler As String)
        ' A right click on the node comes first because it selects the node the menu works on; the
        ' menu handler then reads the choice from the item's Tag only.
        Run(oForm, sTree & "_NodeMouseClick", oNode.TreeView, New TreeNodeMouseClickEventArgs(oNode, MouseButtons.Right, 1, 0, 0))
        Run(oForm, sHandler, New ToolStripMenuItem With {.Tag = sTag}, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub ContextMenu_ViewsZoomsHighlightsRemovesAndPicksASupportByHand()
        Dim sConfig As String = LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = ImportTests.DropFiles(oCommand, "S-100.stk", "NoSupport.stk")
        Dim oFound As TreeNode = oForm.trvFINFiles.Nodes(0), oMissing As TreeNode = oForm.trvFINFiles.Nodes(1)
        Dim sViewed As String = Path.Combine(sConfig, "viewed.txt")
        UseCopyingEditor(sConfig, sViewed)

        ' Each Choose runs the menu on one node; "view" opens the dropped .stk file in the copying
        ' editor.
        Choose(oForm, oFound, "view", "trvFINFiles", "menuChoiceImport")
        Assert.Equal(File.ReadAllText(Path.Combine(DataDir, "stk", "S-100.stk")), WhenWritten(sViewed))

        Choose(oForm, oFound, "support", "trvFINFiles", "menuChoiceImport")
        Dim oSupport As BusinessObject = ModelObject("S-100")
        ' "support" selects S-100 and zooms to it, and the camera's low point lands on the support
        ' position (10, 5, 3).
        Assert.Equal({oSupport}, ClientServiceProvider.SelectSet.SelectedObjects)
        Dim oCamera = ClientServiceProvider.GraphicViewMgr.ActiveView.Camera
        Assert.Equal("(10, 5, 3)", PosToString(oCamera.Low))

        Choose(oForm, oFound, "hilite", "trvFINFiles", "menuChoiceImport")
        ' "hilite" adds a hiliter whose objects are the support and whose color is
        ' gParameters.mColor.
        Assert.Equal({oSupport}, GraphicViewHiliter.All.Last.HilitedObjects)
        Assert.Equal(gParameters.mColor, GraphicViewHiliter.All.Last.Color)

        ' "selectsupport" hides the form until a support is picked; the pipe pick is ignored and
        ' keeps it hidden.
        Choose(oForm, oMissing, "selectsupport", "trvFINFiles", "menuChoiceImport")
        Assert.False(oForm.Visible)
        oCommand.OnMouseDown(ClientServiceProvider.GraphicViewMgr.ActiveView, MouseButtons.Left, ModelObject("Pipe P-100"))
        Assert.False(oForm.Visible)
        oCommand.OnMouseDown(ClientServiceProvider.GraphicViewMgr.ActiveView, MouseButtons.Left, ModelObject("S-101"))
        Assert.True(oForm.Visible)
        ' Picking S-101 shows the form again, turns the node blue and adds a "Support: S-101"
        ' child.
        Assert.Equal(Color.Blue, oMissing.ForeColor)
        Assert.Equal("Support: S-101", oMissing.Nodes.Cast(Of TreeNode).Last.Text)

        Choose(oForm, oFound, "remove", "trvFINFiles", "menuChoiceImport")
        Assert.Equal({oMissing}, oForm.trvFINFiles.Nodes.Cast(Of TreeNode))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub PickingASupport_RightClickReturnsWithoutOne()
        LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = StartCommand(oCommand)
        oForm.btnAddSup.PerformClick()
        Assert.False(oForm.Visible)

        ' A right click ends picking: the form comes back and nothing is added to the export list.
        oCommand.OnMouseDown(ClientServiceProvider.GraphicViewMgr.ActiveView, MouseButtons.Right, ModelObject("S-101"))

        Assert.True(oForm.Visible)
        Assert.Empty(oForm.trvExport.Nodes)
        oForm.Close()
    End Sub
End Class
