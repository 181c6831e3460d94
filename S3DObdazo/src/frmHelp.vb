' Shows product help in a dialog, either as HTML written into an embedded browser or as an
' external help file opened by its associated program. The caller sets HelpTyp before the form
' loads, and the Load handler uses it to pick one of three embedded HTML pages. A button that is
' shown only under an attached debugger turns a chosen file into Base64 text on the clipboard.
' Failures in the button handlers and the file conversion go to gFrmLog.ExceptionHandler instead
' of reaching the user as unhandled exceptions.
Imports System.IO

Public Class frmHelp
    ''' <summary>
    ''' Picks the page in frmHelp_Load, so it must be set before the form is shown; any value other
    ''' than "Import", "Export" or "Test", including the empty default, shows the Import page.
    ''' </summary>
    Public HelpTyp As String = ""
    ''' <summary>
    ''' The three help pages are VB XML literals, so each is an XElement whose ToString gives the
    ''' markup that is written into the browser; they are declared without As, so calls on them are
    ''' late-bound.
    ''' </summary>
    Private HelpTextImport = <HTML>
                                 <TITLE>Import Obdazo STK Files</TITLE>
                                 <BODY>
                                     <h1>Import Obdazo STK  Files</h1>
                                     <p align="justify">The Tab "Import allows to import "stk"-files into
S3D, creating support components of Obdazo parts.</p>
                                     <hr></hr>
                                     <h2>Import</h2>
                                     <p align="justify">The import tab will show a list of files.
The list can be filled with a list of "stk"-files. </p>
                                     <p align="justify">The following colors will be used for the files</p>
                                     <ul type="circle">
                                         <li>Red - the file is not in .stk format or no S3Dsupport is specified. </li>
                                         <li>blue - a designed support could be found in the file. </li>
                                         <li>green - the parts are added to the designed support. </li>
                                         <li>Dark Red - Error when placing the parts. </li>
                                     </ul>
                                     <p alting="justify">Using the Buttons "Add File" or "Add Directory" additional
 stk-files can be added to the list, additional files can also be added by using drag/drop.</p>
                                     <p align="justify">When selecting a file in the list and clicking with the right mouse button,
a context menu appears, which allows to view the file, zoom to the support
and add parts to the support.</p>
                                     <p align="justify">The button "Import" will  add the parts to all 
Designed supports, where the stk-file is marked blue and the checkbox checked.</p>
                                     <hr></hr>
                                     <h2>The Logfile</h2>
                                     <p align="justify">The logfile can be viewed by a double click with the left mouse button to the status bar.</p>
                                     <hr></hr>
                                     <h2>The Configuration File</h2>
                                     <p align="justify">The configuration file can be viewed and edited by a double click with the right mouse button to the status bar.</p>
                                     <hr></hr>
                                     <p align="justify">A. Author, 2015/05/09, a.author@mail.example</p>
                                 </BODY>
                             </HTML>
    Private HelpTextExport = <HTML>
                                 <TITLE>Export Obdazo FIN Files</TITLE>
                                 <BODY>
                                     <h1>Export Obdazo FIN-Files</h1>
                                     <p align="justify">The Tab "Export" allows to export fin files from
S3D designed supports.</p>
                                     <hr></hr>
                                     <h2>Export</h2>
                                     <p align="justify">Using the right mouse menu, a single support can be processed: </p>
                                     <ul type="circle">
                                         <li>S3D can zoom to the support </li>
                                         <li>A fin file can be created for this support </li>
                                         <li>The support can be removed from the menu </li>
                                     </ul>
                                     <p align="justify">With the button "Export" for all checked supports a .fin file will be written. </p>
                                     <p alting="justify">Using the Buttons "Add Support" or "Add Supports in System" additional
supports can be added to the list. "Add Supports in System" will show a form to select the system,
"Add Support" will hide the Obdazo form and allow to select one support interactivly. When
selected, the form is shown again. To return to the form without selecting a new support
use the right mouse button.</p>
                                     <p align="justify">When selecting a support in the list and clicking with the right mouse button,
a context menu appears, which allows to zoom to the support or create an export file for this support.
</p>
                                     <p align="justify">The button "Export" will  create export fin-files for all 
 Designed supports, where the checkbox is checked.</p>
                                     <p align="justify">All export files will be placed into the directory
specified via the textbox "Directory to place export files". The name of the file is
always the object id of the support.</p>
                                     <hr></hr>
                                     <h2>The Logfile</h2>
                                     <p align="justify">The logfile can be viewed by a double click with the left mouse button to the status bar.</p>
                                     <hr></hr>
                                     <h2>The Configuration File</h2>
                                     <p align="justify">The configuration file can be viewed and edited by a double click with the right mouse button to the status bar.</p>
                                     <hr></hr>
                                     <p align="justify">A. Author, 2015/05/09, a.author@mail.example</p>
                                 </BODY>
                             </HTML>
    Private HelpTextTest = <HTML>
                               <TITLE>Test Obdazo FIN Files</TITLE>
                               <BODY>
                                   <h1>Test Obdazo FIN-Files</h1>
                                   <p align="justify">The Tab "Test" allows to create a number of designed supports along a selected straigt feature.</p>
                                   <hr></hr>
                                   <p align="justify">Before calling the Obdazo custom command, a straigt feature has to be selected.  </p>
                                   <p align="justify">When pressing the button "Create Supports", a number of designed supports will be created
along the straight feature. The Objectids of the supports will be kept in the configuration variable "TestSupports". </p>
                                   <p align="justify">When later on a .stk file is read without a reference to a support,
a support from this lists will be taken automatically. 
This allows to read in a number of .stk files without references to a support and add
the support automatically for testing purposes.  </p>
                                   <p align="justify">Pressing the button "Clear", will clear the list of supports, allowing normal operation.</p>
                                   <p align="justify">A. Author, 2016/04/13, a.author@mail.example</p>
                               </BODY>
                           </HTML>



    ''' <summary>
    ''' Builds the window title from the assembly's product name, then loads the help page chosen by
    ''' HelpTyp into WebBrowser1.
    ''' </summary>
    Private Sub frmHelp_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Text = My.Application.Info.ProductName & " Help"
        ' Navigating to a blank page first gives the browser a Document object for the Write call
        ' further down.
        WebBrowser1.Navigate("about:blank")
        Dim htmlText As String
        Select Case HelpTyp
            Case "Import"
                htmlText = HelpTextImport.ToString
            Case "Export"
                htmlText = HelpTextExport.ToString
            Case "Test"
                htmlText = HelpTextTest.ToString
            ' Falls back to the Import page, so an unset or misspelled HelpTyp still shows some
            ' help.
            Case Else
                htmlText = HelpTextImport.ToString
        End Select


        WebBrowser1.Document.Write(htmlText)

        ' The Base64 helper button is offered only while a debugger is attached, so normal users
        ' never see it.
        btnToBase64.Visible = System.Diagnostics.Debugger.IsAttached
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the whole file into one byte array and returns it as Base64; on any exception it logs
    ''' the error and returns an empty string.
    ''' </summary>
    Private Function ConvertToBas64(ByVal sPath As String) As String
        Dim Base64String As String
        Try

            Dim fs As FileStream

            fs = New FileStream(sPath, FileMode.Open, FileAccess.Read)
            ' The upper bound is Length - 1, so the array holds exactly Length bytes; for an empty
            ' file the bound is -1, which gives a zero-length array and an empty Base64 string.
            Dim ByteArray(fs.Length - 1) As Byte
            fs.Read(ByteArray, 0, fs.Length)
            fs.Close()
            Base64String = Convert.ToBase64String(ByteArray)

            Return Base64String

        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Lets the user choose a file, which defaults to GIF, and copies its Base64 text to the
    ''' clipboard with a confirmation message.
    ''' </summary>
    Private Sub BtnToBase64_Click(sender As Object, e As EventArgs) Handles btnToBase64.Click
        Try

            Dim OFD = New OpenFileDialog
            Dim gifname As String = ""
            With OFD

                ' FilterIndex 1 preselects the GIF filter, and "All Files" stays available as the
                ' second choice.
                .Filter = "Gif Files (*.gif)|*.gif|All Files|*.*"
                .FilterIndex = 1
                .InitialDirectory = My.Application.Info.DirectoryPath
                .Title = "Select GIF File"
                If .ShowDialog = DialogResult.OK Then
                    gifname = .FileName
                Else
                    ' Cancelling the dialog leaves without touching the clipboard or showing the
                    ' message.
                    Return
                End If
            End With


            Dim xx = ConvertToBas64(gifname)
            ' If the conversion failed, the text is empty; Clipboard.SetText rejects an empty
            ' string by throwing, so the Catch below logs it and the confirmation is skipped.
            Clipboard.SetText(xx)

            MsgBox("Check clipboard for Base64 code!")
        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help file named in gParameters.HelpFile with the program the shell associates with
    ''' it, or reports the path it looked for when the file does not exist.
    ''' </summary>
    Private Sub btnPDF_Click(sender As Object, e As EventArgs) Handles btnPDF.Click
        Try
            Dim HelpFile = gParameters.HelpFile
            ' A path counts as absolute when it is a UNC path starting with "\\" or has a drive
            ' colon as its second character. For example, "C:\doc\help.pdf" is kept as it is,
            ' while "doc\help.pdf" or an empty string is passed to ModWitz.FullPath. The Length >
            ' 1 check with AndAlso keeps Substring from throwing on a one-character value.
            If Not HelpFile.StartsWith("\\") And Not (HelpFile.Length > 1 AndAlso HelpFile.Substring(1, 1) = ":") Then
                HelpFile = ModWitz.FullPath(HelpFile)
            End If

            If File.Exists(HelpFile) Then
                Dim command As String = HelpFile
                ' UseShellExecute makes the shell open the file with its associated program
                ' instead of trying to run the file as an executable.
                Process.Start(New ProcessStartInfo(command) With {.UseShellExecute = True})
            Else
                ' The message shows the path after it has been resolved, so the user sees where
                ' the file was expected.
                MessageBox.Show("Help file not found: " & HelpFile)
            End If

        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
        End Try
    End Sub
End Class
