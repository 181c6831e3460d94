' Drives a three-tab tool window that exports designed supports to fin files, imports stk/fin
' files to create parts on their supports, and places test supports along a pipe. The export side
' fills trvExport with one checked node per support, gathered from the selection or by walking a
' system tree, and then writes a fin file per checked node. The import side fills trvFINFiles with
' one node per file, each tagged with a FinFile, and then creates parts for the checked files
' inside a transaction with optional batch commits. Right-click menus store the clicked top-level
' node in mActiveNode, and the menu handlers consume it and clear it. Long loops call
' Application.DoEvents and stop when ConfigureHelper.InterruptRequested is set, which the
' exit-button handler sets when its caption is not "Exit".
Option Explicit On

Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Common.Client
Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Route.Middle
Imports Valnovex.SP3D.Support.Middle
Imports System.IO
Imports System.Text
Imports Valnovex.SP3D.Route.Services
Imports Valnovex.SP3D.Support.Content.Middle
Imports Valnovex.SP3D.ReferenceData.Middle

''' <summary>
''' Handles the GUI for the execution of Management of Obdazo Products
''' </summary>
Public Class frmWitz

    ''' <summary>
    ''' Chooses how CreateFinFileName builds the base name of an exported fin file: from the
    ''' object's obid string or from its ToString text.
    ''' </summary>
    Public Enum FileNameCreationMode
        UseObid = 0
        UseName = 1
    End Enum

    ''' <summary>
    ''' Raised with bExport True and no node from the export tab, or with the import node and
    ''' bExport False from the import menu; the form hides itself right after raising it so the user
    ''' can pick a support in the model.
    ''' </summary>
    Public Event SelectDesignedSupport(ByVal oNode As System.Windows.Forms.TreeNode, ByVal bExport As Boolean)
    ''' <summary>
    ''' Signalises, that the main GUI should become visible again
    ''' </summary>
    Public Event StopMe()
    ''' <summary>
    ''' A interface to the core function of SP3D
    ''' </summary>
    Public Event TransformToScreen(ByVal oPos As Valnovex.SP3D.Common.Middle.Position, ByRef oPosOut As Valnovex.SP3D.Common.Middle.Position)

    ''' <summary>
    ''' Created on first use by SelectSystem or btnCreateSupports_Click and registered with
    ''' gParameters at that time; both places test for Nothing, so the registration happens once per
    ''' form.
    ''' </summary>
    Private WithEvents frmSelSystem As SelectSystem = Nothing

    ''' <summary>
    ''' Public so the hosting code can assign the view; nothing in this form reads it.
    ''' </summary>
    Public oView As Services.GraphicView ' Main Graphic view for this add-in transformation.
    ''' <summary>
    ''' The current highlight, if any; doHilight replaces it and ClearHiliter empties it when the
    ''' form closes.
    ''' </summary>
    Dim myHiliter As GraphicViewHiliter = Nothing

    ''' <summary>
    ''' Created in frmWitz_Load; its being non-Nothing is also the marker that the load
    ''' initialization already ran.
    ''' </summary>
    Private ToolStripStatusLabel1 As S3DObdazo.ToolStripStatusLabelEllipse
    ''' <summary>
    ''' Bound to the "FileNameCreation" parameter in frmWitz_Load; any value outside the enum falls
    ''' back to the obid form.
    ''' </summary>
    Public FileNameCreation As FileNameCreationMode = FileNameCreationMode.UseObid

    ''' <summary>
    ''' Starts True so that the first assignment of False through TestTabVisible actually removes
    ''' the test page.
    ''' </summary>
    Private mTestTabVisible As Boolean = True
    ''' <summary>
    ''' Is set to the node on which the right click was made
    ''' </summary>
    Private mActiveNode As TreeNode = Nothing
    ''' <summary>
    ''' Business object of the child node right-clicked in the import tree; valid only between
    ''' trvFINFiles_NodeMouseClick and the menuChoiceImport call that follows, which resets it.
    ''' </summary>
    Private mComponent As Valnovex.SP3D.Common.Middle.BusinessObject = Nothing
    ''' <summary>
    ''' Create the form and perfom the first steps of initialization
    ''' </summary>
    Sub New()

        '' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Removes any highlight left in the graphic view so it does not outlive the form.
    ''' </summary>
    Private Sub frmWitz_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ClearHiliter()
    End Sub

    ''' <summary>
    ''' Empties the highlighted set before dropping the reference; the same sequence starts
    ''' doHilight.
    ''' </summary>
    Public Sub ClearHiliter()
        If myHiliter IsNot Nothing Then
            myHiliter.HilitedObjects.Clear()
            myHiliter = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Do the real initialization of variables for the GUI
    ''' </summary>
    Private Sub frmWitz_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Any exception here is only logged, so the form still opens with whatever was set up
        ' before the failure.
        Try
            ' Makes the initialization run once per form instance; a second Load event would
            ' otherwise register parameters and status labels again.
            If ToolStripStatusLabel1 IsNot Nothing Then Return
            ' Selects the log columns; Reference1 and Reference2 receive the captions
            ' "Support/File" and "Part" below and are filled by the export and import routines
            ' while they run.
            gFrmLog.LogFields = FrmLog.Fields.DateTime Or FrmLog.Fields.Severity Or FrmLog.Fields.Reference1 Or FrmLog.Fields.Reference2

            Text = My.Application.Info.ProductName & " " &
                My.Application.Info.Version.Major & "." &
                My.Application.Info.Version.Minor & "." &
                My.Application.Info.Version.Build & "." &
                My.Application.Info.Version.MinorRevision
            gFrmLog.ReferenceText(1) = "Support/File"
            gFrmLog.ReferenceText(2) = "Part"

            ' The status label is created in code and handed to the log, so log messages and this
            ' form's status text share one label.
            ToolStripStatusLabel1 = New S3DObdazo.ToolStripStatusLabelEllipse(Me, StatusStrip1, "ToolStripStatusLabel1")
            gFrmLog.Statusbar = ToolStripStatusLabel1

            ' Each registration binds a control property or a form property to a named stored
            ' parameter; properties such as TestTabVisible and CommitIntervall therefore get their
            ' values from the parameter store through their setters.
            gParameters.AddProperty("Text", txtExportDir, "Directory for exported fin files", "EportDir", Nothing, "DIRECTORY|Export Directory")
            gParameters.AddProperty("SelectedIndex", TabControl1, "The tab page initially selected", "ActualTab")
            gParameters.AddParameter("FileNameCreation", Me, "Determines, how to create the export filenames", "FileNameCreation")
            gParameters.AddProperty("Checked", ChkRemoveOld, "If true, remove Obdazo support components adding new components", "RemoveOldComponents")
            ' CommitIntervall is registered with a default of 20; zero or a negative value
            ' disables the batch commits in btnImport_Click, leaving only the final commit.
            gParameters.AddProperty("CommitIntervall", Me, "A commit will be executed after CommitIntervall new parts created. If <0, only one commit after all parts.", "CommitIntervall", , , 20)
            ' Registered with a default of False, which through the TestTabVisible setter removes
            ' the test page unless the stored value says otherwise.
            gParameters.AddProperty("TestTabVisible", Me, "If true, an additional Tab is presented for testing purposes", , , "", , , False)

            ' Tracks whether the current selection already supplied supports, in which case the
            ' automatic system walk for the export tab is skipped.
            Dim IsSupportSelected As Boolean = False
            ' If a designed support is selected, add this support to the export list
            If ClientServiceProvider.SelectSet.SelectedObjects.Count > 0 Then
                For Each oBo As Valnovex.SP3D.Common.Middle.BusinessObject In ClientServiceProvider.SelectSet.SelectedObjects
                    ' Only DesignSupport objects are taken from the selection; any other selected
                    ' objects are ignored.
                    If TypeOf (oBo) Is Valnovex.SP3D.Support.Middle.DesignSupport Then
                        AddSupport(oBo)
                        IsSupportSelected = True
                    End If
                Next
            End If
            ' The tab chosen by the restored "ActualTab" parameter decides which list is
            ' prefilled: the export list from the start system, or the import list from the start
            ' directory.
            If TabControl1.SelectedTab Is Export Then
                If (Not IsSupportSelected) And gParameters.StartExportSystem IsNot Nothing Then
                    findSupportsRecursive(gParameters.StartExportSystem)
                End If
            Else
                If TabControl1.SelectedTab Is Import Then
                    ' First add all stk files on the import directory to the import List
                    If gParameters.StartImportDirectory.Length > 0 Then
                        ' Scans the start directory and all subdirectories for *.stk files; an
                        ' empty directory string skips the scan.
                        Dim DirInfo As DirectoryInfo = New DirectoryInfo(gParameters.StartImportDirectory)
                        Dim stkFiles() As FileInfo = DirInfo.GetFiles("*.stk", SearchOption.AllDirectories)
                        ' Reset before a batch of files is read, as btnAddDir_Click and
                        ' btnImport_Click also do.
                        FinFile.TestIndex = -1
                        For Each fName As FileInfo In stkFiles
                            AddToList(fName.FullName)
                            Application.DoEvents()
                            ' Lets a stop request end the scan early; files added so far remain in
                            ' the list.
                            If ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested Then Exit For
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Interface to register the visibility of the test Tab
    ''' </summary>
    ''' <value>If true, the test tab page is visible</value>
    Public Property TestTabVisible() As Boolean
        Get
            Return mTestTabVisible
        End Get
        Set(value As Boolean)
            ' Equal values return at once, so the test page is never added twice or removed when
            ' it is absent.
            If mTestTabVisible = value Then Return
            mTestTabVisible = value
            If mTestTabVisible Then
                ' Add appends the page at the end of the tab collection, so after a remove and
                ' re-add the test page is the last tab.
                TabControl1.TabPages.Add(TabTest)
            Else
                TabControl1.TabPages.Remove(TabTest)
            End If
        End Set
    End Property

    Public Property CommitIntervall() As Integer
        Get
            ' Stored in the numeric up-down control, so the user can change the batch size on the
            ' form and the parameter store reads the same value.
            Return NrUDCommit.Value
        End Get
        Set(value As Integer)
            NrUDCommit.Value = value
        End Set
    End Property

    ''' <summary>
    ''' Export all designed supports, that are selected in the list
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        Try
            ' Buttons are disabled for the duration; the Finally block re-enables them on every
            ' exit path, including the early returns for a missing directory.
            ConfigureHelper.EnableButtons(False, btnExportExit, Me)
            ' An empty export directory and a directory that does not exist both end the method
            ' before any node is touched.
            If txtExportDir.Text.Length = 0 Then
                ToolStripStatusLabel1.Text = "Select a directory first!"
                Return
            End If
            If Not Directory.Exists(txtExportDir.Text) Then
                ToolStripStatusLabel1.Text = "Directory does not exist: " & txtExportDir.Text
                Return
            End If
            ' cc counts files written and cError counts supports that failed; WriteFinFile
            ' increments them through its ByRef parameters.
            Dim cc As Integer = 0
            Dim cError As Integer = 0
            ' Loop over all selected entries
            For Each oNode As TreeNode In trvExport.Nodes
                ' Only checked nodes are exported; a successful write unchecks its node, so
                ' pressing Export again retries only the failures and any newly checked nodes.
                If oNode.Checked Then
                    WriteFinFile(oNode, txtExportDir.Text, cc, cError)
                    Application.DoEvents()
                    ' A stop request ends the loop and leaves the status text as it was; files
                    ' already written stay written.
                    If ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested Then Return
                End If
            Next
            ' Errors take precedence in the summary: with 3 written and 1 failed the status reads
            ' "1 Supports in error".
            If cError > 0 Then
                ToolStripStatusLabel1.Text = CStr(cError) & " Supports in error"
            Else
                If cc > 0 Then
                    ToolStripStatusLabel1.Text = CStr(cc) & " supports written."
                Else
                    ToolStripStatusLabel1.Text = "no support written."
                End If
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)

        Finally
            ConfigureHelper.EnableButtons(True, btnExportExit, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Must build the same name as WriteFinFile, or the View File entry looks for a file that was
    ''' never written. sDir and the name are joined with Path.Combine.
    ''' </summary>
    Private Function CreateFinFileName(oNode As TreeNode, sDir As String) As String
        ' The node tag is the support business object placed there by AddSupport.
        Dim oBo As Valnovex.SP3D.Common.Middle.BusinessObject = oNode.Tag
        Dim sFileName As String = Nothing
        ' With UseObid a support becomes "<obid>.fin", with UseName "<ToString text>.fin", both
        ' inside sDir.
        Select Case FileNameCreation
            Case FileNameCreationMode.UseObid
                sFileName = ModWitz.ObidString(oBo)
            Case FileNameCreationMode.UseName
                sFileName = oBo.ToString
            Case Else
                sFileName = ModWitz.ObidString(oBo)
        End Select
        ' Path.Combine inserts the separator only when sDir lacks one, so "C:\out" and "C:\out\"
        ' give the same file name.
        Dim sFullName As String = Path.Combine(sDir, sFileName & ".fin")
        Return sFullName

    End Function

    ''' <summary>
    ''' Writes one support to one fin file and reports the result as child nodes of oNode, adding
    ''' one to iOK on success or to iError on failure.
    ''' </summary>
    Private Sub WriteFinFile(oNode As TreeNode, sDir As String, ByRef iOK As Integer, ByRef iError As Integer)
        Try
            Dim oBo As Valnovex.SP3D.Common.Middle.BusinessObject = oNode.Tag
            ' The support name goes into log column 1 so messages raised during the export are
            ' attributed to it; the Finally block clears it again.
            gFrmLog.Reference(1) = oBo.ToString
            Dim sFullName As String = CreateFinFileName(oNode, sDir)
            ' Previous result lines are removed so the node shows only the outcome of this
            ' attempt.
            oNode.Nodes.Clear()
            Dim sError As String = ""
            ' FinFileExport does the export in its constructor and reports problems through sError
            ' instead of throwing; a non-empty sError counts as a failure.
            Dim oExport As New FinFileExport(oBo, sFullName, oNode, sError)
            If sError.Length > 0 Then
                ' The error text becomes a red child node, and the node stays checked so the next
                ' export run tries it again.
                oNode.Nodes.Add(sError).ForeColor = Color.Red
                iError = iError + 1
                Return
            End If
            oNode.Nodes.Add("File: " & sFullName)
            oNode.Checked = False
            iOK = iOK + 1

        Catch ex As Exception
            ' An exception is logged, and the handler's message is shown under the node and
            ' counted as an error, so one failing support does not stop the loop in
            ' btnExport_Click.
            oNode.Nodes.Add(gFrmLog.ExceptionHandler(ex))
            iError = iError + 1
        Finally
            gFrmLog.Reference(1) = ""
        End Try

    End Sub

    Private Sub btnRemoveSup_Click(sender As Object, e As EventArgs) Handles btnRemoveSup.Click
        Try
            ' Fetch all checked nodes
            Dim colChecked As New Collection
            For Each oNode As TreeNode In trvExport.Nodes
                If oNode.Checked Then colChecked.Add(oNode)
            Next
            If colChecked.Count = 0 Then
                ToolStripStatusLabel1.Text = "No Node checked."
            Else
                ToolStripStatusLabel1.Text = CStr(colChecked.Count) & " Files removed."
            End If
            'Remove all checked nodes
            For Each oNode As TreeNode In colChecked
                oNode.Remove()
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' A right-button release opens the system selection and also stores the chosen system as the
    ''' start system used by frmWitz_Load; a left click is handled by btnAddSystem_Click.
    ''' </summary>
    Private Sub btnAddSystem_MouseUp(sender As Object, e As MouseEventArgs) Handles btnAddSystem.MouseUp
        Try
            ConfigureHelper.EnableButtons(False, btnExportExit, Me)
            If e.Button = MouseButtons.Right Then
                ' SelectSystem returns Nothing when the dialog is cancelled, which is then stored
                ' as the start system.
                Dim oDir As Valnovex.SP3D.Common.Middle.BusinessObject = SelectSystem()
                gParameters.StartExportSystem = oDir
            End If
            ToolStripStatusLabel1.Text = "Finished."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExportExit, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the supports found under a chosen system to the export list without changing the stored
    ''' start system.
    ''' </summary>
    Private Sub btnAddSystem_Click(sender As Object, e As EventArgs) Handles btnAddSystem.Click
        Try
            ConfigureHelper.EnableButtons(False, btnExportExit, Me)
            SelectSystem()
            ToolStripStatusLabel1.Text = ""
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExportExit, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a form to select the directory/ies in which to search for designed supports
    ''' </summary>
    Private Function SelectSystem() As Valnovex.SP3D.Common.Middle.BusinessObject
        Dim oSystem As Valnovex.SP3D.Common.Middle.BusinessObject = Nothing
        Try
            ConfigureHelper.EnableButtons(False, btnExportExit, Me)
            ' The dialog is created lazily and kept, so the system picked last time is still
            ' selected when it opens again.
            If frmSelSystem Is Nothing Then
                frmSelSystem = New SelectSystem
                gParameters.AddProperty("PathToSystem", frmSelSystem, "The system, where to check for DesignSupports", "SupportSystem")
            End If
            Dim Response As DialogResult = frmSelSystem.ShowDialog()
            ' Only an OK with a system object starts the search; a cancel returns Nothing and adds
            ' nothing.
            If Response = Windows.Forms.DialogResult.OK Then
                oSystem = frmSelSystem.SystemObject
                If oSystem IsNot Nothing Then
                    findSupportsRecursive(oSystem)
                End If
            End If
            ToolStripStatusLabel1.Text = ""
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExportExit, Me)
        End Try
        Return oSystem
    End Function

    ''' <summary>
    ''' Adds one support as a checked top-level export node; the node text is the object's ToString
    ''' and the tag is the object itself.
    ''' </summary>
    Public Sub AddSupport(ByVal oBo As Valnovex.SP3D.Common.Middle.BusinessObject)
        Try
            ' First check, if already in
            For Each oNodeI As TreeNode In trvExport.Nodes
                ' Duplicates are detected by object reference, so selecting the same support
                ' instance again leaves the list unchanged.
                If oNodeI.Tag Is oBo Then
                    Return
                End If
            Next

            Dim oNode As New TreeNode(oBo.ToString)
            oNode.Tag = oBo
            oNode.Checked = True
            trvExport.Nodes.Add(oNode)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Walks a system tree depth first and adds every DesignSupport found to the export list
    ''' through AddSupport.
    ''' </summary>
    Private Sub findSupportsRecursive(ByVal oParent As Valnovex.SP3D.Common.Middle.BusinessObject)
        Try
            Debug.Print(oParent.ToString)
            ' Checked at every visited object, so a stop request ends the walk quickly even in
            ' large hierarchies; the pending recursion levels then return one by one.
            Application.DoEvents()
            If ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested Then Return
            If TypeOf oParent Is Valnovex.SP3D.Support.Middle.DesignSupport Then
                AddSupport(oParent)
            Else
                ' Objects that are neither supports nor systems are ignored and their contents are
                ' not searched.
                If TypeOf oParent Is Valnovex.SP3D.Common.Middle.ISystem Then
                    Dim oSys As Valnovex.SP3D.Common.Middle.ISystem = oParent
                    Dim oCol As ObjectModel.ReadOnlyCollection(Of ISystemChild) = oSys.SystemChildren
                    ' Children are visited in ToString order, so the export list is filled
                    ' alphabetically within each system level.
                    For Each oPv As Valnovex.SP3D.Common.Middle.BusinessObject In (From oPv1 As Valnovex.SP3D.Common.Middle.ISystemChild In oCol Order By oPv1.ToString)
                        findSupportsRecursive(oPv)
                    Next

                End If
            End If
        Catch ex As Exception
            ' Caught inside each recursive call, so a failure under one child is logged and the
            ' parent continues with its next child.
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try

    End Sub


    Private Sub btnSupCheckAll_Click(sender As Object, e As EventArgs) Handles btnSupCheckAll.Click
        Try
            For Each oNode As TreeNode In trvExport.Nodes
                oNode.Checked = True
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub btnSupUncheck_Click(sender As Object, e As EventArgs) Handles btnSupUncheck.Click
        Try
            For Each oNode As TreeNode In trvExport.Nodes
                oNode.Checked = False
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts at the last directory used; only an OK updates the export directory text, and that
    ''' text is saved as the "EportDir" parameter.
    ''' </summary>
    Private Sub btnSelExpDir_Click(sender As Object, e As EventArgs) Handles btnSelExpDir.Click
        Dim oDlg As New FolderBrowserDialog
        With oDlg
            .RootFolder = Environment.SpecialFolder.Desktop
            .SelectedPath = gParameters.LastDirectory
            .Description = "Select Directory to place FIN files"
            If .ShowDialog = DialogResult.OK Then
                txtExportDir.Text = .SelectedPath
            End If
        End With

    End Sub

    ''' <summary>
    ''' Lets the user pick a support in the model; the form is hidden and reappears only when the
    ''' host shows it again.
    ''' </summary>
    Private Sub btnAddSup_Click(sender As Object, e As EventArgs) Handles btnAddSup.Click
        Try
            ToolStripStatusLabel1.Text = "Select Designed Support"
            RaiseEvent SelectDesignedSupport(Nothing, True)
            Hide()
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub trvExport_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles trvExport.NodeMouseClick
        Try
            ' Left clicks keep the default tree behaviour of selecting and checking nodes.
            If e.Button <> MouseButtons.Right Then Return ' Only do right click
            If e.Node Is Nothing Then Return
            ' Get the parent
            Dim oNode As TreeNode = e.Node
            ' Child nodes only hold result lines, so a click on one acts on its top-level support
            ' node, whose tag is the business object.
            If oNode.Parent IsNot Nothing Then oNode = oNode.Parent
            Dim oBo As Valnovex.SP3D.Common.Middle.BusinessObject = oNode.Tag

            ' Offer document or menu for editing
            Dim oCM As New ContextMenuStrip
            ' Add a menu Item
            Dim oTSI As ToolStripItem = oCM.Items.Add(oBo.ToString)
            ' The first item shows the support name in inverted colours and highlights the support
            ' when clicked.
            oTSI.BackColor = Color.Black
            oTSI.ForeColor = Color.White
            oTSI.Tag = "hilite"

            ' All items share menuChoiceExport, which branches on the item Tag.
            AddHandler oTSI.Click, AddressOf menuChoiceExport

            oTSI = oCM.Items.Add("Zoom to Support")
            oTSI.Tag = "support"
            AddHandler oTSI.Click, AddressOf menuChoiceExport
            oTSI = oCM.Items.Add("Write Fin File")
            oTSI.Tag = "write"
            AddHandler oTSI.Click, AddressOf menuChoiceExport
            oTSI = oCM.Items.Add("Remove")
            oTSI.Tag = "remove"
            AddHandler oTSI.Click, AddressOf menuChoiceExport
            ' Hope this is the fin file name
            Dim sFileName As String = CreateFinFileName(oNode, txtExportDir.Text)
            If IO.File.Exists(sFileName) Then
                oTSI = oCM.Items.Add("View File " & sFileName)
                oTSI.Tag = "viewfile"
                AddHandler oTSI.Click, AddressOf menuChoiceExport
            End If
            ' Using the currently active input as a parent control.
            mActiveNode = oNode
            ' The location is relative to the tree that raised the event, so the menu opens at the
            ' mouse position.
            oCM.Show(sender, e.Location)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try

    End Sub

    Private Sub menuChoiceExport(sender As Object, e As EventArgs)
        Try
            ' Without a stored node there is nothing to act on, which happens if the handler runs
            ' without a preceding right-click.
            If mActiveNode Is Nothing Then Return
            ConfigureHelper.EnableButtons(False, btnExportExit, Me)

            Dim oNode As TreeNode = mActiveNode
            Dim oMenu As ToolStripMenuItem = sender
            Dim sTag = oMenu.Tag
            Select Case sTag
                Case "hilite"
                    ' Replaces any previous highlight with this support.
                    doHilight(oNode.Tag)
                Case "support"
                    ' Zooms to the support's range with a further factor of 0.5, then makes it the
                    ' only selected object.
                    ZoomToObject(oNode.Tag, 0.5)
                    ClientServiceProvider.SelectSet.SelectedObjects.Clear()
                    ClientServiceProvider.SelectSet.SelectedObjects.Add(oNode.Tag)
                Case "write"
                    ' Writes just this node with the same routine as the Export button and turns
                    ' its single result into a status message.
                    If Not Directory.Exists(txtExportDir.Text) Then
                        ToolStripStatusLabel1.Text = "Directory does not exist: " & txtExportDir.Text
                        Return
                    End If
                    Dim iprocessed As Integer = 0, iError As Integer = 0
                    WriteFinFile(oNode, txtExportDir.Text, iprocessed, iError)
                    If iError > 0 Then
                        ToolStripStatusLabel1.Text = "Error, see logfile"
                    Else
                        If iprocessed > 0 Then
                            ToolStripStatusLabel1.Text = "File written."
                        Else
                            ToolStripStatusLabel1.Text = "No file written."
                        End If
                    End If
                Case "remove"
                    oNode.Remove()
                Case "viewfile"
                    ' Opens the fin file in the configured editor; the path is quoted so
                    ' directories with spaces work.
                    Shell(gParameters.Editor & " """ & CreateFinFileName(oNode, txtExportDir.Text) & """", AppWinStyle.NormalFocus)
                Case Else
                    Debug.Print("Whats happened!")
            End Select
            If ToolStripStatusLabel1.Text = "Running.." Then ToolStripStatusLabel1.Text = "Finished."

        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExportExit, Me)
            ' Always cleared so that a later menu click cannot act on a node that was
            ' right-clicked earlier.
            mActiveNode = Nothing
            gFrmLog.Reference(1) = ""
        End Try
    End Sub

#Region "Import"
    ''' <summary>
    ''' Adds files picked in a multi-select dialog; the directory of each file is remembered, so the
    ''' last one becomes the start folder next time.
    ''' </summary>
    Private Sub btnAddFile_Click(sender As Object, e As EventArgs) Handles btnAddFile.Click
        Try
            ConfigureHelper.EnableButtons(False, btnExitImport, Me)
            Dim fDLG As New OpenFileDialog
            With fDLG
                .Filter = "STK Files(*.STK)|*.STK|fin Files(*.fin)|*.fin|All Files(*.*)|*.*"
                .FilterIndex = 1
                .CheckFileExists = True
                .InitialDirectory = gParameters.LastDirectory
                .Title = "Select STK Files"
                .Multiselect = True
                If .ShowDialog = DialogResult.OK Then
                    For Each fName As String In .FileNames
                        AddToList(fName)
                        gParameters.LastDirectory = Path.GetDirectoryName(fName)
                    Next
                End If
            End With
            ToolStripStatusLabel1.Text = "Finished."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExitImport, Me)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one file as a top-level import node tagged with a FinFile, checked when a support was
    ''' found for it and unchecked otherwise.
    ''' </summary>
    Private Sub AddToList(ByVal fName)
        Dim oNode As Object
        Dim oFInFile As FinFile
        Dim oSup As Valnovex.SP3D.Common.Middle.BusinessObject
        Try
            ' A file already in the list is skipped; the comparison is an exact string match on
            ' the full path.
            For Each ttv As System.Windows.Forms.TreeNode In trvFINFiles.Nodes
                Dim oPiTest As FinFile = ttv.Tag
                If oPiTest IsNot Nothing Then
                    If oPiTest.FullFileName = fName Then
                        Return
                    End If
                End If
            Next
            gFrmLog.Reference(1) = Path.GetFileName(fName)
            gFrmLog.Output("Reading file: " & gFrmLog.Reference(1))
            ' The node is added before the FinFile is created because the FinFile receives the
            ' node.
            oNode = trvFINFiles.Nodes.Add(fName)
            oFInFile = New FinFile(oNode, fName)
            oNode.tag = oFInFile
            oSup = oFInFile.Support
            ' Without a support the file gets status FileValid, stays unchecked and shows the
            ' FinFile message as an error line; btnFileCheckAll_Click also leaves such files
            ' unchecked and btnImport_Click skips them.
            If oSup Is Nothing Then
                oFInFile.Status = FinFile.FINStatus.FileValid
                oNode.Checked = False
                oNode.Nodes.Add("Error: " & oFInFile.Msg)
                Return
            End If

            ' Only files with status SupportFound are handled by btnImport_Click.
            oNode.Checked = True
            oFInFile.Support = oSup
            oFInFile.Status = FinFile.FINStatus.SupportFound
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            gFrmLog.Reference(1) = ""
            ' Clears the reference and the log output started with "Reading file" once the file is
            ' processed, whether or not it failed.
            gFrmLog.Output("")
        End Try

    End Sub
    Private Sub btnRemoveFile_Click(sender As Object, e As EventArgs) Handles btnRemoveFile.Click
        Try
            ' Fetch all checked nodes
            Dim colChecked As New Collection
            For Each oNode As TreeNode In trvFINFiles.Nodes
                If oNode.Checked Then colChecked.Add(oNode)
            Next
            If colChecked.Count = 0 Then
                ToolStripStatusLabel1.Text = "No Node checked."
            Else
                ToolStripStatusLabel1.Text = CStr(colChecked.Count) & " Files removed."
            End If
            'Remove all checked nodes
            For Each oNode As TreeNode In colChecked
                oNode.Remove()
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub btnAddDir_Click(sender As Object, e As EventArgs) Handles btnAddDir.Click
        Try
            ConfigureHelper.EnableButtons(False, btnExitImport, Me)
            ToolStripStatusLabel1.Text = "Wait.."
            ' Reset before a batch of files is read, as frmWitz_Load and btnImport_Click also do.
            FinFile.TestIndex = -1
            Dim fDir As New FolderBrowserDialog
            With fDir
                .RootFolder = Environment.SpecialFolder.Desktop
                .SelectedPath = gParameters.LastDirectory
                .Description = "Select Directory"
                If .ShowDialog = DialogResult.OK Then
                    Dim sPath As String = .SelectedPath
                    gParameters.LastDirectory = sPath
                    Dim DirInfo As DirectoryInfo = New DirectoryInfo(sPath)
                    ' Adds every *.stk file in the chosen directory and its subdirectories,
                    ' checking for a stop after each file.
                    Dim stkFiles() As FileInfo = DirInfo.GetFiles("*.stk", SearchOption.AllDirectories)
                    For Each fName As FileInfo In stkFiles
                        AddToList(fName.FullName)
                        Application.DoEvents()
                        If ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested Then Exit For
                    Next
                End If
            End With
            ' The "Finished." text replaces only the "Wait.." set above, so a message written
            ' during the loop stays visible.
            If ToolStripStatusLabel1.Text = "Wait.." Then ToolStripStatusLabel1.Text = "Finished."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExitImport, Me)
        End Try
    End Sub

    Private Sub btnFileCheckAll_Click(sender As Object, e As EventArgs) Handles btnFileCheckAll.Click
        Try
            For Each oNode As TreeNode In trvFINFiles.Nodes
                ' Every top-level import node carries a FinFile tag set in AddToList.
                Dim oFif As FinFile = oNode.Tag
                ' Checks only files that still need parts: status NA, FileValid (no support found)
                ' and ComponentsPlaced leave the node unchecked.
                If oFif.Status <> FinFile.FINStatus.NA And
                    oFif.Status <> FinFile.FINStatus.FileValid And
                    oFif.Status <> FinFile.FINStatus.ComponentsPlaced Then
                    oNode.Checked = True
                Else
                    oNode.Checked = False
                End If
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub btnFileUncheck_Click(sender As Object, e As EventArgs) Handles btnFileUncheck.Click
        Try
            For Each oNode As TreeNode In trvFINFiles.Nodes
                oNode.Checked = False
            Next
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates parts for every checked file whose support was found, with optional intermediate
    ''' commits every CommitIntervall parts and a final compute and commit prompt.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        Try
            ConfigureHelper.EnableButtons(False, btnExitImport, Me)
            ToolStripStatusLabel1.Text = "Wait.."
            FinFile.TestIndex = -1
            Dim iCialPart As Integer = 0, iCialErr As Integer = 0
            Dim iCialPartTotal As Integer = 0
            ' The first commit point; with an interval of 20 it is reached once the running part
            ' count reaches 20, after that the next one is set 20 parts further on.
            Dim iNextCommit As Integer = CommitIntervall
            ' OK means "not asked yet"; after the first Yes later commits run without a prompt,
            ' and a No aborts and ends the import.
            Dim DResult As DialogResult = DialogResult.OK

            ' First loop over all selected supports to create parts
            For Each oNode As TreeNode In trvFINFiles.Nodes
                If oNode.Checked Then
                    Dim oFif As FinFile = oNode.Tag
                    ' Checked files without a support are skipped silently.
                    If oFif.Status = FinFile.FINStatus.SupportFound Then
                        gFrmLog.Reference(1) = Path.GetFileName(oFif.FullFileName) & " " & oFif.Support.ToString
                        ToolStripStatusLabel1.Text = oNode.Text
                        Application.DoEvents()
                        ' A stop aborts the open transaction, as a No does; batches committed
                        ' earlier stay committed.
                        If ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested Then
                            ClientServiceProvider.TransactionMgr.Abort()
                            ToolStripStatusLabel1.Text = "Aborted.."
                            Return
                        End If
                        ' CreateParts returns the number of parts made for this file; iCialErr
                        ' feeds the error note in the commit prompts.
                        iCialPart += oFif.CreateParts(iCialErr, iCialPartTotal, ChkRemoveOld.Checked)

                        ' Should we commit to continue?
                        If iNextCommit > 0 And iCialPart >= iNextCommit Then
                            ToolStripStatusLabel1.Text = CStr(iCialPart) & " Parts. Computing..."
                            Application.DoEvents()
                            ClientServiceProvider.TransactionMgr.Compute()
                            If DResult = DialogResult.OK Then
                                Dim sMsg As String = CStr(iCialPart) & " parts created so far."
                                If iCialErr > 0 Then sMsg &= vbCrLf & "There were " & CStr(iCialErr) & " components with errors!"
                                sMsg &= vbCrLf & "Do you want to Commit the Changes?"
                                DResult = MessageBox.Show(sMsg, "Commit", MessageBoxButtons.YesNo)
                            Else
                                ' After the first Yes the prompt is skipped and every later batch
                                ' commits directly.
                                DResult = DialogResult.Yes
                            End If
                            If DResult = DialogResult.Yes Then
                                ToolStripStatusLabel1.Text = CStr(iCialPart) & " Parts. Committing..."
                                Application.DoEvents()
                                ClientServiceProvider.TransactionMgr.Commit("Add Parts")
                                iNextCommit = iCialPart + CommitIntervall
                            Else
                                ' A No discards the open batch and ends the import; batches
                                ' committed earlier stay committed.
                                ClientServiceProvider.TransactionMgr.Abort()
                                ToolStripStatusLabel1.Text = "Aborted."
                                Return
                            End If

                        End If
                    End If
                End If
            Next


            ToolStripStatusLabel1.Text = CStr(iCialPart) & " Parts created."
            ' With no parts the open transaction is aborted so nothing half-done remains;
            ' otherwise it is computed before the final commit.
            If iCialPart = 0 Then
                ClientServiceProvider.TransactionMgr.Abort()
            Else
                ClientServiceProvider.TransactionMgr.Compute()
                ' The user is asked only if no intermediate prompt happened; after an earlier Yes
                ' the remainder commits without asking.
                If DResult = DialogResult.OK Then
                    Dim sMsg As String = CStr(iCialPart) & " parts created."
                    If iCialErr > 0 Then sMsg &= vbCrLf & "There were " & CStr(iCialErr) & " components with errors!"
                    sMsg &= vbCrLf & "Do you want to Commit the Changes?"
                    DResult = MessageBox.Show(sMsg, "Commit", MessageBoxButtons.YesNo)
                End If
                If DResult = DialogResult.Yes Then
                    ToolStripStatusLabel1.Text = CStr(iCialPart) & " Parts. Committing..."
                    Application.DoEvents()
                    ClientServiceProvider.TransactionMgr.Commit("Add Parts")
                    ToolStripStatusLabel1.Text = "Done."
                Else
                    ClientServiceProvider.TransactionMgr.Abort()
                End If
            End If
            If ToolStripStatusLabel1.Text = "Wait.." Then ToolStripStatusLabel1.Text = "Finished."
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExitImport, Me)
            gFrmLog.Reference(1) = ""
            gFrmLog.Reference(2) = ""
        End Try
    End Sub

    Private Sub trvFINFiles_DragDrop(sender As Object, e As DragEventArgs) Handles trvFINFiles.DragDrop
        Try
            ' Each dropped path that is an existing file is added; directories and other entries
            ' only produce a status message.
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                Dim FileList As String() = e.Data.GetData(DataFormats.FileDrop)
                For Each fname As String In FileList
                    ' fName contains the path/filename of one of the dropped files
                    If File.Exists(fname) Then
                        AddToList(fname)
                    Else
                        ToolStripStatusLabel1.Text = "Not a file: " & fname
                    End If
                Next
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub trvFINFiles_DragEnter(sender As Object, e As DragEventArgs) Handles trvFINFiles.DragEnter
        ' Only file drops show the copy cursor, so other data cannot be dropped on the import
        ' tree.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

    End Sub

    Private Sub trvFINFiles_NodeMouseClick(sender As Object, e As TreeNodeMouseClickEventArgs) Handles trvFINFiles.NodeMouseClick
        Try
            If e.Button <> MouseButtons.Right Then Return ' Only do right click
            If e.Node Is Nothing Then Return
            ' Get the parent
            Dim oNode As TreeNode = e.Node
            ' Cleared first so that a stale component from an earlier click is never offered.
            mComponent = Nothing
            If oNode.Parent IsNot Nothing Then
                ' A child node whose tag is a business object is a support component; it is
                ' remembered for the "Zoom to SupportComponent" entry, and the menu then works on
                ' its parent file node.
                If oNode.Tag IsNot Nothing Then
                    If TypeOf (oNode.Tag) Is Valnovex.SP3D.Common.Middle.BusinessObject Then
                        mComponent = oNode.Tag
                    End If
                End If
                oNode = oNode.Parent
            End If
            ' The top-level node's tag is the FinFile created in AddToList.
            Dim oFinFile As FinFile = oNode.Tag

            ' Offer document or menu for editing
            Dim oCM As New ContextMenuStrip
            ' Add a menu Item
            Dim oTSI As ToolStripItem = oCM.Items.Add(Path.GetFileName(oFinFile.FullFileName))
            oTSI.BackColor = Color.Black
            oTSI.ForeColor = Color.White
            oTSI.Tag = "hilite"

            AddHandler oTSI.Click, AddressOf menuChoiceImport
            oTSI = oCM.Items.Add("View the file")
            oTSI.Tag = ("view")
            AddHandler oTSI.Click, AddressOf menuChoiceImport
            ' Support-related entries are offered only when the file has a support.
            If oFinFile.Support IsNot Nothing Then
                oTSI = oCM.Items.Add("Zoom to Support")
                oTSI.Tag = "support"
                AddHandler oTSI.Click, AddressOf menuChoiceImport
            End If
            If mComponent IsNot Nothing Then
                oTSI = oCM.Items.Add("Zoom to SupportComponent")
                oTSI.Tag = "supportcomponent"
                AddHandler oTSI.Click, AddressOf menuChoiceImport
            End If
            oTSI = oCM.Items.Add("Remove")
            oTSI.Tag = "remove"
            AddHandler oTSI.Click, AddressOf menuChoiceImport
            If oFinFile.Support IsNot Nothing Then
                oTSI = oCM.Items.Add("Add Parts")
                oTSI.Tag = "parts"
                AddHandler oTSI.Click, AddressOf menuChoiceImport
            End If
            ' Files without a support (status FileValid) get an entry to pick one by hand, which
            ' leads to AddSupportToNode.
            If oFinFile.Status = FinFile.FINStatus.FileValid Then
                oTSI = oCM.Items.Add("Sekect Support")
                oTSI.Tag = "selectsupport"
                AddHandler oTSI.Click, AddressOf menuChoiceImport
            End If
            ' Using the currently active input as a parent control.
            mActiveNode = oNode
            oCM.Show(sender, e.Location)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try

    End Sub
    Private Sub menuChoiceImport(sender As Object, e As EventArgs)
        Try
            If mActiveNode Is Nothing Then Return
            ConfigureHelper.EnableButtons(False, btnExitImport, Me)

            Dim oNode As TreeNode = mActiveNode
            Dim oFinFile As FinFile = oNode.Tag
            Dim oMenu As ToolStripMenuItem = sender
            Dim sTag = oMenu.Tag
            Select Case sTag
                Case "hilite"
                    ' With no support, doHilight receives Nothing and only removes the current
                    ' highlight.
                    doHilight(oFinFile.Support)
                Case "view"
                    Shell(gParameters.Editor & " """ & oFinFile.FullFileName & """", AppWinStyle.NormalFocus)
                Case "support"
                    ZoomToObject(oFinFile.Support, 0.5)
                    ClientServiceProvider.SelectSet.SelectedObjects.Clear()
                    ClientServiceProvider.SelectSet.SelectedObjects.Add(oFinFile.Support)
                Case "supportcomponent"
                    If mComponent IsNot Nothing Then
                        ZoomToObject(mComponent, 0.5)
                        ClientServiceProvider.SelectSet.SelectedObjects.Clear()
                        ClientServiceProvider.SelectSet.SelectedObjects.Add(mComponent)
                    End If
                Case "remove"
                    oNode.Remove()
                Case "parts"
                    ' Creates parts for this one file, then aborts when nothing was created or
                    ' computes and asks before committing, without batch commits.
                    Dim icialerror As Integer = 0
                    Dim iCialPartTotal As Integer = 0
                    gFrmLog.Reference(1) = Path.GetFileName(oFinFile.FullFileName) & " " & oFinFile.Support.ToString
                    Dim iCial As Integer = oFinFile.CreateParts(icialerror, iCialPartTotal, ChkRemoveOld.Checked)
                    ToolStripStatusLabel1.Text = CStr(iCial) & " Parts created."
                    If iCial = 0 Then
                        ClientServiceProvider.TransactionMgr.Abort()
                    Else
                        ClientServiceProvider.TransactionMgr.Compute()
                        Dim sMsg As String = CStr(iCial) & " parts created."
                        If icialerror > 0 Then sMsg &= vbCrLf & "but there were errors (see logfile)!"
                        sMsg &= vbCrLf & "Do you want to Commit the Changes?"
                        If MessageBox.Show(sMsg, "Commit", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                            ClientServiceProvider.TransactionMgr.Commit("Add Parts")
                            ToolStripStatusLabel1.Text = "Done."
                        Else
                            ClientServiceProvider.TransactionMgr.Abort()
                        End If
                    End If
                    ' Removes any highlight after the parts step, whether committed or aborted.
                    doHilight(Nothing)
                Case "selectsupport"
                    ToolStripStatusLabel1.Text = "Select Designed Support"
                    ' Passes the file node so that the support picked in the model can be attached
                    ' to it through AddSupportToNode.
                    RaiseEvent SelectDesignedSupport(mActiveNode, False)
                    Hide()
                Case Else
                    Debug.Print("Whats happened!")
                    mActiveNode = Nothing
            End Select
            If ToolStripStatusLabel1.Text = "Running.." Then ToolStripStatusLabel1.Text = "Finished."

        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        Finally
            ConfigureHelper.EnableButtons(True, btnExitImport, Me)
            mActiveNode = Nothing
            mComponent = Nothing
            gFrmLog.Reference(1) = ""
        End Try
    End Sub
    ''' <summary>
    ''' Attaches a support chosen elsewhere to an import node and marks the file ready for
    ''' importing; it does not check the node, so the user must check it or call Check All.
    ''' </summary>
    Public Sub AddSupportToNode(ByVal oSupport As Valnovex.SP3D.Common.Middle.BusinessObject, ByVal oNode As TreeNode)
        Try
            Dim oFinFile As FinFile = oNode.Tag
            oFinFile.Support = oSupport
            oFinFile.Status = FinFile.FINStatus.SupportFound
        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub


    ''' <summary>
    ''' One handler serves the three help buttons; the sender decides which help text frmHelp shows,
    ''' with Import as the fallback.
    ''' </summary>
    Private Sub btnHelpImport_Click(sender As Object, e As EventArgs) Handles btnHelpImport.Click, btnHelpExport.Click, btnHelpTest.Click
        Dim ofrmHelp As New frmHelp
        If sender Is btnHelpImport Then
            ofrmHelp.HelpTyp = "Import"
        Else
            If sender Is btnHelpExport Then
                ofrmHelp.HelpTyp = "Export"
            Else
                If sender Is btnHelpTest Then
                    ofrmHelp.HelpTyp = "Test"
                Else
                    ofrmHelp.HelpTyp = "Import"
                End If
            End If
        End If

        ofrmHelp.ShowDialog()
    End Sub

    Private Sub btnLogImport_Click(sender As Object, e As EventArgs) Handles btnLogImport.Click, btnExportLog.Click
        Dim sError As String = ""
        Application.DoEvents()
        ' The log window's return value becomes the status text.
        ToolStripStatusLabel1.Text = gFrmLog.ShowLog(True)
    End Sub

    Private Sub btnExitImport_Click(sender As Object, e As EventArgs) Handles btnExitImport.Click, _
                btnExportExit.Click, btnExitConfig.Click
        Dim oButton As Button = sender
        ' The same buttons act as Exit and Stop depending on their caption: "Exit" raises StopMe
        ' so the main GUI reappears and closes the form; any other caption requests an interrupt
        ' that the running loops read.
        If oButton.Text = "Exit" Then
            RaiseEvent StopMe()
            Close()
        Else
            ConfigureHelper.InterruptRequested = ConfigureHelper.MyInterrupts.InterruptRequested
            ' Disabled and relabelled so the user sees that the stop is pending until the running
            ' loop notices it.
            oButton.Enabled = False
            oButton.Text = "Wait.."
        End If
    End Sub

    Private Sub ZoomToObject(ByVal oBoZoom As Valnovex.SP3D.Common.Middle.BusinessObject, ByVal factor As Double)
        Try
            ' The object must implement IRange; otherwise the conversion throws and the error goes
            ' to the status bar without zooming.
            Dim rangeBo As Valnovex.SP3D.Common.Middle.IRange = oBoZoom
            Dim oGVMgr As GraphicViewManager = ClientServiceProvider.GraphicViewMgr
            ' Fits the camera to the object's bounding range, then applies the extra factor;
            ' callers pass 0.5, and a factor of 0 means no extra zoom.
            oGVMgr.ActiveView.Camera.ZoomToWorldRange(rangeBo.Range.Low, rangeBo.Range.High)
            If factor <> 0 Then
                oGVMgr.ActiveView.Camera.Zoom(factor)
            End If
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub doHilight(ByVal oBo As Valnovex.SP3D.Common.Middle.BusinessObject)
        Try

            ' Only one object is highlighted at a time: the previous highlight is always removed,
            ' and Nothing just clears it.
            If myHiliter IsNot Nothing Then
                myHiliter.HilitedObjects.Clear()
                myHiliter = Nothing
            End If

            If oBo Is Nothing Then Return

            ' Colour, line pattern and weight come from the stored parameters.
            myHiliter = New GraphicViewHiliter
            myHiliter.Color = gParameters.mColor
            myHiliter.LinePattern = gParameters.mPattern
            myHiliter.Weight = gParameters.mLineWidth
            myHiliter.HilitedObjects.Add(oBo)
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub
#End Region

    Private Sub StatusStrip1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles StatusStrip1.MouseDoubleClick
        Dim sError As String = ""
        Application.DoEvents()
        ' A left double-click opens the log; a right double-click opens the parameters for
        ' editing.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ToolStripStatusLabel1.Text = gFrmLog.ShowLog(True)
        Else
            If e.Button = Windows.Forms.MouseButtons.Right Then ' The parameters file can be also directly edited
                gParameters.Edit()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Test helper: places a designed support every 0.5 units along the selected straight pipe,
    ''' commits them, and stores their object ids as the test support list.
    ''' </summary>
    Private Sub btnCreateSupports_Click(sender As Object, e As EventArgs) Handles btnCreateSupports.Click
        Try
            Dim oSel As BOCollection = ClientServiceProvider.SelectSet.SelectedObjects
            If oSel.Count = 0 Then
                MessageBox.Show("No Piping feature selected!")
                Return
            End If
            ' Only the first selected object is considered, and it must be a straight pipe
            ' feature.
            Dim oBo As BusinessObject = oSel(0)
            If Not TypeOf (oBo) Is PipeStraightFeature Then
                MessageBox.Show("No Piping straight feature selected!")
                Return
            End If

            Dim oPipe As PipeStraightFeature = oBo
            If frmSelSystem Is Nothing Then
                frmSelSystem = New SelectSystem
                gParameters.AddProperty("PathToSystem", frmSelSystem, "The system, where to check for DesignSupports", "SupportSystem")
            End If
            ' Cancel, like a missing system, places nothing.
            If frmSelSystem.ShowDialog() <> Windows.Forms.DialogResult.OK Then Return
            Dim oSystem As BusinessObject = frmSelSystem.SystemObject
            If oSystem Is Nothing Then Return

            Dim s As Valnovex.SP3D.Common.Middle.Position = oPipe.StartLocation
            Dim oEnd As Valnovex.SP3D.Common.Middle.Position = oPipe.EndLocation
            ' The vector from start to end gives both the pipe length and the direction along
            ' which supports are placed.
            Dim Dir As Valnovex.SP3D.Common.Middle.Vector = oEnd.Subtract(s)
            Dim Length As Double = Dir.Length
            Dir.Length = 0.5
            Dim oPos As Valnovex.SP3D.Common.Middle.Position = s
            ToolStripStatusLabel1.Text = "Creating Supports"
            Application.DoEvents()
            Dim oRouteCol As New ObjectModel.Collection(Of RouteFeature)
            oRouteCol.Add(oPipe)
            Dim oSupCol As New ObjectModel.Collection(Of Valnovex.SP3D.Common.Middle.BusinessObject)

            Dim iCial As Integer = 0
            Dim oBuild As New StringBuilder
            ' Positions are at 0.5, 1.0, ... up to the pipe length: a 2.2 long pipe gives 4
            ' supports at 0.5, 1.0, 1.5 and 2.0, and a pipe shorter than 0.5 gives none.
            For ii As Double = 0.5 To Length Step 0.5
                ' Scaling the direction vector to the running distance and offsetting from the
                ' start keeps each position on the pipe axis.
                Dir.Length = ii
                oPos = s.Offset(Dir)
                ' Every support references the same pipe collection and an empty support
                ' collection.
                Dim oNewSAF As New DesignSupport(oSystem, oRouteCol, oSupCol, oPos)
                iCial += 1
                If oBuild.Length > 0 Then oBuild.Append(",")
                ' Object ids are joined with commas; the resulting string is stored in
                ' TestSupports after the commit.
                oBuild.Append(oNewSAF.ObjectID)
            Next
            ToolStripStatusLabel1.Text = CStr(iCial) & " Supports created, please wait while committing.."
            Application.DoEvents()
            ' The commit runs even when no support was created.
            ClientServiceProvider.TransactionMgr.Commit("Supports Placed")
            ToolStripStatusLabel1.Text = CStr(iCial) & " Supports placed."
            gParameters.TestSupports = oBuild.ToString
        Catch ex As Exception
            ToolStripStatusLabel1.Text = gFrmLog.ExceptionHandler(ex)
        End Try
    End Sub

    Private Sub btnTestClear_Click(sender As Object, e As EventArgs) Handles btnTestClear.Click
        ' Empties only the stored id list; supports already placed in the model stay.
        gParameters.TestSupports = ""
        ToolStripStatusLabel1.Text = "Test Supports cleared."
    End Sub

    Private Sub btnEditConfig_Click(sender As Object, e As EventArgs) Handles btnEditConfig.Click
        gParameters.Edit
    End Sub
End Class
