Imports Valnovex.SP3D.Common.Client.Services

Public Class StartTests

    <Fact>
    Public Sub Start_ShowsFrmWitzWithTitleLogParametersAndTheSelectedSupports()
        LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = StartCommand(oCommand, "S-101", "Pipe P-100")

        Assert.Equal("S3DObdazo 1.0.0.0", oForm.Text)
        Assert.NotNull(gFrmLog)
        Assert.NotNull(gParameters)
        Assert.Equal({"S-101"}, oForm.trvExport.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.True(oCommand.IsRunning)
        oForm.Close()
        Assert.False(oCommand.IsRunning)
    End Sub

End Class
