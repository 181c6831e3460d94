' Saves and restores integer settings, ListView column widths and form size and position through
' the Visual Basic GetSetting/SaveSetting store, under the application's product name, with each
' control's Name as the section. Values that are missing, not numeric or out of range are replaced
' by the caller's default. A Running object disables every button under a form while work proceeds
' and leaves one button enabled as Cancel. The work loop polls Interrupted, which processes
' pending events and reports the shared state; disposing the Running object enables the buttons
' again.
Imports System.Windows.Forms

Public Class ConfigureHelper

    ''' <summary>
    ''' Shared by all callers: NotRunning when idle and Running while a Running scope is active;
    ''' Interrupted only reports true for InterruptRequested.
    ''' </summary>
    Public Shared InterruptRequested As MyInterrupts = MyInterrupts.NotRunning

    Public Enum MyInterrupts
        NotRunning
        Running
        InterruptRequested
    End Enum

    '-----------------------------------------------------------------------------------------
    'get and store stuff for ProductAssignment windows
    '----------------------------------------------------------------------------------------
    Public Shared Function GetInteger(ByVal sName As String, ByVal sKey As String, ByVal lDefault As Integer, _
                                      Optional ByVal lMinimum As Integer = -99999, Optional ByVal lMaximum As Integer = 99999) As Integer

        Dim sRetVal As String
        Dim lReturnValue As Integer
        Dim bIsNumeric As Boolean

        ' An empty key becomes "0", the same key that ListView column 0 uses in the same section.
        If sKey.Length = 0 Then sKey = "0"

        ' When the key is missing, GetSetting returns lDefault converted to a string, so that case
        ' passes the numeric check.
        sRetVal = GetSetting(My.Application.Info.ProductName, sName, sKey, lDefault)

        bIsNumeric = IsNumeric(sRetVal)

        If bIsNumeric Then

            lReturnValue = CInt(sRetVal)

        Else
            lReturnValue = lDefault
        End If

        ' For example, a stored 120000 is outside the default range and gives lDefault.
        If lReturnValue < lMinimum Or lReturnValue > lMaximum Then lReturnValue = lDefault

        Return lReturnValue

    End Function
    Public Shared Sub StoreInteger(ByVal sName As String, ByVal sKey As String, ByVal lValue As Integer)

        Dim sValue As String

        If sKey.Length = 0 Then sKey = "0"

        sValue = CStr(lValue)

        SaveSetting(My.Application.Info.ProductName, sName, sKey, sValue)

    End Sub
    Public Shared Sub StoreListView(ByVal lView As ListView)

        Dim oCol As Object
        Dim iCol As Integer

        iCol = 0
        For Each oCol In lView.Columns
            ' The column's position becomes the key, so GetListViewColumn must be given the same
            ' index.
            StoreInteger(lView.Name, CStr(iCol), CInt(oCol.width))
            iCol = iCol + 1
        Next

    End Sub
    Public Shared Function GetListViewColumn(ByVal lView As ListView, ByVal iColumn As Integer, ByVal lDefault As Integer, _
                                             Optional ByVal lMinimum As Integer = 10, Optional ByVal lMaximum As Integer = 5000) As Integer

        ' The default minimum of 10 makes a stored width of 0 fall back to lDefault.
        GetListViewColumn = GetInteger(lView.Name, CStr(iColumn), lDefault, lMinimum, lMaximum)

    End Function
    Public Shared Sub StoreForm(ByVal lForm As Form)

        'if this is the mainform it seems the save occurs twice
        'the return point in the After

        If lForm.Top > 0 And lForm.Left > 0 Then
            ' The form is saved only when both Top and Left are positive, so a window at or past
            ' the top or left screen edge keeps its earlier saved bounds.
            StoreInteger(lForm.Name, "_Width", lForm.Width)
            StoreInteger(lForm.Name, "_Height", lForm.Height)
            StoreInteger(lForm.Name, "_Top", lForm.Top)
            StoreInteger(lForm.Name, "_Left", lForm.Left)
        End If

    End Sub
    Public Shared Sub GetForm(ByVal lForm As Form)

        Dim lvalue As Integer

        ' A default of -1 together with the > 0 test leaves the form's current value when nothing
        ' usable is stored.
        lvalue = GetInteger(lForm.Name, "_Width", -1, -99999, 99999)
        If lvalue > 0 Then lForm.Width = lvalue

        lvalue = GetInteger(lForm.Name, "_Height", -1, -99999, 99999)
        If lvalue > 0 Then lForm.Height = lvalue

        lvalue = GetInteger(lForm.Name, "_Top", -1, -99999, 99999)
        If lvalue > 0 Then lForm.Top = lvalue

        lvalue = GetInteger(lForm.Name, "_Left", -1, -99999, 99999)
        If lvalue > 0 Then lForm.Left = lvalue

    End Sub
    Public Shared Function Interrupted() As Boolean

        'time to service pending Windows events - this will necessarily make the action potepntially re-entrant ...
        Application.DoEvents()

        ' DoEvents runs first so that a pending Cancel click can change the state before it is
        ' read.
        Return InterruptRequested = MyInterrupts.InterruptRequested


    End Function
    'Disable the buttons on the menu
    '-------------------------------
    Public Shared Sub EnableButtons(bEnable As Boolean, btn As Button, oWhat As Control)

        Try

            ' Containers are searched recursively, so buttons nested in panels or group boxes are
            ' included, and btn is disabled here too.
            For Each oCtl In oWhat.Controls
                If TypeOf oCtl Is Button Then
                    Dim oBtn As Button = CType(oCtl, Button)
                    oBtn.Enabled = bEnable
                Else
                    EnableButtons(bEnable, Nothing, oCtl)
                End If
            Next

            ' Recursive calls pass Nothing, so only the outermost call changes btn and the shared
            ' state.
            If btn Is Nothing Then Exit Sub

            ' btn stays clickable in both states: as Exit when idle and as Cancel while work runs.
            btn.Enabled = True

            If bEnable Then
                InterruptRequested = MyInterrupts.NotRunning
                btn.Text = "Exit"
            Else
                InterruptRequested = MyInterrupts.Running
                gFrmLog.Output("Running..", FrmLog.ErrorStates.ES_Statusbar, "")
                btn.Text = "Cancel"
                btn.Enabled = True
            End If

            Application.DoEvents()

        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
        End Try

    End Sub
    Public Class Running
        Implements IDisposable

        Private mFrm As Form
        Private mBut As Button

        ''' <summary>
        ''' Creating the object starts the busy state; wrapping it in Using makes sure disposal
        ''' enables the buttons again.
        ''' </summary>
        Public Sub New(oFrm As Form, oBut As Button)
            mFrm = oFrm
            mBut = oBut
            EnableButtons(False, mBut, mFrm)
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            ' The guard makes a repeated Dispose call enable the buttons only once.
            If Not Me.disposedValue Then
                If disposing Then
                End If
                EnableButtons(True, mBut, mFrm)
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

    End Class

End Class
