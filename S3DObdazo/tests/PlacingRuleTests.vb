Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

Public Class PlacingRuleTests

    ''' <summary>
    ''' Reads a fin file with the given lines as the import list does, with a log and parameters.
    ''' </summary>
    Private Shared Function Read(ByVal ParamArray lines() As String) As FinFile
        ' Each read starts with a fresh log and fresh parameters, so counts and settings from
        ' other tests do not carry over.
        Dim sConfig As String = LoadPlant()
        gFrmLog = New FrmLog
        gParameters = New frmParameter(Path.Combine(sConfig, "p.xml"))
        Dim sFile As String = Path.Combine(sConfig, "test.stk")
        File.WriteAllLines(sFile, lines)
        Dim oTree As New TreeView
        ' FinFile needs a tree node to hang its children on, so a throwaway TreeView supplies one.
        Dim oNode As TreeNode = oTree.Nodes.Add(sFile)
        Return New FinFile(oNode, sFile)
    End Function

    ''' <summary>
    ''' Places the parts of the given file lines and returns the support's components; errors are
    ''' added to iErrors, which the caller passes in at 0.
    ''' </summary>
    Private Shared Function Place(ByRef iErrors As Integer, ByVal ParamArray lines() As String) As List(Of SupportComponent)
        Dim oFile As FinFile = Read(lines)
        Dim iOk As Integer = 0
        oFile.CreateParts(iErrors, iOk, False)
        Return CType(oFile.Support, DesignSupport).Components.ToList
    End Function

    <Theory>
    <InlineData("ZRM 12.1", "WZN_ZRM_12", "", "")>
    <InlineData("ZRM 05.1", "WZN_ZRM_5", "", "")>
    <InlineData("FSG 012.5", "WZN_FSG_A_12", "WZN_FSG_B_12", "")>
    <InlineData("HZS 20 37.1", "WZN_HZS-20", "", "")>
    <InlineData("FHD 10.20.30-5", "WZN_FHD_10_20", "", "")>
    <InlineData("MSN 10-2.3.5", "WZN_MSN_10_2_3_005", "", "")>
    <InlineData("VGR 12.5", "WZN_VGR_12_0005", "", "")>
    <InlineData("DIN 933", "WZN_DIN 933", "", "part does not exist in S3D.")>
    <InlineData("XYZ 1", "WZN_XYZ 1", "", "part not implemented.")>
    Public Sub CreatePartName_FollowsTheHeaderRules(ByVal sCode As String, ByVal sName As String, ByVal sSecond As String, ByVal sMessage As String)
        Dim oFile As FinFile = Read("SUPPORTOBID 00000100-0000-0000-0000-000000000000")
        ' Reflection copies the ByRef outputs back into args: index 1 gets the first three
        ' characters of the code, index 2 the message and index 3 the second part name.
        Dim args() As Object = {sCode, "", "", "", ""}
        ' In the samples, leading zeros are dropped and a fraction after the size becomes a padded
        ' code: "ZRM 05.1" gives WZN_ZRM_5, and "VGR 12.5" gives WZN_VGR_12_0005. Codes not in the
        ' rules still get a WZN_ name, but with a message.
        Dim sResult As String = oFile.GetType.GetMethod("createPartName", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(oFile, args)

        Assert.Equal(sName, sResult)
        Assert.Equal(sCode.Substring(0, 3), args(1))
        Assert.Equal(sMessage, args(2))
        Assert.Equal(sSecond, args(3))
    End Sub

    <Fact>
    Public Sub PartMissingFromTheCatalog_IsAnErrorAndTheOthersArePlaced()
        Dim iErrors As Integer = 0
        Dim placed = Place(iErrors, "SUPPORTOBID 00000100-0000-0000-0000-000000000000",
                           "BEGIN PARTS-LIST", "COUNT 5", "PART 1;1;ZRM 12.1", "PART 2;1;ZRM 99.1", "END PARTS-LIST",
                           "BEGIN CAD-OBJECTS-LIST", "OBJECT 1;10;1;0;0;0;3500;500", "OBJECT 2;11;2;0;0;0;3500;500", "END CAD-OBJECTS-LIST")

        ' ZRM 99.1 gets a name but has no catalog part, so it counts one error, while ZRM 12.1 is
        ' still placed.
        Assert.Equal(1, iErrors)
        Assert.Equal({"WZN_ZRM_12"}, placed.Select(Function(c) c.Name))
    End Sub

    <Fact>
    Public Sub HangerHeader_LiftsByTheInstallationLength_TurnsAboutItsHoleAndTakesTheLoadData()
        Dim iErrors As Integer = 0
        Dim placed = Place(iErrors, "SUPPORTOBID 00000200-0000-0000-0000-000000000000",
                           "BEGIN PARTS-LIST", "PART 1;1;FHD 10.20-5", "END PARTS-LIST",
                           "BEGIN CAD-OBJECTS-LIST", "OBJECT 1;10;1;90;0;0;3000;200", "END CAD-OBJECTS-LIST",
                           "BEGIN ASSEMBLY-DATA", "FH_TYP 3", "HOT 12.5", "TRAVEL -20.5", "END ASSEMBLY-DATA")

        Assert.Equal(0, iErrors)
        Dim oHanger As SupportComponent = placed.Single
        Dim oHole As Port = oHanger.Ports.Single(Function(p) p.Name = "Hole")
        ' The hanger's Hole lies at (20, 0, 3) and its RodEnd 0.1 lower at 2.9; an XAxis.X of -1
        ' shows it is turned about the hole.
        Assert.Equal("(20, 0, 3)", PosToString(oHole.Origin))
        Assert.Equal("(20, 0, 2.9)", PosToString(oHanger.Ports.Single(Function(p) p.Name = "RodEnd").Origin))
        Assert.Equal(-1, oHole.XAxis.X, 9)
        ' HOT 12.5 becomes an operating load of 12500, 1000 times the file value. TRAVEL -20.5
        ' keeps its sign and sets direction code 2, and FH_TYP is written to the support S-200.
        Assert.Equal(12500, CType(oHanger.GetPropertyValue("IJUAhsOperatingLoad", "OperatingLoad"), PropertyValueDouble).PropValue.Value)
        Assert.Equal(-20.5, CType(oHanger.GetPropertyValue("IJUAhsMovement", "Movement"), PropertyValueDouble).PropValue.Value)
        Assert.Equal(2, CType(oHanger.GetPropertyValue("IJUAhsMovementDir", "MovementDirection"), PropertyValueCodelist).PropValue)
        Assert.Equal("3", CType(ModelObject("S-200").GetPropertyValue("IJUAHgrDesignSupp", "FH_TYP"), PropertyValueString).PropValue)
    End Sub

    <Fact>
    Public Sub ClampHeader_KeepsItsRoutePortOnTheTargetWhenPlacedAwayFromIt()
        Dim iErrors As Integer = 0
        Dim placed = Place(iErrors, "SUPPORTOBID 00000100-0000-0000-0000-000000000000",
                           "BEGIN PARTS-LIST", "PART 1;1;VKK 12.5", "END PARTS-LIST",
                           "BEGIN CAD-OBJECTS-LIST", "OBJECT 1;10;1;0;0;0;3000;200", "END CAD-OBJECTS-LIST")

        Assert.Equal(0, iErrors)
        ' Even when the clamp is placed elsewhere, its Route port is moved onto the support
        ' position (10, 5, 3).
        Assert.Equal("(10, 5, 3)", ImportTests.PortAt(placed.Single, "Route"))
    End Sub

    <Fact>
    Public Sub LeftOverQuantity_IsAddedAtTheSupportPosition()
        Dim iErrors As Integer = 0
        Dim placed = Place(iErrors, "SUPPORTOBID 00000100-0000-0000-0000-000000000000",
                           "BEGIN PARTS-LIST", "PART 1;3;ZRM 12.1", "END PARTS-LIST",
                           "BEGIN CAD-OBJECTS-LIST", "OBJECT 1;10;1;0;0;0;3500;500", "END CAD-OBJECTS-LIST")

        ' A quantity of 3 gives three parts, and the left-over ones go to the support position:
        ' the third part's RodEnd1 is at (10, 5, 3) and its RodEnd2 at (10, 5, 3.5).
        Assert.Equal(3, placed.Count)
        Assert.Equal("(10, 5, 3)", ImportTests.PortAt(placed(2), "RodEnd1"))
        Assert.Equal("(10, 5, 3.5)", ImportTests.PortAt(placed(2), "RodEnd2"))
    End Sub

    <Fact>
    Public Sub RemoveOld_DeletesOnlyWhenAllChildrenAreTheCommands()
        Dim oFile As FinFile = Read("SUPPORTOBID 00000100-0000-0000-0000-000000000000",
                                    "BEGIN PARTS-LIST", "PART 1;1;ZRM 12.1", "END PARTS-LIST",
                                    "BEGIN CAD-OBJECTS-LIST", "OBJECT 1;10;1;0;0;0;3500;500", "END CAD-OBJECTS-LIST")
        Dim oSupport As DesignSupport = oFile.Support
        Dim iErr, iOk As Integer
        oFile.CreateParts(iErr, iOk, True)
        ' With True, each run deletes the parts the last run placed, so two runs still leave a
        ' single component.
        oFile.CreateParts(iErr, iOk, True)
        Assert.Equal(1, oSupport.Components.Count)

        Dim oForeign As SupportComponent = oSupport.AddSupportComponent(oSupport.Components.First.Part, oSupport.SupportPosition)
        ' A component the file did not place blocks the deletion: the old one, the foreign one and
        ' the new one give 3 components.
        oFile.CreateParts(iErr, iOk, True)
        Assert.Equal(3, oSupport.Components.Count)
        Assert.Contains(oForeign, oSupport.Components)
    End Sub
End Class
