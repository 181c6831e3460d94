' Dialog that lets the user pick a system from the plant's system hierarchy, shown in a tree that
' fills lazily. A node that has not been expanded yet holds one child whose Tag is the shared
' marker object. Expanding or selecting the node swaps that placeholder for the node's real system
' children, and each child gets its own placeholder. Only children that support one of the
' interfaces named in gParameters.SystemInterface are shown. The chosen node's object, text and
' backslash-joined path are exposed through properties, and setting PathToSystem before showing
' the dialog walks the tree to preselect a node.
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Common.Middle.Services
Imports Valnovex.SP3D.Route.Middle
Imports Valnovex.SP3D.ReferenceData.Middle
Imports Valnovex.SP3D.Piping.Middle
Imports System.Collections.ObjectModel
Public Class SelectSystem
    Private ResultText As String
    Private resultSO As BusinessObject
    Private resultPath As String
    ''' <summary>
    ''' Interface names split from the comma-separated parameter. Initialize fills this and
    ''' IsaSystem reads it, so Initialize must run before any child is filtered.
    ''' </summary>
    Private sSystems() As String
    ''' <summary>
    ''' Only the identity of this object matters: placeholder nodes are recognised by comparing
    ''' their Tag with the single instance mMyMarker using Is.
    ''' </summary>
    Private Class MyMarker
        Public Value As Int32
    End Class
    Private mMyMarker As New MyMarker
    ''' <value>Sting with Path</value>
    Public Property PathToSystem() As String
        Get
            Return resultPath
        End Get
        Set(ByVal value As String)
            ' Clears the previous result and then tries to select the node that the path names.
            SetupStartPath(value)
        End Set
    End Property
    Public ReadOnly Property SystemName() As String
        Get
            Return ResultText
        End Get
    End Property
    ''' <summary>
    ''' Pipeline System Business Object
    ''' </summary>
    ''' <value>Pipeline System Business Object</value>
    Public ReadOnly Property SystemObject() As BusinessObject
        Get
            Return resultSO
        End Get
    End Property
    Private Sub SelectSystem_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Initialize()
    End Sub

    Private Sub Initialize()
        Dim oBo As BusinessObject
        Dim mNode As TreeNode
        Dim oMyNode As TreeNode
        ' This guard lets both Load and SetupStartPath call Initialize, while the tree is built
        ' only once.
        If trvSystems.Nodes.Count > 0 Then Return

        sSystems = Split(gParameters.SystemInterface, ",")
        oBo = CType(MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.RootSystem, BusinessObject)
        mNode = trvSystems.Nodes.Add(oBo.ToString())
        mNode.Tag = oBo

        ' The placeholder gives the root an expand button before any of its children are read.
        oMyNode = mNode.Nodes.Add("temporary")
        oMyNode.Tag = mMyMarker
    End Sub
    Private Function IsaSystem(ByVal oBo As BusinessObject) As Boolean
        Dim lLbound As Int32
        Dim lUbound As Int32
        Dim lCount As Int32

        ' Example: a SystemInterface value of "IA,IB" gives two names, and the object qualifies if
        ' it supports either one.
        lLbound = LBound(sSystems)
        lUbound = UBound(sSystems)
        For lCount = lLbound To lUbound
            If oBo.SupportsInterface(sSystems(lCount)) Then
                Return True
            End If
        Next
        Return False
    End Function
    Private Sub SetupStartPath(ByVal sPath As String)
        Dim sName() As String
        Dim mNode As TreeNode
        ' Results are cleared first, so an empty path or one that does not match leaves all three
        ' properties empty.
        ResultText = ""
        resultSO = Nothing
        resultPath = ""
        If sPath.Length = 0 Then Return
        Call Initialize()
        sName = Split(sPath, "\")
        mNode = trvSystems.Nodes.Item(0)
        ' Example: "Root\A\B" requires the root text "Root", then finds "A" among the root's
        ' children and "B" among A's children. Names must match node text exactly, and the first
        ' match wins.
        If mNode.Text <> sName(0) Then
            Return
        End If
        For lCount As Int32 = 1 To UBound(sName)
            Dim bFound As Boolean = False
            ' Children must be loaded before the search, otherwise only the placeholder would be
            ' found.
            Call ReplaceTemporary(mNode)
            mNode.Expand()
            For Each cNode As TreeNode In mNode.Nodes
                If cNode.Text = sName(lCount) Then
                    mNode = cNode
                    mNode.EnsureVisible()
                    bFound = True
                    Exit For
                End If
            Next
            If Not bFound Then Return
        Next
        Me.trvSystems.SelectedNode = mNode
        resultSO = CType(mNode.Tag, BusinessObject)
        ResultText = mNode.Text
        resultPath = sPath
    End Sub
    Private Sub AddSubObjects(ByVal oFF As ISystem, ByVal oTopNode As TreeNode, ByVal lRecursion As Int32)
        Dim oSystemChildren As ReadOnlyCollection(Of ISystemChild)
        Dim mNode As TreeNode
        Dim oMyNode As TreeNode
        Dim mSystems As IEnumerable(Of ISystemChild)

        If oTopNode Is Nothing Then
            mNode = trvSystems.Nodes.Add(oFF.ToString)
        Else
            mNode = oTopNode.Nodes.Add(oFF.ToString)
        End If
        mNode.Tag = oFF
        ' At depth 0 the node gets a placeholder and its children are read later. A positive depth
        ' adds that many levels at once.
        If lRecursion <= 0 Then
            oMyNode = mNode.Nodes.Add("temporary")
            oMyNode.Tag = mMyMarker
        Else
            oSystemChildren = oFF.SystemChildren
            ' Children are sorted by their text, so siblings appear in alphabetical order.
            mSystems = From oPv As ISystemChild In oSystemChildren Order By oPv.ToString Ascending Select oPv
            For Each oBo As BusinessObject In mSystems
                If IsaSystem(oBo) Then
                    AddSubObjects(CType(oBo, ISystem), mNode, lRecursion - 1)
                End If
            Next
        End If
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim mNode As TreeNode

        mNode = Me.trvSystems.SelectedNode
        ReturnWithOK(mNode)
    End Sub
    Private Sub ReturnWithOK(ByVal oNode As TreeNode)
        ' ResultText is set even when the Tag is not a BusinessObject; in that case the dialog
        ' stays open.
        ResultText = oNode.Text
        If TypeOf (oNode.Tag) Is BusinessObject Then
            resultSO = CType(oNode.Tag, BusinessObject)
            ' The path is built by putting each ancestor's text in front, up to the root, which
            ' gives the same format SetupStartPath splits.
            resultPath = oNode.Text
            oNode = oNode.Parent
            While Not oNode Is Nothing
                resultPath = oNode.Text & "\" & resultPath
                oNode = oNode.Parent
            End While
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ResultText = ""
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub ReplaceTemporary(ByVal oNode As TreeNode)
        Dim oSys As ISystem
        Dim mChildrenLoc As ReadOnlyCollection(Of ISystemChild)
        Dim bAlreadySet As Int32
        Dim mChildren As IEnumerable(Of ISystemChild)
        Try
            bAlreadySet = 0
            ' Only a node whose sole child is the placeholder gets filled, so repeated expand or
            ' select events do nothing once its children are loaded.
            If oNode.Nodes.Count = 1 AndAlso Not oNode.Nodes(0).Tag Is Nothing AndAlso
                oNode.Nodes(0).Tag Is mMyMarker Then
                oNode.Nodes.Remove(oNode.Nodes(0))
                oSys = CType(oNode.Tag, ISystem)
                mChildrenLoc = oSys.SystemChildren
                mChildren = From oPv As ISystemChild In mChildrenLoc Order By oPv.ToString Ascending Select oPv
                For Each oBo As BusinessObject In mChildren
                    If IsaSystem(oBo) Then
                        ' Depth 0 means each child added here gets its own placeholder instead of
                        ' its subtree.
                        AddSubObjects(CType(oBo, ISystem), oNode, bAlreadySet)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Failures are logged rather than raised. Because the placeholder was removed first, a
            ' failure leaves the node with only the children added before it.
            gFrmLog.ExceptionHandler(ex, "")
        End Try

    End Sub
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvSystems.BeforeExpand
        Call ReplaceTemporary(e.Node)
    End Sub

    Private Sub TreeView1_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvSystems.BeforeSelect
        ' Selecting also fills the node, so the child count that DoubleClick checks reflects the
        ' real system children.
        Call ReplaceTemporary(e.Node)
    End Sub

    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles trvSystems.DoubleClick
        Dim mNode As TreeNode

        mNode = Me.trvSystems.SelectedNode
        ' Only a node with no system children closes the dialog on double-click. A node with
        ' children just expands or collapses.
        If mNode.Nodes.Count = 0 Then
            Call ReturnWithOK(mNode)
        End If

    End Sub


End Class
