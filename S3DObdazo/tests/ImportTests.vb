Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

Public Class ImportTests

    ''' <summary>
    ''' Starts the command on the Import tab and drops the named sample files on the file list.
    ''' </summary>
    Friend Shared Function DropFiles(ByRef oCommand As Obdazo, ByVal ParamArray files() As String) As frmWitz
        ' Relative names are taken from DataDir\stk and rooted paths are used as given, so copies
        ' in the config directory can be dropped too.
        Dim oForm As frmWitz = StartCommand(oCommand)
        oForm.TabControl1.SelectedTab = oForm.Import
        Dim paths() As String = files.Select(Function(f) If(Path.IsPathRooted(f), f, Path.Combine(DataDir, "stk", f))).ToArray
        Run(oForm, "trvFINFiles_DragDrop", oForm.trvFINFiles,
            New DragEventArgs(New DataObject(DataFormats.FileDrop, paths), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
        Return oForm
    End Function

    Friend Shared Function Components(ByVal sSupport As String) As List(Of SupportComponent)
        Return CType(ModelObject(sSupport), DesignSupport).Components.ToList
    End Function

    Friend Shared Function PortAt(ByVal oComponent As SupportComponent, ByVal sPort As String) As String
        ' Enumerable.Single fails unless exactly one port has that name, so a missing or duplicate
        ' port name fails the test.
        Return PosToString(oComponent.Ports.Single(Function(p) p.Name = sPort).Origin)
    End Function

    <Fact>
    Public Sub DroppedFiles_AreListedBlueWithTheirSupportOrBlackWithTheirError()
        LoadPlant()
        Dim oForm As frmWitz = DropFiles(Nothing, "S-100.stk", "NoSupport.stk")

        Dim nodes = oForm.trvFINFiles.Nodes.Cast(Of TreeNode).ToList
        ' A file whose support is found is blue and checked, with a "Support:" child; one without
        ' support data is black and unchecked, with an "Error:" child.
        Assert.Equal(Color.Blue, nodes(0).ForeColor)
        Assert.True(nodes(0).Checked)
        Assert.Equal("Support: S-100", nodes(0).Nodes(0).Text)
        Assert.Equal(Color.Black, nodes(1).ForeColor)
        Assert.False(nodes(1).Checked)
        Assert.Equal("Error: No Support information found.", nodes(1).Nodes(0).Text)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub Import_PlacesThePartsOnTheSupportAndCommitsWhenConfirmed()
        LoadPlant()
        Dim oForm As frmWitz = DropFiles(Nothing, "S-100.stk")
        Dim texts As New List(Of String)
        ' Answering Yes confirms the commit, and the question text is collected to check the count
        ' of parts created.
        AnswerMessageBox(DialogResult.Yes, texts)

        oForm.btnImport.PerformClick()
        ClientServiceProvider.TransactionMgr.Abort()

        Assert.Equal({"3 parts created." & vbCrLf & "Do you want to Commit the Changes?"}, texts)
        Dim oNode As TreeNode = oForm.trvFINFiles.Nodes(0)
        Assert.Equal(Color.Green, oNode.ForeColor)
        Dim placed = Components("S-100")
        ' S-100.stk yields three parts in file order; the FSG header gives both an A and a B part.
        Assert.Equal({"WZN_ZRM_12", "WZN_FSG_A_12", "WZN_FSG_B_12"}, placed.Select(Function(c) c.Name))
        ' The rod end sits on the support position (10, 5, 3), and FSG_A sits 0.3 lower at 2.7
        ' with a length of 0.275.
        Assert.Equal("(10, 5, 3)", PortAt(placed(0), "RodEnd1"))
        Assert.Equal("(10, 5, 2.7)", PortAt(placed(1), "Port1"))
        Assert.Equal("(10, 5, 3)", PortAt(placed(2), "Port1"))
        Assert.Equal(0.275, CType(placed(1).GetPropertyValue("IJOAHgrOccLength", "Length"), PropertyValueDouble).PropValue.Value, 9)
        Assert.True(CType(placed(0).GetPropertyValue("IJHgr3rdParty", "ControlledBy3rdParty"), PropertyValueBoolean).PropValue)
        Dim oSupport As BusinessObject = ModelObject("S-100")
        ' Import overwrites LK_Typ with "4" from the file (it was "2") and records the file name
        ' as ThirdPartySupName.
        Assert.Equal("4", CType(oSupport.GetPropertyValue("IJUAHgrDesignSupp", "LK_Typ"), PropertyValueString).PropValue)
        Assert.Equal("S-100.stk", CType(oSupport.GetPropertyValue("IJHgr3rdParty", "ThirdPartySupName"), PropertyValueString).PropValue)
        ' Each placed part is added under the file node, with the component in its Tag.
        Assert.Equal(3, oNode.Nodes.Cast(Of TreeNode).Count(Function(n) TypeOf n.Tag Is SupportComponent))
        oForm.Close()
    End Sub

    <Fact>
    Public Sub Import_NotConfirmed_DropsThePlacedParts()
        LoadPlant()
        Dim oForm As frmWitz = DropFiles(Nothing, "S-100.stk")
        ' Answering No drops the parts and leaves LK_Typ at its old "2".
        AnswerMessageBox(DialogResult.No)

        oForm.btnImport.PerformClick()

        Assert.Empty(Components("S-100"))
        Assert.Equal("2", CType(ModelObject("S-100").GetPropertyValue("IJUAHgrDesignSupp", "LK_Typ"), PropertyValueString).PropValue)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub Import_StoppedBeforeTheNextFile_DropsThePartsPlacedSoFar()
        Dim sCopy As String = Path.Combine(LoadPlant(), "S-100 again.stk")
        File.Copy(Path.Combine(DataDir, "stk", "S-100.stk"), sCopy)
        Dim oForm As frmWitz = DropFiles(Nothing, "S-100.stk", sCopy)
        ' An interval of 0 keeps the first file's parts open for the question, so stopping can
        ' drop them.
        oForm.CommitIntervall = 0
        Dim oFirst As FinFile = oForm.trvFINFiles.Nodes(0).Tag
        Dim bStopped As Boolean = False
        ' The status text changes while files are worked through, and the first change after the
        ' first file's parts are placed clicks exit once; bStopped keeps later changes from
        ' clicking again.
        AddHandler oForm.StatusStrip1.Items(0).TextChanged,
            Sub()
                If Not bStopped And oFirst.Status = FinFile.FINStatus.ComponentsPlaced Then
                    bStopped = True
                    oForm.btnExitImport.PerformClick()
                End If
            End Sub

        oForm.btnImport.PerformClick()

        Assert.True(bStopped)
        Assert.Equal("Aborted..", StatusText(oForm))
        Assert.Empty(Components("S-100"))
        oForm.Close()
    End Sub
End Class
