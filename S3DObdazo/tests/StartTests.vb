Imports Valnovex.SP3D.Common.Client.Services

Public Class StartTests

    <Fact>
    Public Sub Start_ShowsFrmWitzWithTitleLogParametersAndTheSelectedSupports()
        LoadPlant()
        Dim oCommand As Obdazo = Nothing
        ' oCommand starts as Nothing and must be filled in by StartCommand, or the IsRunning
        ' checks below would fail on a null reference.
        Dim oForm As frmWitz = StartCommand(oCommand, "S-101", "Pipe P-100")

        Assert.Equal("S3DObdazo 1.0.0.0", oForm.Text)
        Assert.NotNull(gFrmLog)
        Assert.NotNull(gParameters)
        ' Only "S-101" is expected as an export node, so "Pipe P-100" must not appear in the tree.
        Assert.Equal({"S-101"}, oForm.trvExport.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.True(oCommand.IsRunning)
        oForm.Close()
        ' Closing the form is expected to end the running command.
        Assert.False(oCommand.IsRunning)
    End Sub

End Class

Public Class StartImportTests
    <Fact>
    Public Sub Start_OnTheImportTab_ListsTheStkFilesOfTheStartImportDirectory()
        Dim sConfig As String = LoadPlant()
        Dim sDir As String = Path.Combine(sConfig, "stk")
        ' The .stk file sits in a subfolder next to a .txt file, so the single expected node shows
        ' that subfolders are searched and non-.stk files are skipped.
        Directory.CreateDirectory(Path.Combine(sDir, "sub"))
        File.Copy(Path.Combine(DataDir, "stk", "S-100.stk"), Path.Combine(sDir, "sub", "S-100.stk"))
        File.WriteAllText(Path.Combine(sDir, "other.txt"), "")
        ' ActualTab "1" makes the Import tab the selected tab at start.
        WriteConfig(sConfig, "ActualTab", "1", "StartImportDirectory", sDir)

        Dim oForm As frmWitz = StartCommand(Nothing)

        Assert.Same(oForm.Import, oForm.TabControl1.SelectedTab)
        Dim oNode As TreeNode = oForm.trvFINFiles.Nodes.Cast(Of TreeNode).Single
        Assert.Equal(Path.Combine(sDir, "sub", "S-100.stk"), oNode.Text)
        Assert.Equal(Color.Blue, oNode.ForeColor)
        oForm.Close()
    End Sub
End Class
