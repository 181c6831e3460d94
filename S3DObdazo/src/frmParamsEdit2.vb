' Edits one parameter value in a modal dialog. Edit picks and stacks one input control from the
' parameter's type and codelist string, shows the form, and returns -1 for an error, 0 for no
' change or 1 for a change, passing the text back through NewValue. On confirmation, EndWithOk
' copies whichever control is active into txtBox1 and validates it with TestValue before storing
' ModifiedValue; Cancel only hides the form. For double parameters that carry unit information, a
' unit group writes unit and decimal-place edits straight into the shared Sp3dUnit object and sets
' bUnitModified, so Edit can report a change even when the value text is the same.
Imports System.IO
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Common.Middle.Services

Public Class frmParamsEdit2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parameter being edited; replaced on every Edit call and read by all the handlers below.
    ''' </summary>
    Private myOp As frmParameter.lParameter
    ''' <summary>
    ''' Unit settings for numeric parameters; Nothing keeps the unit group hidden, otherwise the
    ''' handlers change its fields in place.
    ''' </summary>
    Private mySp3dUnit As frmParameter.Sp3dUnit
    ''' <summary>
    ''' Set when decimal places change and passed to every CheckUnit call; makes Edit return 1 even
    ''' if the value text is unchanged.
    ''' </summary>
    Private bUnitModified As Boolean
    ''' <summary>
    ''' Snapshot of txtBox1 taken just before the dialog opens; ModifiedValue starts equal to it and
    ''' changes only when OK passes validation.
    ''' </summary>
    Private OriginalValue As String
    Private ModifiedValue As String


    ''' <summary>
    ''' True only for a "*checkbox" codelist; EndWithOk then builds the value from the checked enum
    ''' members.
    ''' </summary>
    Private EnumAsCheckBox As Boolean
    ''' <summary>
    ''' Rich text editor created for "*multiline" codelists; the next Edit call removes and disposes
    ''' it.
    ''' </summary>
    Private oRichText As System.Windows.Forms.RichTextBox = Nothing
    ''' <summary>
    ''' Raised for problems that do not abort editing; the first argument contains a {0} placeholder
    ''' and the second is the value for it.
    ''' </summary>
    Public Event Message(ByVal sText As String, ByVal p1 As String)

    ''' <summary>
    ''' Chooses which dialog btnSelectFile opens; it is assigned only in the FILE, FILER, FILEW and
    ''' DIRECTORY branches.
    ''' </summary>
    Private lFileWrite As FileSelect

    ''' <summary>
    ''' Returns -1 with sMsg filled on an unsupported type, an unknown codelist or any exception,
    ''' and otherwise 1 or 0 depending on whether the value or the unit settings changed.
    ''' </summary>
    Friend Function Edit(ByRef sMsg As String, ByVal oP As frmParameter.lParameter, sCurrentValue As String,
                         ByRef NewValue As String, oSp3dUnit As frmParameter.Sp3dUnit) As Integer

        Try
            myOp = oP
            mySp3dUnit = oSp3dUnit
            bUnitModified = False
            ' The form instance is reused, so every editor left over from the previous call is
            ' removed or hidden first.
            If oRichText IsNot Nothing Then
                Me.Controls.Remove(oRichText)
                oRichText.Dispose()
            End If
            oRichText = Nothing
            EnumAsCheckBox = False
            CheckedListBox1.Visible = False
            Me.txtBox1.Visible = False
            Me.cmbBox1.Visible = False
            btnSelectFile.Visible = False
            txtFile.Visible = False

            grpSp3dUnit.Visible = False
            cmbBox1.Items.Clear()
            ' All editors are moved to the combo box position so that whichever one is shown
            ' appears in the same place.
            txtBox1.Top = cmbBox1.Top
            txtFile.Top = cmbBox1.Top
            btnSelectFile.Top = cmbBox1.Top
            CheckedListBox1.Top = cmbBox1.Top

            lblText.Text = "Edit " & myOp.Name
            ' Dispatches on the full type name; a nullable double is treated like a plain double.
            Select Case myOp.Type.ToString
                Case "System.String", "System.Int32", "System.Int64", "Valnovex.SP3D.Common.Middle.BusinessObject"
                    ' Both controls receive the value, so txtBox1 holds the current value
                    ' whichever editor ends up visible.
                    txtBox1.Text = sCurrentValue
                    cmbBox1.Text = txtBox1.Text
                    txtBox1.Visible = True
                Case "System.Double", "System.Nullable`1[System.Double]"
                    txtBox1.Text = sCurrentValue
                    cmbBox1.Text = txtBox1.Text
                    txtBox1.Visible = True
                    ' Only double parameters can show the unit group.
                    If mySp3dUnit IsNot Nothing Then SetupSp3dUnits(oSp3dUnit)
                Case "System.Boolean"
                    cmbBox1.Items.Clear()
                    cmbBox1.Items.Add("True")
                    cmbBox1.Items.Add("False")
                    cmbBox1.Text = sCurrentValue
                    txtBox1.Text = cmbBox1.Text
                    cmbBox1.Visible = True
                Case "System.Drawing.Color"
                    cmbBox1.Text = sCurrentValue
                    txtBox1.Text = cmbBox1.Text
                    cmbBox1.Visible = True
                Case "System.Text.StringBuilder"
                    txtBox1.Text = sCurrentValue
                    cmbBox1.Text = txtBox1.Text
                    txtBox1.Visible = True
                Case Else
                    ' Any enum type is edited in the combo box; every other type ends here with -1
                    ' before the dialog is shown.
                    If myOp.ExactType.IsEnum Then
                        cmbBox1.Text = sCurrentValue
                        txtBox1.Text = cmbBox1.Text
                        cmbBox1.Visible = True
                    Else
                        sMsg = "Unknown Type: " & myOp.Type.ToString
                        Return -1
                    End If
            End Select

            ' Prefixes are tested in order, and the file prefixes come before the generic "|"
            ' split because they also contain "|".
            If myOp.sCodelist <> "" Then
                If myOp.sCodelist.StartsWith("FILE|") Then
                    txtFile.Text = txtBox1.Text
                    txtBox1.Visible = False
                    txtFile.Visible = True
                    cmbBox1.Visible = False
                    btnSelectFile.Visible = True
                    lFileWrite = FileSelect.AnyFile
                ElseIf myOp.sCodelist.StartsWith("FILER|") Then
                    txtFile.Text = txtBox1.Text
                    txtBox1.Visible = False
                    txtFile.Visible = True
                    cmbBox1.Visible = False
                    btnSelectFile.Visible = True
                    lFileWrite = FileSelect.ReadFile
                ElseIf myOp.sCodelist.StartsWith("FILEW|") Then
                    txtFile.Text = txtBox1.Text
                    txtBox1.Visible = False
                    txtFile.Visible = True
                    cmbBox1.Visible = False
                    btnSelectFile.Visible = True
                    lFileWrite = FileSelect.WriteFile
                ElseIf myOp.sCodelist.StartsWith("DIRECTORY") Then
                    txtFile.Text = txtBox1.Text
                    txtBox1.Visible = False
                    txtFile.Visible = True
                    cmbBox1.Visible = False
                    btnSelectFile.Visible = True
                    lFileWrite = FileSelect.Directory
                ElseIf InStr(myOp.sCodelist, "|") > 0 Then
                    cmbBox1.Items.Clear()
                    For Each item As String In Split(myOp.sCodelist, "|")
                        cmbBox1.Items.Add(item)
                    Next
                    cmbBox1.Visible = True
                    txtBox1.Visible = False
                ElseIf myOp.sCodelist.StartsWith("*") Then
                    If myOp.sCodelist.ToLower = "*checkbox" Then
                        EnumAsCheckBox = True
                        cmbBox1.Visible = False
                        DisplayEnumWithCheckbox(sCurrentValue)
                        CheckedListBox1.Visible = True
                        Me.Height = 250
                    ElseIf myOp.sCodelist.ToLower.StartsWith("*list=") Then
                        ' List of .Net Strings
                        Dim sLP = myOp.sCodelist.Substring(6)
                        ' If the property does not exist, GetProperty returns Nothing, the next
                        ' call throws and the outer Catch returns -1.
                        Dim prop = myOp.oObject.GetType.GetProperty(sLP)

                        Dim o2 = prop.GetValue(myOp.oObject, Nothing)
                        Dim oList = CType(o2, String())
                        cmbBox1.Items.Clear()
                        For Each element In oList
                            cmbBox1.Items.Add(element)
                        Next
                        cmbBox1.Visible = True
                        txtBox1.Visible = False
                    ElseIf myOp.sCodelist.ToLower.StartsWith("*multiline") Then
                        ' The rich text box is created here and anchored on all sides so it grows
                        ' with the taller form.
                        oRichText = New System.Windows.Forms.RichTextBox
                        Me.Controls.Add(oRichText)
                        oRichText.Top = cmbBox1.Top
                        oRichText.Left = cmbBox1.Left
                        oRichText.Width = txtBox1.Width
                        oRichText.Height = txtBox1.Height
                        oRichText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                                                  Or System.Windows.Forms.AnchorStyles.Left) _
                                                  Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
                        oRichText.Text = sCurrentValue

                        txtBox1.Visible = False
                        Me.Height = 250
                    Else
                        ' An unrecognised "*" directive is only reported, and the editor chosen by
                        ' the type stays in use.
                        RaiseEvent Message("Unknown Codelistinfo: {0}", myOp.sCodelist)
                    End If
                Else
                    ' Any other codelist text is treated as a codelist name and looked up in the
                    ' site metadata; a failed connection or lookup leaves oCLInfo as Nothing.
                    Dim oCLInfo As Services.CodelistInformation = Nothing
                    Try
                        oCLInfo = CType(MiddleServiceProvider.SiteMgr.ConnectSite, Services.SP3DConnection).MetadataMgr.GetCodelistInfo(myOp.sCodelist, "")
                    Catch ex As Exception

                    End Try
                    If oCLInfo Is Nothing Then
                        sMsg = "Unknwon codelist: " & myOp.sCodelist
                        Return -1
                    End If

                    cmbBox1.Items.Clear()
                    ' The combo lists member names, so the chosen name is what gets passed back.
                    For Each member As Services.CodelistItem In oCLInfo.CodelistMembers
                        cmbBox1.Items.Add(member.Name)
                        Debug.Print(member.Name & " - " & member.DisplayName & " - " & member.ShortDisplayName & " - " & member.Value)
                    Next
                    cmbBox1.Visible = True
                    txtBox1.Visible = False
                End If
            Else
                ' Without a codelist, colors are offered as the KnownColor names and enums as
                ' their literal fields, which are the enum members.
                If myOp.Type.ToString = "System.Drawing.Color" Then
                    cmbBox1.Items.Clear()
                    For Each s As String In System.Enum.GetNames(GetType(System.Drawing.KnownColor))

                        cmbBox1.Items.Add(s)
                    Next
                    cmbBox1.Visible = True
                    txtBox1.Visible = False
                ElseIf myOp.ExactType.IsEnum Then
                    cmbBox1.Items.Clear()
                    For Each fld As System.Reflection.FieldInfo In myOp.ExactType.GetFields
                        If fld.IsLiteral Then
                            cmbBox1.Items.Add(fld.Name)
                        End If
                    Next
                End If
            End If

            ' Every branch above copied the current value into txtBox1, so this snapshot is
            ' correct for combo, file and rich text editors too.
            OriginalValue = Me.txtBox1.Text
            ModifiedValue = OriginalValue
            ' Blocks until OK or Cancel hides the form, which ends the modal loop.
            Me.ShowDialog()
            NewValue = ModifiedValue
            ' The unit flag counts as a change, so unit edits alone return 1.
            If ModifiedValue <> OriginalValue Or bUnitModified Then
                Return 1
            Else
                Return 0
            End If

        Catch ex As Exception
            sMsg = ex.ToString
            Return -1
        End Try
    End Function

    Private Sub btnDefault_Click(sender As Object, e As EventArgs) Handles btnDefault.Click
        ' A list view row takes precedence, and its third column (index 2) is used as the default;
        ' otherwise the parameter's formatted default value is used.
        If myOp.oLVItem Is Nothing Then
            cmbBox1.Text = myOp.FormatValue(myOp.Default_Value)
        Else
            cmbBox1.Text = myOp.oLVItem.SubItems(2).Text
        End If
        txtBox1.Text = cmbBox1.Text
        txtFile.Text = cmbBox1.Text

        ' The checkboxes are rebuilt from the restored text so that they match it.
        If EnumAsCheckBox Then
            DisplayEnumWithCheckbox(cmbBox1.Text)
        End If
    End Sub


    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        EndWithOk()
    End Sub


    Private Sub EndWithOk()
        ' Collects the value from the active editor in this precedence: checkboxes, combo, file
        ' box, rich text; otherwise txtBox1 keeps what was typed.
        If EnumAsCheckBox Then


            ' Display Enum with checkbox do not forget to modify the Set Value function 
            Dim oSB As New System.Text.StringBuilder
            Dim sDefault = "0"

            ' Items are the enum values themselves, so CInt gives each member's number and
            ' ToString gives its name.
            If CheckedListBox1.CheckedItems.Count = 0 Then
                For Each it In CheckedListBox1.Items
                    If CInt(it) = 0 Then
                        sDefault = it.ToString
                        Exit For
                    End If
                Next
            Else
                ' Checked non-zero members are joined with "+", and a zero member is used only
                ' when nothing else is checked. With None=0, A=1 and B=2, checking A and B gives
                ' "A+B", while checking nothing gives "None", or "0" if there is no zero member.
                For Each it In CheckedListBox1.CheckedItems
                    If CInt(it) = 0 Then
                        sDefault = it.ToString
                    Else
                        If oSB.Length > 0 Then oSB.Append("+")
                        oSB.Append(it.ToString)
                    End If
                Next
            End If
            If oSB.Length = 0 Then
                Me.txtBox1.Text = sDefault
            Else
                Me.txtBox1.Text = oSB.ToString
            End If

        ElseIf cmbBox1.Visible Then
            txtBox1.Text = cmbBox1.Text
        ElseIf txtFile.Visible Then
            txtBox1.Text = txtFile.Text
        Else
            If oRichText IsNot Nothing Then
                txtBox1.Text = oRichText.Text
            End If
        End If
        Dim snewval As String = String.Empty, dNewVal As Double = 0.0
        ' A rejected value shows TestValue's message and returns without hiding, so the user can
        ' correct it.
        If Not myOp.TestValue(txtBox1.Text, snewval, dNewVal) Then
            MessageBox.Show(snewval, myOp.Name, MessageBoxButtons.OK)
            Return
        End If

        ModifiedValue = txtBox1.Text
        If mySp3dUnit IsNot Nothing Then
            ' Non-numeric decimal places put ModifiedValue back to OriginalValue and keep the form
            ' open.
            If Not IsNumeric(txtDecimalPlaces.Text) Then
                ModifiedValue = OriginalValue
                MessageBox.Show("Invalid number of decimal places: " & txtDecimalPlaces.Text, myOp.Name, MessageBoxButtons.OK)
                Return
            End If
            Dim iNewDigits As Int16 = CType(txtDecimalPlaces.Text, Int16)
            If iNewDigits <> mySp3dUnit.dDecimalPlaces Then
                bUnitModified = True
                mySp3dUnit.dDecimalPlaces = iNewDigits
            End If
            ' Each CheckUnit call receives the combo text and the current unit and returns the
            ' unit to store.
            mySp3dUnit.iPrimaryUnit = mySp3dUnit.CheckUnit(cmbPrimary.Text, mySp3dUnit.iPrimaryUnit, bUnitModified)
            mySp3dUnit.iSecondaryUnit = mySp3dUnit.CheckUnit(cmbSecondary.Text, mySp3dUnit.iSecondaryUnit, bUnitModified)
            mySp3dUnit.iTertiaryUnit = mySp3dUnit.CheckUnit(cmbTertiary.Text, mySp3dUnit.iTertiaryUnit, bUnitModified)
        End If
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Cancel leaves ModifiedValue as set by Edit, but unit changes already written to mySp3dUnit
    ''' stay in place.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' How the file button behaves; each value comes from the matching codelist prefix in Edit.
    ''' </summary>
    Private Enum FileSelect
        AnyFile
        ReadFile
        WriteFile
        Directory
    End Enum
    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click
        Select Case lFileWrite
            Case FileSelect.AnyFile, FileSelect.ReadFile
                With Me.OpenFileDialog1
                    ' The filter is the text after the first "|", e.g. "FILER|Text files|*.txt"
                    ' gives "Text files|*.txt".
                    .Filter = myOp.sCodelist.Substring(myOp.sCodelist.IndexOf("|") + 1)
                    .FilterIndex = 1
                    .Title = "Select File"
                    ' The dialog starts at the value the form opened with, split into its folder
                    ' and file name.
                    If OriginalValue.Length > 0 Then
                        .InitialDirectory = IO.Path.GetDirectoryName(OriginalValue)
                        .FileName = IO.Path.GetFileName(OriginalValue)
                    End If
                    ' AnyFile lets the user name a file that does not exist yet, while ReadFile
                    ' keeps the dialog's existence check.
                    If lFileWrite = FileSelect.AnyFile Then
                        .CheckFileExists = False
                    End If
                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Me.txtFile.Text = .FileName
                    End If

                End With
            Case FileSelect.WriteFile
                With Me.SaveFileDialog1
                    .Filter = myOp.sCodelist.Substring(myOp.sCodelist.IndexOf("|") + 1)
                    .FilterIndex = 1
                    If OriginalValue.Length > 0 Then
                        .InitialDirectory = IO.Path.GetDirectoryName(OriginalValue)
                        .FileName = IO.Path.GetFileName(OriginalValue)
                    End If
                    .Title = "Select File"

                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Me.txtFile.Text = .FileName
                    End If
                End With
            Case FileSelect.Directory
                Dim FolderDlg As New FolderBrowserDialog
                With FolderDlg
                    .RootFolder = System.Environment.SpecialFolder.Desktop
                    .SelectedPath = OriginalValue
                    ' "DIRECTORY|" is 10 characters, so a description is taken only when text
                    ' follows the pipe, e.g. "DIRECTORY|Output" gives "Output".
                    If myOp.sCodelist.Length > 10 Then
                        .Description = myOp.sCodelist.Substring(myOp.sCodelist.IndexOf("|") + 1)
                    Else
                        .Description = "Select Directory"
                    End If
                    If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        Me.txtFile.Text = .SelectedPath
                    End If
                End With
            Case Else
                RaiseEvent Message("Internal Error: Invalid code for Enum FileSelect: {0}", CStr(lFileWrite))
        End Select

    End Sub


    Private Sub txtBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtBox1.KeyDown
        ' Enter in the text box confirms just like OK.
        If e.KeyCode = Keys.Return Then
            EndWithOk()
        End If
    End Sub


    ''' <summary>
    ''' Accepts either a numeric bit mask or "+"-joined member names and checks the matching items.
    ''' </summary>
    Private Sub DisplayEnumWithCheckbox(ByVal sValue As String)
        Me.CheckedListBox1.Items.Clear()

        Dim ix As Integer = -1, sx() As String = New String(0) {}
        If IsNumeric(sValue) Then
            ix = CInt(sValue)
        Else
            sx = Split(sValue, "+")
        End If
        For Each fld As System.Reflection.FieldInfo In myOp.ExactType.GetFields
            If fld.IsLiteral Then
                Dim i = CheckedListBox1.Items.Add(fld.GetValue(Nothing))
                ' In the numeric case, a member is checked when its bits overlap the mask: with
                ' mask 5, members 1 and 4 are checked and member 2 is not. Mask 0 checks only the
                ' zero member.
                If ix >= 0 Then ' quick hack seems now ok
                    Dim j As Integer = DirectCast(fld.GetValue(Nothing), Integer)
                    If (j And ix) <> 0 Then
                        CheckedListBox1.SetItemChecked(i, True)
                    ElseIf (ix = 0) And (j = 0) Then
                        CheckedListBox1.SetItemChecked(i, True)
                    End If
                Else
                    For lx As Integer = 0 To sx.Length - 1
                        ' Name matching ignores case, so "a+b" checks members A and B.
                        If fld.Name.ToLower = sx(lx).ToLower Then
                            CheckedListBox1.SetItemChecked(i, True)
                            Exit For
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ' ------------------------------------ UnitInfo -----------------------------------------------
    Private Sub SetupSp3dUnits(oSp3dUnit As frmParameter.Sp3dUnit)

        ' The group is placed 5 pixels below the text box, and the form is made taller so the
        ' group fits.
        grpSp3dUnit.Visible = True
        grpSp3dUnit.Top = txtBox1.Top + txtBox1.Height + 5
        Me.Height = 250

        cmbPrimary.Items.Clear()
        cmbSecondary.Items.Clear()
        cmbTertiary.Items.Clear()
        ' All three combos offer the same list of valid units.
        For Each s As String In mySp3dUnit.getValidUnits()
            cmbPrimary.Items.Add(s)
            cmbSecondary.Items.Add(s)
            cmbTertiary.Items.Add(s)
        Next
        cmbPrimary.Text = oSp3dUnit.iPrimaryUnit.ToString
        cmbSecondary.Text = oSp3dUnit.iSecondaryUnit.ToString
        cmbTertiary.Text = oSp3dUnit.iTertiaryUnit.ToString
        txtDecimalPlaces.Text = CStr(oSp3dUnit.dDecimalPlaces)
    End Sub

    ''' <summary>
    ''' Handles all three unit combos and re-applies every unit, because any one of them may have
    ''' changed.
    ''' </summary>
    Private Sub cmbPrimary_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbPrimary.SelectedIndexChanged, cmbSecondary.SelectedIndexChanged, cmbTertiary.SelectedIndexChanged
        mySp3dUnit.iPrimaryUnit = mySp3dUnit.CheckUnit(cmbPrimary.Text, mySp3dUnit.iPrimaryUnit, bUnitModified)
        mySp3dUnit.iSecondaryUnit = mySp3dUnit.CheckUnit(cmbSecondary.Text, mySp3dUnit.iSecondaryUnit, bUnitModified)
        mySp3dUnit.iTertiaryUnit = mySp3dUnit.CheckUnit(cmbTertiary.Text, mySp3dUnit.iTertiaryUnit, bUnitModified)

        Try
            ' The text is parsed again for the unit type and reformatted so that it reflects the
            ' new settings; if parsing fails, the text is left as it was.
            Dim MOM As Double = MiddleServiceProvider.UOMMgr.ParseUnit(mySp3dUnit.iSp3dType, txtBox1.Text)

            txtBox1.Text = myOp.FormatValue(MOM)
        Catch ex As Exception
        End Try

    End Sub

    Private Sub txtDecimalPlaces_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtDecimalPlaces.KeyPress
        Select Case Asc(e.KeyChar)
            ' Only backspace, space, minus and the digits 0 to 9 are let through; every other
            ' typed character is discarded.
            Case Keys.Back, Keys.Space, Asc("-"), 48 To 57
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Decimal places take effect when focus leaves the box, and the value is reformatted to match;
    ''' conversion or parse errors are reported through Message.
    ''' </summary>
    Private Sub txtDecimalPlaces_LostFocus(sender As Object, e As EventArgs) Handles txtDecimalPlaces.LostFocus
        Try
            Dim iNewDigits As Int16 = CType(txtDecimalPlaces.Text, Int16)
            If iNewDigits <> mySp3dUnit.dDecimalPlaces Then
                bUnitModified = True
                mySp3dUnit.dDecimalPlaces = iNewDigits
            End If
            Dim MOM As Double = MiddleServiceProvider.UOMMgr.ParseUnit(mySp3dUnit.iSp3dType, txtBox1.Text)

            txtBox1.Text = myOp.FormatValue(MOM)
        Catch ex As Exception
            RaiseEvent Message(ex.Message, "")
        End Try

    End Sub
End Class
