Imports Valnovex.SP3D.Common.Client
Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

''' <summary>
''' The Obdazo custom command. The CAD system creates it and starts it: it sets up the log and the
''' parameters and shows frmWitz where it was last. When frmWitz asks for a designed support, the
''' next designed support picked in the graphic view goes to the form, a right click returns
''' without one, and the form is shown again. Exit on the form ends the command.
''' </summary>
Public Class Obdazo
    Inherits BaseGraphicCommand

    Private WithEvents mForm As frmWitz
    Private WithEvents mLog As FrmLog
    Private mPicking As Boolean = False
    Private mPickNode As TreeNode = Nothing
    Private mPickForExport As Boolean

    Protected Overrides Sub OnStart()
        gFrmLog = New FrmLog
        mLog = gFrmLog
        gParameters = New frmParameter
        mForm = New frmWitz
        mForm.Show()
        ConfigureHelper.GetForm(mForm)
    End Sub

    Private Sub mForm_SelectDesignedSupport(ByVal oNode As TreeNode, ByVal bExport As Boolean) Handles mForm.SelectDesignedSupport
        mPickNode = oNode
        mPickForExport = bExport
        mPicking = True
    End Sub

    Public Overrides Sub OnMouseDown(ByVal view As GraphicView, ByVal button As MouseButtons, ByVal pickedObject As BusinessObject)
        If Not mPicking Then Return
        If button = MouseButtons.Right Then
            EndPick()
        ElseIf TypeOf pickedObject Is DesignSupport Then
            If mPickForExport Then
                mForm.AddSupport(pickedObject)
            Else
                mForm.AddSupportToNode(pickedObject, mPickNode)
            End If
            EndPick()
        End If
    End Sub

    Private Sub EndPick()
        mPicking = False
        mPickNode = Nothing
        mForm.Show()
    End Sub

    Private Sub mLog_VisibleChanged(sender As Object, e As EventArgs) Handles mLog.VisibleChanged
        ' The log hides itself when it is closed; under Mono the form that showed it modally then
        ' stays disabled.
        If Not mLog.Visible AndAlso mForm IsNot Nothing Then mForm.Enabled = True
    End Sub

    Private Sub mForm_StopMe() Handles mForm.StopMe
        StopCommand()
    End Sub

    Private Sub mForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles mForm.FormClosed
        StopCommand()
    End Sub

    Protected Overrides Sub OnStop()
        ConfigureHelper.StoreForm(mForm)
        gParameters.Save()
        gFrmLog.FinalSave()
    End Sub
End Class
