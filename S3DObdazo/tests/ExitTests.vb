''' <summary>
''' Checks the exit button of the command form. On the Import tab it ends the command, hides the
''' form and stores the commit interval and window bounds for the next start. While a task runs, the
''' export exit button instead reads Cancel and sets the interrupt flag.
''' </summary>
Public Class ExitTests

    <Fact>
    Public Sub Exit_EndsTheCommandAndKeepsTheParameters()
        Dim sConfig As String = LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = StartCommand(oCommand)
        ' Both values are set before exit so that the second StartCommand can prove they were
        ' kept: the interval comes back from the config file as the string "7", and the bounds as
        ' the same Rectangle.
        oForm.CommitIntervall = 7
        oForm.SetBounds(120, 90, 700, 380)

        oForm.TabControl1.SelectedTab = oForm.Import
        oForm.btnExitImport.PerformClick()

        Assert.False(oCommand.IsRunning)
        Assert.False(oForm.Visible)
        Assert.Equal("7", ReadConfig(sConfig, "CommitIntervall"))
        oForm = StartCommand(oCommand)
        Assert.Equal(New Rectangle(120, 90, 700, 380), oForm.Bounds)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub WhileATaskRuns_TheButtonReadsCancelAndInterruptsIt()
        LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        ' While the Running object lives, the button reads Cancel and export is disabled;
        ' disposing it restores the Exit text and resets the interrupt request to NotRunning
        ' without closing the form.
        Using oRunning As New ConfigureHelper.Running(oForm, oForm.btnExportExit)
            Assert.Equal("Cancel", oForm.btnExportExit.Text)
            Assert.False(oForm.btnExport.Enabled)
            oForm.btnExportExit.PerformClick()
            Assert.True(ConfigureHelper.Interrupted)
            Assert.Equal("Wait..", oForm.btnExportExit.Text)
        End Using
        Assert.Equal("Exit", oForm.btnExportExit.Text)
        Assert.Equal(ConfigureHelper.MyInterrupts.NotRunning, ConfigureHelper.InterruptRequested)
        Assert.True(oForm.Visible)
        oForm.Close()
    End Sub
End Class
