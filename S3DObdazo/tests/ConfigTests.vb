''' <summary>
''' Drives the command's Edit Config dialogs the way a user would. It checks that edited parameters
''' are applied, saved to the configuration file and read back after a restart, and that wrong
''' values are refused with their message. Each dialog is modal, so each answer is armed with
''' WhenShown before the click that opens it, and then runs from a timer inside that dialog's
''' message loop.
''' </summary>
Public Class ConfigTests

    ''' <summary>
    ''' Opens the parameter list as Edit Config does and edits the parameter sKey to sValue;
    ''' the texts of message boxes shown on the way are collected.
    ''' </summary>
    Private Shared Sub EditParameter(ByVal oForm As frmWitz, ByVal sKey As String, ByVal sValue As String, ByVal messages As List(Of String))
        ' Armed before the click at the end, because btnEditConfig does not return until the
        ' parameter list closes.
        WhenShown("frmParameter", Sub(f)
                                      Dim lst As ListView = CType(f, frmParameter).lstParameters
                                      lst.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = sKey).Selected = True
                                      WhenShown("frmParamsEdit2", Sub(e)
                                                                      Dim oEdit As frmParamsEdit2 = e
                                                                      If oEdit.cmbBox1.Visible Then oEdit.cmbBox1.Text = sValue
                                                                      If oEdit.txtBox1.Visible Then oEdit.txtBox1.Text = sValue
                                                                      If oEdit.txtFile.Visible Then oEdit.txtFile.Text = sValue
                                                                      ' Armed before OK so that a refusal's message box is
                                                                      ' answered and its text kept; when no box shows,
                                                                      ' this timer stays waiting until the next LoadPlant
                                                                      ' disposes it.
                                                                      AnswerMessageBox(DialogResult.OK, messages)
                                                                      oEdit.btnOK.PerformClick()
                                                                      ' A refused value leaves the edit form open; Cancel
                                                                      ' closes it so that the list's Edit click returns.
                                                                      If oEdit.Visible Then oEdit.btnCancel.PerformClick()
                                                                  End Sub)
                                      CType(f, frmParameter).btnEdit.PerformClick()
                                      ' Closing the list ends the modal loop of btnEditConfig, so
                                      ' EditParameter returns only after the edit is done.
                                      CType(f, frmParameter).btnClose.PerformClick()
                                  End Sub)
        oForm.TabControl1.SelectedTab = oForm.TabConfig
        oForm.btnEditConfig.PerformClick()
    End Sub

    <Fact>
    Public Sub EditedValues_AreAppliedKeptAndBackAfterARestart()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        Dim messages As New List(Of String)
        EditParameter(oForm, "CommitIntervall", "35", messages)
        EditParameter(oForm, "FileNameCreation", "UseName", messages)
        EditParameter(oForm, "HiliteColor", "Red", messages)
        EditParameter(oForm, "RemoveOldComponents", "True", messages)
        EditParameter(oForm, "EportDir", sConfig, messages)

        Assert.Empty(messages)
        Assert.Equal(35, oForm.CommitIntervall)
        Assert.Equal(frmWitz.FileNameCreationMode.UseName, oForm.FileNameCreation)
        Assert.Equal(Color.Red, gParameters.mColor)
        Assert.Equal("35", ReadConfig(sConfig, "CommitIntervall"))
        oForm.TabControl1.SelectedTab = oForm.Export
        ' Ending the command closes its form, so the restart below finds exactly one frmWitz for
        ' the Single in StartCommand.
        oForm.btnExportExit.PerformClick()

        ' After the restart these values have to come back from the configuration saved in
        ' sConfig.
        oForm = StartCommand(Nothing)
        Assert.Equal(35, oForm.CommitIntervall)
        Assert.Equal(frmWitz.FileNameCreationMode.UseName, oForm.FileNameCreation)
        Assert.Equal(Color.Red, gParameters.mColor)
        Assert.True(oForm.ChkRemoveOld.Checked)
        Assert.Equal(sConfig, oForm.txtExportDir.Text)
        oForm.Close()
    End Sub

    <Fact>
    Public Sub WrongValues_AreRefusedWithTheirMessage()
        Dim sConfig As String = LoadPlant()
        Dim oForm As frmWitz = StartCommand(Nothing)
        Dim messages As New List(Of String)
        EditParameter(oForm, "CommitIntervall", "many", messages)
        EditParameter(oForm, "StartImportDirectory", Path.Combine(sConfig, "missing"), messages)
        EditParameter(oForm, "CommitIntervall", "250", messages)

        ' Only the first two texts are matched exactly; the third is checked below just for the
        ' word Maximum.
        Assert.Equal({"'many' is not a whole number.", "Directory not found: " & Path.Combine(sConfig, "missing")}, messages.Take(2))
        ' The counter's control takes 0 to 100.
        Assert.Contains("Maximum", messages(2))
        ' The refused edits leave the values the command starts with in a fresh configuration
        ' directory.
        Assert.Equal(20, oForm.CommitIntervall)
        Assert.Equal("", gParameters.StartImportDirectory)
        oForm.Close()
    End Sub
End Class
