<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParamsEdit2
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblText = New System.Windows.Forms.Label()
        Me.txtBox1 = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnDefault = New System.Windows.Forms.Button()
        Me.cmbBox1 = New System.Windows.Forms.ComboBox()
        Me.btnSelectFile = New System.Windows.Forms.Button()
        Me.txtFile = New System.Windows.Forms.TextBox()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.grpSp3dUnit = New System.Windows.Forms.GroupBox()
        Me.txtDecimalPlaces = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbTertiary = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbSecondary = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbPrimary = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.grpSp3dUnit.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(12, 9)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(39, 13)
        Me.lblText.TabIndex = 0
        Me.lblText.Text = "Label1"
        '
        'txtBox1
        '
        Me.txtBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBox1.Location = New System.Drawing.Point(2, 95)
        Me.txtBox1.Name = "txtBox1"
        Me.txtBox1.Size = New System.Drawing.Size(398, 20)
        Me.txtBox1.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(308, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(89, 20)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.Location = New System.Drawing.Point(310, 41)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(87, 21)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnDefault
        '
        Me.btnDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefault.Location = New System.Drawing.Point(226, 41)
        Me.btnDefault.Name = "btnDefault"
        Me.btnDefault.Size = New System.Drawing.Size(77, 21)
        Me.btnDefault.TabIndex = 4
        Me.btnDefault.Text = "Reset"
        Me.btnDefault.UseVisualStyleBackColor = True
        '
        'cmbBox1
        '
        Me.cmbBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBox1.FormattingEnabled = True
        Me.cmbBox1.Location = New System.Drawing.Point(2, 68)
        Me.cmbBox1.Name = "cmbBox1"
        Me.cmbBox1.Size = New System.Drawing.Size(398, 21)
        Me.cmbBox1.TabIndex = 5
        '
        'btnSelectFile
        '
        Me.btnSelectFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSelectFile.Location = New System.Drawing.Point(370, 119)
        Me.btnSelectFile.Name = "btnSelectFile"
        Me.btnSelectFile.Size = New System.Drawing.Size(29, 22)
        Me.btnSelectFile.TabIndex = 6
        Me.btnSelectFile.Text = "..."
        Me.btnSelectFile.UseVisualStyleBackColor = True
        '
        'txtFile
        '
        Me.txtFile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFile.Location = New System.Drawing.Point(2, 121)
        Me.txtFile.Name = "txtFile"
        Me.txtFile.Size = New System.Drawing.Size(362, 20)
        Me.txtFile.TabIndex = 7
        '
        'SaveFileDialog1
        '
        '
        'OpenFileDialog1
        '
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckedListBox1.CheckOnClick = True
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(2, 314)
        Me.CheckedListBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(398, 4)
        Me.CheckedListBox1.TabIndex = 8
        Me.CheckedListBox1.Visible = False
        '
        'grpSp3dUnit
        '
        Me.grpSp3dUnit.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSp3dUnit.Controls.Add(Me.txtDecimalPlaces)
        Me.grpSp3dUnit.Controls.Add(Me.Label4)
        Me.grpSp3dUnit.Controls.Add(Me.cmbTertiary)
        Me.grpSp3dUnit.Controls.Add(Me.Label3)
        Me.grpSp3dUnit.Controls.Add(Me.cmbSecondary)
        Me.grpSp3dUnit.Controls.Add(Me.Label2)
        Me.grpSp3dUnit.Controls.Add(Me.cmbPrimary)
        Me.grpSp3dUnit.Controls.Add(Me.Label1)
        Me.grpSp3dUnit.Location = New System.Drawing.Point(2, 159)
        Me.grpSp3dUnit.Name = "grpSp3dUnit"
        Me.grpSp3dUnit.Size = New System.Drawing.Size(393, 130)
        Me.grpSp3dUnit.TabIndex = 9
        Me.grpSp3dUnit.TabStop = False
        Me.grpSp3dUnit.Text = "SP3D Unit Info"
        '
        'txtDecimalPlaces
        '
        Me.txtDecimalPlaces.Location = New System.Drawing.Point(94, 98)
        Me.txtDecimalPlaces.Name = "txtDecimalPlaces"
        Me.txtDecimalPlaces.Size = New System.Drawing.Size(161, 20)
        Me.txtDecimalPlaces.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 104)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Decimal Places"
        '
        'cmbTertiary
        '
        Me.cmbTertiary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbTertiary.FormattingEnabled = True
        Me.cmbTertiary.Location = New System.Drawing.Point(94, 67)
        Me.cmbTertiary.Name = "cmbTertiary"
        Me.cmbTertiary.Size = New System.Drawing.Size(268, 21)
        Me.cmbTertiary.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(10, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Tertiary Unit"
        '
        'cmbSecondary
        '
        Me.cmbSecondary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbSecondary.FormattingEnabled = True
        Me.cmbSecondary.Location = New System.Drawing.Point(94, 40)
        Me.cmbSecondary.Name = "cmbSecondary"
        Me.cmbSecondary.Size = New System.Drawing.Size(268, 21)
        Me.cmbSecondary.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(80, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Secondary Unit"
        '
        'cmbPrimary
        '
        Me.cmbPrimary.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPrimary.FormattingEnabled = True
        Me.cmbPrimary.Location = New System.Drawing.Point(94, 13)
        Me.cmbPrimary.Name = "cmbPrimary"
        Me.cmbPrimary.Size = New System.Drawing.Size(268, 21)
        Me.cmbPrimary.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Primary Unit"
        '
        'frmParamsEdit2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(407, 93)
        Me.Controls.Add(Me.grpSp3dUnit)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.btnSelectFile)
        Me.Controls.Add(Me.cmbBox1)
        Me.Controls.Add(Me.btnDefault)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtBox1)
        Me.Controls.Add(Me.lblText)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Name = "frmParamsEdit2"
        Me.Text = "Edit Parameter"
        Me.grpSp3dUnit.ResumeLayout(False)
        Me.grpSp3dUnit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lblText As Label
    Friend WithEvents txtBox1 As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnDefault As Button
    Friend WithEvents cmbBox1 As ComboBox
    Friend WithEvents btnSelectFile As Button
    Friend WithEvents txtFile As TextBox
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents CheckedListBox1 As CheckedListBox
    Friend WithEvents grpSp3dUnit As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtDecimalPlaces As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents cmbTertiary As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cmbSecondary As ComboBox
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbPrimary As ComboBox
End Class
