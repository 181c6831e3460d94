''' <summary>
''' Opens help from the export tab and checks the help form it shows. The form gets the help type
''' "Export", and its PDF button, given a missing manual, shows one message with the full path.
''' Closing help leaves the command form visible.
''' </summary>
Public Class HelpTests

    <Fact>
    Public Sub Help_ShowsThePageFormAndItsPdfButtonSaysWhenTheManualIsMissing()
        LoadPlant()
        Dim oCommand As Obdazo = Nothing
        Dim oForm As frmWitz = StartCommand(oCommand)
        gParameters.HelpFile = "no-such-manual.pdf"
        Dim texts As New List(Of String)
        Dim shown As String = Nothing
        WhenShown("frmHelp", Sub(f)
                                 shown = CType(f, frmHelp).HelpTyp
                                 ' The message box is answered before btnPDF is clicked, so the
                                 ' missing-file message is collected into texts and does not
                                 ' block.
                                 AnswerMessageBox(DialogResult.OK, texts)
                                 CType(f, frmHelp).btnPDF.PerformClick()
                                 CType(f, frmHelp).btnCancel.PerformClick()
                             End Sub)
        oForm.btnHelpExport.PerformClick()

        Assert.Equal("Export", shown)
        Assert.Equal({"Help file not found: " & FullPath("no-such-manual.pdf")}, texts)
        Assert.True(oForm.Visible)
        oForm.Close()
    End Sub

End Class
