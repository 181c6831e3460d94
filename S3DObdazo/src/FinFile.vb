' Reads a keyword-based text file that describes one support, and builds that support's components
' in the model. The constructor maps each leading keyword to a collector object and reads the file
' through those collectors. It then resolves the support by its OBID and hangs it under the given
' tree node. CreateParts turns each PART line into a catalog name through createPartName, looks
' the part up, and calls PlaceComponent once per OBJECT line to add, move and rotate a component
' relative to the support; any quantity left over is added without positioning. The current
' section name and the test-OBID cursor are Shared, so they carry over from one instance to the
' next, and CreateParts uses the support directly, so one must have been found first.
Imports System.IO
Imports Valnovex.SP3D.Support.Middle
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Common.Client.Services

''' <summary>
''' Each instance owns one input file and one tree node. Status colours that node, and its child
''' nodes hold the support line and every placement message.
''' </summary>
Public Class FinFile
    ''' <summary>
    ''' Each value is shown as a node colour through currentColor. FileNotValid is the zero value,
    ''' so mStatus holds it until Status is first assigned.
    ''' </summary>
    Public Enum FINStatus
        FileNotValid
        FileValid
        SupportFound
        ComponentsPlaced
        ComponentsPlaceInError
        ''' <summary>
        ''' No status: the file has not been classified.
        ''' </summary>
        NA
    End Enum
    ''' <summary>
    ''' Holds one PART line after catalog lookup. mHeader is the three-letter type prefix. count
    ''' starts at the listed quantity and drops by one for each OBJECT line that uses the part.
    ''' mPart2 holds the optional second catalog part of two-piece types.
    ''' </summary>
    Private Class MyPartInfo
        Public mPartName, mHeader As String
        Public mPart As Valnovex.SP3D.ReferenceData.Middle.Part
        Public count As Integer

        Public mPartName2 As String
        Public mPart2 As Valnovex.SP3D.ReferenceData.Middle.Part

        Public Sub New(sPartName As String, sHeader As String, oPart As Valnovex.SP3D.ReferenceData.Middle.Part, sCount As String)
            mPartName = sPartName
            mHeader = sHeader
            mPart = oPart
            ' Integer.Parse throws on a non-numeric quantity. CreateParts passes 0 for entries
            ' whose lookup failed, so those entries never get additional copies.
            count = Integer.Parse(sCount)
        End Sub
    End Class
    ''' <summary>
    ''' Holds one OBJECT line. Before and After link it to its neighbours in file order, so
    ''' placement rules can look at the adjacent part types.
    ''' </summary>
    Private Class myCatObject
        Public Teilnummber, BauteilKenner, TeilInStrang As Integer
        Public Rotation, Querx, Query, Height, Einbaumass As Double
        Public Before As myCatObject = Nothing
        Public After As myCatObject = Nothing
        Public Sub New(sIn As String)
            Try
                ' Substring(6) skips the six-character OBJECT keyword and the rest is split on
                ' semicolons. At least eight fields are needed; otherwise the exception is logged
                ' and any field not yet assigned stays at zero.
                Dim s() As String = sIn.Substring(6).Split(";")
                ' The three identifiers are converted from trimmed text by implicit conversion.
                ' TeilInStrang is the PART number that later keys dicMyParts.
                Teilnummber = s(0).Trim
                BauteilKenner = s(1).Trim
                TeilInStrang = s(2).Trim
                ' Angles arrive in degrees and lengths in millimetres, parsed with the invariant
                ' culture so that a dot is the decimal mark. For example, fields
                ' 90;150;200;1000;250 give Rotation π/2, Querx 0.15, Query 0.2, Height 1.0 and
                ' Einbaumass 0.25.
                Rotation = Math.PI / 180 * Double.Parse(s(3), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Querx = 0.001 * Double.Parse(s(4), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Query = 0.001 * Double.Parse(s(5), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Height = 0.001 * Double.Parse(s(6), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Einbaumass = 0.001 * Double.Parse(s(7), System.Globalization.CultureInfo.InvariantCulture.NumberFormat)
                Before = Nothing
                After = Nothing
            Catch ex As Exception
                gFrmLog.ExceptionHandler(ex, "")
            End Try
        End Sub
        ''' <summary>
        ''' Returns the header of the following object's part. It returns an empty string when this
        ''' is the last object or when the following object's part number is not a key in dicParts.
        ''' The integer part number is matched as its decimal text.
        ''' </summary>
        Public Function NextTyp(dicParts As Dictionary(Of String, MyPartInfo)) As String
            If After IsNot Nothing Then
                Dim oInfo As MyPartInfo = Nothing
                If dicParts.TryGetValue(After.TeilInStrang, oInfo) Then
                    Return oInfo.mHeader
                End If
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Mirror of NextTyp for the preceding object. PlaceComponent compares these headers, so an
        ''' empty result sends it to the fallback branch of each neighbour rule.
        ''' </summary>
        Public Function PreviousTyp(dicParts As Dictionary(Of String, MyPartInfo)) As String
            If Before IsNot Nothing Then
                Dim oInfo As MyPartInfo = Nothing
                If dicParts.TryGetValue(Before.TeilInStrang, oInfo) Then
                    Return oInfo.mHeader
                End If
            End If
            Return ""
        End Function
    End Class
    ''' <summary>
    ''' Base handler for one keyword. ReadFIN passes it the whole trimmed line, keyword included.
    ''' The base Add ignores the line, and END relies on that.
    ''' </summary>
    Private Class FinAction
        Public x As Integer
        Public Overridable Sub Add(s As String)
        End Sub
    End Class
    Private Class FinActionBegin
        Inherits FinAction
        Public Overrides Sub Add(s As String)
            Dim val() As String = s.Split(Sep, System.StringSplitOptions.RemoveEmptyEntries)
            ' Sets the Shared CurrentSection from the token after BEGIN, and the other handlers
            ' read it to decide where following lines belong. Because it is Shared, it persists
            ' into the next file read. A BEGIN line with no name throws, and ReadFIN reports that
            ' with the line number.
            CurrentSection = val(1)
        End Sub
    End Class
    Private Class FinActionCount
        Inherits FinAction
        ''' <summary>
        ''' A counter stays -1 when its section has no COUNT line, so CreateParts then logs a
        ''' mismatch for it.
        ''' </summary>
        Public CountParts As Integer = -1
        Public CountObjects As Integer = -1
        Public countCatData As Integer = -1
        Public Overrides Sub Add(s As String)
            Dim val() As String = s.Split(Sep, System.StringSplitOptions.RemoveEmptyEntries)
            ' The second token is converted to Integer implicitly and stored in the counter for
            ' the current section. A COUNT line in any other section is ignored.
            Dim i As Integer = val(1)

            Select Case CurrentSection
                Case "PARTS-LIST"
                    CountParts = i
                Case "CAD-OBJECTS-LIST"
                    CountObjects = i
                Case "CAD-DATA-LIST"
                    countCatData = i

            End Select
        End Sub
    End Class

    Private Class FinactionPart
        Inherits FinAction
        ''' <summary>
        ''' PART lines are kept whole, keyword included, and are parsed only in CreateParts.
        ''' </summary>
        Public PartList As New System.Collections.ObjectModel.Collection(Of String)
        Public Overrides Sub Add(s As String)
            PartList.Add(s)
        End Sub
    End Class
    Private Class FinActionEnd
        Inherits FinAction
    End Class

    Private Class FinactionObject
        Inherits FinAction
        Public ObjectListC As New System.Collections.ObjectModel.Collection(Of myCatObject)
        Private LastObject As myCatObject = Nothing
        Public Overrides Sub Add(s As String)
            ' Each OBJECT line becomes a myCatObject chained to the previous one, so the
            ' collection also works as a linked list in file order. LastObject is reset only with
            ' the instance, so the chain also joins OBJECT lines from different sections.
            Dim co As New myCatObject(s)
            ObjectListC.Add(co)
            If Not LastObject Is Nothing Then
                co.Before = LastObject
                LastObject.After = co
            End If
            LastObject = co
        End Sub
    End Class
    Private Class FinActionCadData
        Inherits FinAction
        Public CadDataList As New System.Collections.ObjectModel.Collection(Of String)
        Public Overrides Sub Add(s As String)
            ' DATA lines are kept only inside CAD-DATA-LIST; the same keyword in any other section
            ' is dropped.
            Select Case CurrentSection
                Case "CAD-DATA-LIST"
                    CadDataList.Add(s)
            End Select
        End Sub
    End Class
    Private Class FinActionSupportObid
        Inherits FinAction
        Public mObid As String = Nothing
        Public Overrides Sub Add(s As String)
            Dim val() As String = s.Split(Sep, System.StringSplitOptions.RemoveEmptyEntries)
            ' A bare SUPPORTOBID line yields an empty OBID, which the constructor treats the same
            ' as a missing one.
            If val.Length > 1 Then
                mObid = val(1)
            Else
                mObid = ""
            End If
        End Sub
    End Class
    Private Class FinActionAddData
        Inherits FinAction
        Public AddDataList As New System.Collections.ObjectModel.Collection(Of String)
        Public Overrides Sub Add(s As String)
            ' All eight load keywords share this one instance, so their lines collect in a single
            ' list in file order. Lines are kept only while the section is ASSEMBLY-DATA or
            ' LOAD-DATA.
            Select Case CurrentSection
                Case "ASSEMBLY-DATA", "LOAD-DATA"
                    AddDataList.Add(s)
            End Select
        End Sub
    End Class
    Private Class FinActionLKData
        Inherits FinAction
        Public LKDataList As New System.Collections.ObjectModel.Collection(Of String)
        Public Overrides Sub Add(s As String)
            ' The design-data keywords share this instance. CreateParts later writes each kept
            ' line to a property named after its keyword.
            Select Case CurrentSection
                Case "REQUIRED-DATA", "ASSEMBLY-DATA", "PIPE-DATA"
                    LKDataList.Add(s)
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' Cursor into the comma-separated TestSupports list, Shared by all instances. The value -1
    ''' means the list has not been split yet. Each file without its own OBID takes the next entry
    ''' until the list runs out.
    ''' </summary>
    Public Shared TestIndex As Integer = -1
    Private Shared TestObidList() As String
    ''' <summary>
    ''' Splits keyword lines on single spaces. The handlers use RemoveEmptyEntries so that repeated
    ''' spaces do not shift the token index.
    ''' </summary>
    Private Shared Sep = New Char() {" "c}
    ''' <summary>
    ''' Maps each leading keyword to its handler. Several keywords share one handler so that their
    ''' lines collect in one list.
    ''' </summary>
    Private dicFinKeys As Dictionary(Of String, FinAction) = Nothing
    Public mNode As Windows.Forms.TreeNode

    Private mStatus As FINStatus
    ''' <summary>
    ''' Gives the colour for the tree node. Yellow is reached only for a value outside the enum.
    ''' </summary>
    Private ReadOnly Property currentColor As Drawing.Color
        Get
            Select Case Status
                Case FINStatus.FileNotValid
                    Return Drawing.Color.Red
                Case FINStatus.FileValid
                    Return Drawing.Color.Black
                Case FINStatus.SupportFound
                    Return Drawing.Color.Blue
                Case FINStatus.ComponentsPlaced
                    Return Drawing.Color.Green
                Case FINStatus.ComponentsPlaceInError
                    Return Drawing.Color.DarkRed
                Case FINStatus.NA
                    Return Drawing.Color.Gray
            End Select
            Return Drawing.Color.Yellow
        End Get
    End Property
    Public FullFileName As String

    Private mSupport As Valnovex.SP3D.Support.Middle.DesignSupport = Nothing
    Private SupportNode As Windows.Forms.TreeNode = Nothing

    Public Msg As String = ""

    ''' <summary>
    ''' Name from the most recent BEGIN line. It is Shared, so it is common to all instances and is
    ''' not reset between files.
    ''' </summary>
    Private Shared CurrentSection As String = ""

    ''' <summary>
    ''' Handlers that keep parsed data are fields, so CreateParts can read them after ReadFIN. The
    ''' BEGIN and END handlers keep nothing and are created inline in SetupFinKeys.
    ''' </summary>
    Private oFinActionCount As New FinActionCount
    Private oFinActionPart As New FinactionPart
    Private oFinActionObject As New FinactionObject
    Private oFinActionSupportObid As New FinActionSupportObid
    Private oFinActionCatData As New FinActionCadData
    Private oFinActionAddData As New FinActionAddData
    Private oFinActionLKData As New FinActionLKData
    Public Property Support As Valnovex.SP3D.Common.Middle.BusinessObject
        Get
            Return mSupport
        End Get
        Set(value As Valnovex.SP3D.Common.Middle.BusinessObject)
            ' A new value first removes the previous support node, so the tree shows at most one
            ' support line.
            If SupportNode IsNot Nothing Then
                SupportNode.Remove()
                SupportNode = Nothing
            End If
            ' A non-null object that is not a DesignSupport leaves mSupport as it was and adds no
            ' node.
            If value Is Nothing Then
                mSupport = Nothing

            ElseIf TypeOf value Is Valnovex.SP3D.Support.Middle.DesignSupport Then
                mSupport = value
                ' mNode must already be set; the constructor does this before assigning Support.
                SupportNode = mNode.Nodes.Add("Support: " & mSupport.ToString)
                ' When the parameter is on, the support is renamed to the input file name without
                ' its extension, and the change is committed in its own transaction. For example,
                ' A12.fin renames the support to A12 unless it already has that name. A failed
                ' rename is logged and the support stays assigned.
                If gParameters.SupportGetStkFileName Then
                    Dim sName As String = IO.Path.GetFileNameWithoutExtension(FullFileName)
                    If sName <> mSupport.ToString Then
                        Try
                            mSupport.SetUserDefinedName(sName)
                            ClientServiceProvider.TransactionMgr.Commit("Change Support Name")
                        Catch ex As Exception
                            gFrmLog.ExceptionHandler(ex, "")
                        End Try
                    End If
                End If
            End If
        End Set

    End Property

    Public Property Status As FINStatus
        Get
            Return mStatus
        End Get
        Set(value As FINStatus)
            mStatus = value
            ' Every status change recolours the tree node through currentColor.
            mNode.ForeColor = currentColor
        End Set
    End Property
    ''' <summary>
    ''' Order matters here. The node must be set before Support is assigned, and SetupFinKeys must
    ''' run before ReadFIN because ReadFIN dispatches through dicFinKeys.
    ''' </summary>
    Public Sub New(oNo As Windows.Forms.TreeNode, fName As String)
        mNode = oNo
        FullFileName = fName
        SetupFinKeys()
        ReadFIN(fName)
        ' When the file has no OBID, the next entry of the TestSupports parameter is used. With
        ' "a,b", the first such file gets a, the second gets b, and any later ones get none.
        If oFinActionSupportObid.mObid Is Nothing OrElse oFinActionSupportObid.mObid.Length = 0 Then
            If (gParameters.TestSupports.Length > 0) Then
                If (TestIndex < 0) Then
                    TestObidList = gParameters.TestSupports.Split(",")
                    TestIndex = 0
                End If
                If (TestIndex < TestObidList.Length) Then
                    oFinActionSupportObid.mObid = TestObidList(TestIndex)
                    TestIndex += 1
                End If
            End If
        End If
        ' Msg is passed ByRef to the lookup, so a message set there replaces the one ReadFIN left.
        ' An exception leaves Support empty and stores a not-found error text in Msg.
        If Not oFinActionSupportObid.mObid Is Nothing AndAlso oFinActionSupportObid.mObid.Length > 0 Then
            Try
                Support = frmParameter.ScParameter.GetObjectByGuid(oFinActionSupportObid.mObid, Msg)
            Catch ex As Exception
                Msg = gFrmLog.Output("Support OBID: " & oFinActionSupportObid.mObid & " not found in model.", FrmLog.ErrorStates.ES_Error, "")
                Support = Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds the keyword table once per instance. Keywords match case-sensitively because the
    ''' dictionary uses the default string comparer. A repeated key would throw on Add, and the
    ''' exception would be logged.
    ''' </summary>
    Public Sub SetupFinKeys()
        Try
            If dicFinKeys Is Nothing Then
                dicFinKeys = New Dictionary(Of String, FinAction)
                ' BEGIN and END get fresh handlers. END uses the base Add, which does nothing, so
                ' END lines have no effect on the section.
                dicFinKeys.Add("BEGIN", New FinActionBegin)
                dicFinKeys.Add("COUNT", oFinActionCount)
                dicFinKeys.Add("PART", oFinActionPart)
                dicFinKeys.Add("END", New FinActionEnd)

                dicFinKeys.Add("OBJECT", oFinActionObject)
                dicFinKeys.Add("DATA", oFinActionCatData)

                dicFinKeys.Add("SUPPORTOBID", oFinActionSupportObid)

                ' Each load-data keyword routes to the same AddData handler, which applies its own
                ' section filter.
                dicFinKeys.Add("FH_TYP", oFinActionAddData)
                dicFinKeys.Add("HOT", oFinActionAddData)
                dicFinKeys.Add("COLD", oFinActionAddData)
                dicFinKeys.Add("TRAVEL", oFinActionAddData)
                dicFinKeys.Add("DEVIATION", oFinActionAddData)
                dicFinKeys.Add("EXCESSTRAVUP", oFinActionAddData)
                dicFinKeys.Add("EXCESSTRAVDN", oFinActionAddData)
                dicFinKeys.Add("BLOCKPOS", oFinActionAddData)

                ' Each design-data keyword routes to the same LKData handler; the keyword later
                ' becomes the property name.
                dicFinKeys.Add("RH_TYP", oFinActionLKData)
                dicFinKeys.Add("LK_TYP", oFinActionLKData)
                dicFinKeys.Add("LK_NUM", oFinActionLKData)
                dicFinKeys.Add("DISTANCE", oFinActionLKData)
                dicFinKeys.Add("LOAD_TYPE", oFinActionLKData)
                dicFinKeys.Add("SPRINGRATE_G", oFinActionLKData)
                dicFinKeys.Add("FORCE_NORMAL", oFinActionLKData)
                dicFinKeys.Add("FORCE_ALL", oFinActionLKData)
                dicFinKeys.Add("Z_STATLOAD", oFinActionLKData)
                dicFinKeys.Add("DYNFORCE", oFinActionLKData)
                dicFinKeys.Add("MOV_NORMAL", oFinActionLKData)
                dicFinKeys.Add("MOV_ALL", oFinActionLKData)
                dicFinKeys.Add("MOV_HANGER", oFinActionLKData)
                dicFinKeys.Add("Z_TEST_LOAD", oFinActionLKData)

                dicFinKeys.Add("VERTIKALDIR_UP", oFinActionLKData)
            End If
        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
        End Try
    End Sub
    Private Sub ReadFIN(fName As String)
        Dim nLine As Integer = 0
        Try
            If Not System.IO.File.Exists(fName) Then
                Msg = "File not found: " & fName
                Exit Sub
            End If
            ' Reads the file line by line. Each line is trimmed, cut at its last "//" and skipped
            ' if empty; its first space-delimited token is the keyword. Lines whose keyword is not
            ' in the table are ignored.
            Using oStream As New StreamReader(fName)
                Dim sLine As String = oStream.ReadLine
                Do Until sLine Is Nothing
                    nLine += 1
                    sLine = sLine.Trim
                    ' Only the text from the last "//" onward is removed. For example, "PART 1; 2
                    ' // a // b" keeps "PART 1; 2 // a ".
                    Dim pos As Integer = sLine.LastIndexOf("//")
                    If pos >= 0 Then
                        sLine = sLine.Substring(0, pos)
                    End If
                    If sLine.Length = 0 Then
                        sLine = oStream.ReadLine
                        Continue Do
                    End If
                    Dim sFirst As String
                    ' The keyword ends at the first space. A line with no space is a keyword
                    ' alone, such as END.
                    pos = sLine.IndexOf(" ")
                    If pos < 0 Then
                        sFirst = sLine
                    Else
                        sFirst = sLine.Substring(0, pos)
                    End If
                    Dim val As FinAction = Nothing
                    If dicFinKeys.TryGetValue(sFirst, val) Then
                        ' The full line, keyword included, goes to the handler, which applies its
                        ' own section filter.
                        val.Add(sLine)
                    End If
                    sLine = oStream.ReadLine
                Loop
            End Using
            ' Sets a fallback message when no earlier message was set and no support is assigned
            ' yet. The constructor resolves the support only after this method returns.
            If Msg.Length = 0 And Support Is Nothing Then
                Msg = "No Support information found."
            End If
        Catch ex As Exception
            ' Any exception stops reading. Msg records the 1-based number of the line being
            ' processed, and lines read before it stay in the handlers.
            Msg = "Line nr " & nLine & ": " & gFrmLog.ExceptionHandler(ex, "Line nr: " & nLine)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Places all components of the file on the support and returns how many it created. iErr and
    ''' iOK are ByRef running totals kept by the caller. Each PlaceComponent call raises one of
    ''' them, and iErr also rises for every lookup failure.
    ''' </summary>
    Public Function CreateParts(ByRef iErr As Integer, ByRef iOK As Integer, bRemoveOld As Boolean) As Integer
        Dim iCreated As Integer = 0
        Dim RefInfo As String = ""

        Try
            ' Snapshots the incoming error total so that the final status reflects only errors
            ' from this call.
            Dim oldErrors = iErr
            ' Clears earlier placement messages but keeps the support node, which is re-added to
            ' the cleared collection.
            mNode.Nodes.Clear()
            If SupportNode IsNot Nothing Then
                mNode.Nodes.Add(SupportNode)
            End If

            ' Count mismatches are logged at debug level only. Placement continues with whatever
            ' lines were read.
            If oFinActionPart.PartList.Count <> oFinActionCount.CountParts Then
                gFrmLog.Output("Invalid number of parts: count = " & oFinActionCount.CountParts & ", but " & oFinActionPart.PartList.Count & " foun.", FrmLog.ErrorStates.ES_Debug, "")
            End If
            If oFinActionObject.ObjectListC.Count <> oFinActionCount.CountObjects Then
                gFrmLog.Output("Invalid number of objects: count = " & oFinActionCount.CountObjects & ", but " & oFinActionObject.ObjectListC.Count & " foun.", FrmLog.ErrorStates.ES_Debug, "")
            End If
            If oFinActionCatData.CadDataList.Count <> oFinActionCount.countCatData Then
                gFrmLog.Output("Invalid number of parts: count = " & oFinActionCount.countCatData & ", but " & oFinActionCatData.CadDataList.Count & " foun.", FrmLog.ErrorStates.ES_Debug, "")
            End If

            If bRemoveOld Then
                ' Old components are removed only if every child of the support carries this
                ' program's stamp; see RemoveOldParts.
                RemoveOldParts(mSupport)
            End If
            ' Records the source file name, the program name and its version on the support.
            mSupport.SetPropertyValue(IO.Path.GetFileName(FullFileName), "IJHgr3rdParty", "ThirdPartySupName")
            mSupport.SetPropertyValue(My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString, "IJHgr3rdParty", "ProgVersion")

            ' Each design-data line "KEY value" becomes property KEY of IJUAHgrDesignSupp, with
            ' two exceptions. LK_TYP maps to LK_Typ, and the four force and movement keys pass
            ' through Check6ValueString first. A line with no value is skipped.
            If mSupport.SupportsInterface("IJUAHgrDesignSupp") Then
                For Each sValue As String In oFinActionLKData.LKDataList
                    Dim field As String
                    Dim pos As Integer = sValue.IndexOf(" ")
                    If pos < 0 Then
                        field = sValue
                    Else
                        field = sValue.Substring(0, pos).Trim
                        sValue = sValue.Substring(pos + 1).Trim
                        Select Case field
                            Case "LK_TYP"
                                mSupport.SetPropertyValue(sValue, "IJUAHgrDesignSupp", "LK_Typ")
                            Case "FORCE_ALL", "FORCE_NORMAL", "MOV_NORMAL", "MOV_ALL"
                                mSupport.SetPropertyValue(Check6ValueString(sValue), "IJUAHgrDesignSupp", field)
                            Case Else
                                mSupport.SetPropertyValue(sValue, "IJUAHgrDesignSupp", field)
                        End Select
                    End If
                Next
            End If


            Dim ccb As New Valnovex.SP3D.ReferenceData.Middle.Services.CatalogBaseHelper(ClientServiceProvider.WorkingSet.ActiveConnection)
            Dim dicMyParts As New Dictionary(Of String, MyPartInfo)

            ' Maps the first semicolon field of each DATA line, the part number, to the rest of
            ' the line; createPartName searches that text for an SSG subtype. A repeated part
            ' number throws, and the outer catch then aborts placement.
            Dim dicCatData As New Dictionary(Of String, String)
            For Each s1 As String In oFinActionCatData.CadDataList
                Dim header As String
                Dim pos As Integer = s1.IndexOf(" ")
                If pos < 0 Then
                    header = s1
                Else
                    header = s1.Substring(0, pos)
                    s1 = s1.Substring(pos + 1)
                    Dim s2() As String = s1.Split(";")
                    Dim Teilnummer As String = s2(0).Trim()
                    dicCatData.Add(Teilnummer, s1)
                End If
            Next
            ' PART lines read as "PART number; quantity; designation". Each is converted to a
            ' catalog name and looked up, and dicMyParts gets one entry per part number whatever
            ' the outcome. On failure the entry has a null part and a zero count, so later objects
            ' for it are skipped without another error.
            For Each s1 As String In oFinActionPart.PartList
                Dim val As String = ""
                Dim pos As Integer = s1.IndexOf(" ")
                If pos < 0 Then
                    val = s1
                Else
                    val = s1.Substring(0, pos)
                    s1 = s1.Substring(pos + 1)
                    Dim s2() As String = s1.Split(";")
                    Dim sFbtNr As String = s2(0).Trim
                    Dim sAnzahl As String = s2(1).Trim
                    Dim sFbt As String = s2(2).Trim

                    ' RefInfo prefixes every log and tree message until the part loop ends, when
                    ' the log reference is cleared.
                    RefInfo = "Part(" & sFbtNr & ") " & sFbt & " "
                    gFrmLog.Reference(2) = RefInfo

                    Dim sParts, sCatString, sBase, sMsg As String
                    sCatString = ""
                    ' TryGetValue resets sCatString to Nothing when the part number has no DATA
                    ' line.
                    dicCatData.TryGetValue(sFbtNr, sCatString)
                    sBase = ""
                    sMsg = ""
                    sParts = ""
                    ' createPartName returns the catalog name and fills three ByRef values: sBase
                    ' with the three-letter header, sParts with a second catalog name for
                    ' two-piece types, and sMsg when the type is unsupported.
                    sFbt = createPartName(sFbt, sBase, sMsg, sParts, sCatString)
                    If sMsg.Length > 0 Then
                        Dim nOd As Windows.Forms.TreeNode = mNode.Nodes.Add(RefInfo + " " + sMsg)
                        mNode.ForeColor = Drawing.Color.Red
                        nOd.ForeColor = Drawing.Color.Red
                        iErr += 1
                        dicMyParts.Add(sFbtNr, New MyPartInfo("", "", Nothing, 0))
                    Else
                        Dim oPart As Valnovex.SP3D.ReferenceData.Middle.Part = Nothing
                        Try
                            ' A lookup exception is treated the same as a part not found.
                            oPart = ccb.GetPart(sFbt)
                        Catch ex As Exception
                            oPart = Nothing
                        End Try
                        If oPart Is Nothing Then
                            Dim nOd As Windows.Forms.TreeNode = mNode.Nodes.Add(RefInfo + " " + gFrmLog.Output(sFbt & " not found in catalog.", FrmLog.ErrorStates.ES_Error, ""))
                            mNode.ForeColor = Drawing.Color.Red
                            nOd.ForeColor = Drawing.Color.Red
                            iErr += 1
                            dicMyParts.Add(sFbtNr, New MyPartInfo("", "", Nothing, 0))
                        Else
                            Dim oInfo As New MyPartInfo(sFbt, sBase, oPart, sAnzahl)
                            dicMyParts.Add(sFbtNr, oInfo)
                            ' The second part is optional. If it is not found, an error is counted
                            ' but the first part is still placed.
                            If sParts.Length > 0 Then
                                Dim oPart2 As Valnovex.SP3D.ReferenceData.Middle.Part = Nothing
                                Try
                                    oPart2 = ccb.GetPart(sParts)
                                Catch ex As Exception
                                    oPart2 = Nothing
                                End Try
                                If oPart2 Is Nothing Then
                                    Dim nOd As Windows.Forms.TreeNode = mNode.Nodes.Add(RefInfo + " " + gFrmLog.Output(sParts & " not found in catalog.", FrmLog.ErrorStates.ES_Error, ""))
                                    mNode.ForeColor = Drawing.Color.Red
                                    nOd.ForeColor = Drawing.Color.Red
                                    iErr += 1
                                Else
                                    oInfo.mPartName2 = sParts
                                    oInfo.mPart2 = oPart2
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            gFrmLog.Reference(2) = ""
            ' nMax becomes half the largest Query among all objects and is subtracted from every
            ' y, centring the layout across. For example, Query values 0.1 and 0.3 give nMax 0.15
            ' and y offsets -0.05 and 0.15. Because nMax starts at 0, negative values never raise
            ' it.
            Dim nMax As Double = 0
            For Each oCo As myCatObject In oFinActionObject.ObjectListC
                Dim mz As Double = oCo.Query
                If mz > nMax Then
                    nMax = mz
                End If
            Next
            nMax = 0.5 * nMax
            ' Objects are placed in file order, once for the main part and once more for a second
            ' part if one was found.
            For Each oCo As myCatObject In oFinActionObject.ObjectListC
                Dim Teilnummber As String = oCo.Teilnummber
                Dim TeilInStrang As String = oCo.TeilInStrang
                Dim Rotation As Double = 0
                Dim Rotz As Double = 0
                Dim support As String = "Surface"
                Dim port As String = ""
                Dim x1 As Double = 0
                Dim y1 As Double = 0
                Dim z1 As Double = 0
                Dim Einbaumass As Double = 0
                Dim bOmitScaleConversion As Boolean = False

                Rotation = oCo.Rotation
                x1 = oCo.Querx
                y1 = oCo.Query
                z1 = oCo.Height
                Einbaumass = oCo.Einbaumass

                RefInfo = Teilnummber & "  " & TeilInStrang & " "
                Dim oInfo As MyPartInfo = Nothing
                ' An object that names a part number with no PART line is an error. TeilInStrang
                ' is used as text so that it matches the dictionary keys.
                If Not dicMyParts.TryGetValue(TeilInStrang, oInfo) Then
                    Dim nOd As Windows.Forms.TreeNode = mNode.Nodes.Add(RefInfo + " " + gFrmLog.Output("Part No. " & TeilInStrang & " not found.", FrmLog.ErrorStates.ES_Error, ""))
                    mNode.ForeColor = Drawing.Color.Red
                    nOd.ForeColor = Drawing.Color.Red
                    iErr += 1
                Else
                    ' count tracks how many of the listed quantity are still unplaced. It goes
                    ' negative when more objects use a part than its quantity allows.
                    oInfo.count -= 1
                    If oInfo.mPart Is Nothing Then
                        ' Parts whose lookup failed were already counted as errors, so they are
                        ' skipped silently here.
                        Continue For
                    End If
                    PlaceComponent(oInfo, oInfo.mPart, oInfo.mPartName, RefInfo, x1, y1 - nMax, z1, Einbaumass, Rotation, iOK, iErr, iCreated, False, oCo, dicMyParts)
                    If Not oInfo.mPart2 Is Nothing Then
                        PlaceComponent(oInfo, oInfo.mPart2, oInfo.mPartName2, RefInfo, x1, y1 - nMax, z1, Einbaumass, Rotation, iOK, iErr, iCreated, True, oCo, dicMyParts)
                    End If
                End If
            Next
            gFrmLog.Reference(2) = ""

            ' Any quantity left over is added as extra components at the support position, with no
            ' move or rotation. For example, quantity 3 with one OBJECT line adds two more.
            For Each sOberPart As KeyValuePair(Of String, MyPartInfo) In dicMyParts
                Dim oinfo As MyPartInfo = sOberPart.Value
                If oinfo.count > 0 And Not oinfo.mPart Is Nothing Then
                    RefInfo = "Additional Part  " & sOberPart.Key & " "
                    gFrmLog.Reference(2) = RefInfo
                    Dim oPos1 As New Valnovex.SP3D.Common.Middle.Position(mSupport.SupportPosition)
                    Dim oPos2 As New Valnovex.SP3D.Common.Middle.Position(mSupport.SupportPosition)
                    Dim j As Integer = oinfo.count
                    For i As Integer = 1 To j
                        Dim oBco As Valnovex.SP3D.Support.Middle.SupportComponent = mSupport.AddSupportComponent(oinfo.mPart, oPos2, oPos1)
                        iCreated += 1
                        Add3dParty(oBco)
                        Dim node As Windows.Forms.TreeNode = mNode.Nodes.Add(RefInfo & ("Part added: ") & oinfo.mPartName)
                        node.Tag = oBco
                    Next
                End If

            Next
            gFrmLog.Reference(2) = ""


            ' The status is an error if this call added any error, including lookup failures that
            ' placed nothing.
            If oldErrors < iErr Then
                Status = FINStatus.ComponentsPlaceInError
            Else
                Status = FINStatus.ComponentsPlaced
            End If

        Catch ex As Exception
            ' An exception ends placement midway. Components already added stay in the model, and
            ' the status is set to error.
            Msg = gFrmLog.ExceptionHandler(ex, "")
            Status = FINStatus.ComponentsPlaceInError
        End Try

        Return iCreated
    End Function

    ''' <summary>
    ''' Adds one component for an object and moves it into place. The position comes from the
    ''' object's offsets, and a per-type rule picks the anchoring port, any extra lift and the
    ''' rotations. The component is then translated so that port lies on pos1, and rotated about X,
    ''' Y and Z in that order. Exactly one of iOk or iErr is incremented, in Finally, whatever
    ''' happens.
    ''' </summary>
    Private Sub PlaceComponent(oInfo As MyPartInfo, oPart As Valnovex.SP3D.ReferenceData.Middle.Part, sPartName As String, PartNameDebug As String,
                               x As Double,
                               y As Double,
                               z As Double,
                               Einbaumass As Double,
                               RotationZ As Double,
                               ByRef iOk As Integer, ByRef iErr As Integer, ByRef iCreated As Integer, SecondPart As Boolean, sCatObj As myCatObject, dicParts As Dictionary(Of String, MyPartInfo))

        ' Occlength stays 0 for types that do not set it, and that 0 is still written when the
        ' component supports IJOAHgrOccLength.
        Dim Occlength As Double
        Dim bError As Boolean = False
        Try
            Dim rotX As Double = 0
            Dim rotY As Double = 0
            Dim support As String = "Surface"
            Dim portX As String = ""
            Dim portY As String = ""
            Dim bOccLength As Boolean = False

            PartNameDebug = PartNameDebug + " " + sPartName
            gFrmLog.Reference(2) = PartNameDebug

            ' bKeepPosition is the inverse of the OriginalPosition parameter. Several type rules
            ' below add port-based rotations or shifts only when it is true.
            Dim bKeepPosition As Boolean = Not gParameters.OriginalPosition
            Dim ort As Valnovex.SP3D.Common.Middle.Position = New Valnovex.SP3D.Common.Middle.Position(mSupport.SupportPosition)
            Dim pos1 As Valnovex.SP3D.Common.Middle.Position = New Valnovex.SP3D.Common.Middle.Position(mSupport.SupportPosition)
            Debug.Print(PartNameDebug)

            Dim sAx, sAy, sAz As Valnovex.SP3D.Common.Middle.Vector
            sAx = mSupport.XAxis
            sAy = mSupport.YAxis
            sAz = mSupport.ZAxis

            ' refAngle is the angle from global X to the support's Y axis, measured about global
            ' Z. For types whose header starts with one of the listed prefixes, it is added to the
            ' Z rotation so they follow the support's orientation. Because "L" is one of the
            ' prefixes, every header starting with L is included.
            Dim refAy As New Valnovex.SP3D.Common.Middle.Vector(1, 0, 0)
            Dim refAngle As Double = refAy.Angle(sAy, New Valnovex.SP3D.Common.Middle.Vector(0, 0, 1))
            If (refAngle > 2 * gParameters.EPSILON) And (oInfo.mHeader.StartsWith("HZ") Or
                                                                 oInfo.mHeader.StartsWith("HD") Or
                                                                 oInfo.mHeader.StartsWith("HB") Or
                                                                 oInfo.mHeader.StartsWith("HG") Or
                                                                 oInfo.mHeader.StartsWith("MS") Or
                                                                 oInfo.mHeader.StartsWith("L") Or
                                                                 oInfo.mHeader.StartsWith("FL") Or
                                                                 oInfo.mHeader.StartsWith("FSN") Or
                                                                 oInfo.mHeader.StartsWith("FSD") Or
                                                                 oInfo.mHeader.StartsWith("ZT") Or
                                                                 oInfo.mHeader.StartsWith("MB") Or
                                                                 oInfo.mHeader.StartsWith("SS")) Then
                RotationZ += refAngle
            End If
            ' When the support's Y axis has no Y component, the offsets are added along global X
            ' and Y. Otherwise y is applied along the support's X axis and x along its Y axis, by
            ' setting each axis vector's length to its offset before offsetting.
            If Math.Abs(sAy.Y) < gParameters.EPSILON Then
                pos1.X = pos1.X + x
                pos1.Y = pos1.Y + y
                ' Z is absolute: pos1 sits Einbaumass below the object's Height and ort sits at
                ' Height. For example, Height 1.0 and Einbaumass 0.25 give pos1.Z 0.75 and ort.Z
                ' 1.0.
                pos1.Z = z - Einbaumass
            Else
                sAx.Length = y
                sAy.Length = x

                pos1 = pos1.Offset(sAx).Offset(sAy)
                pos1.Z = z - Einbaumass
            End If

            ort = New Valnovex.SP3D.Common.Middle.Position(pos1)
            ort.Z = ort.Z + Einbaumass
            Dim bCheckPort2 As Boolean = False
            'src-Structure finden
            Dim arrSupportedComponents(1) As Valnovex.SP3D.Structure.Middle.MemberPart
            ' i counts the supporting objects, stopping at two. The L-type rules below treat i =
            ' 0, meaning nothing supports the support, as the case that needs a flip about Y.
            Dim i As Integer = 0
            Dim oBCO3 As Valnovex.SP3D.Support.Middle.SupportComponent
            Dim node As Windows.Forms.TreeNode
            For Each oSupportedComponents As Valnovex.SP3D.Common.Middle.BusinessObject In mSupport.SupportingObjects
                arrSupportedComponents(i) = oSupportedComponents
                i = i + 1
                If i > 1 Then
                    Exit For
                End If
            Next
            'Ports und Rotationen
            'Anpassung der Position falls erforderlich
            Select Case oInfo.mHeader
                ' In each type rule, support names the port moved onto pos1, which is also the
                ' centre of the Z rotation. portX and portY name the pivot ports for rotX and
                ' rotY. Many types lift both points by Einbaumass, so their anchor ends at the
                ' object's Height.
                Case "FHD"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                    support = "Hole"
                    RotationZ += Math.PI / 2
                Case "FHG"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                    support = "RodEnd2"
                Case "FHS"
                    support = "Structure"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                Case "FSG"
                    ' The second part is lifted by Einbaumass. The first part gets an occurrence
                    ' length of Einbaumass minus half its Diameter1; for example, 0.25 and 0.02
                    ' give 0.24.
                    support = "Port1"
                    If SecondPart Then
                        pos1.Z = pos1.Z + Einbaumass
                    Else
                        Dim d1 As Double = CType(oPart.GetPropertyValue("IJUAhsDiameter1", "Diameter1"), PropertyValueDouble).PropValue.Value
                        bOccLength = True
                        Occlength = Einbaumass - 0.5 * d1
                    End If
                Case "FSS", "FSP"
                    support = "Structure"
                    portY = "Structure"
                    rotY += Math.PI
                Case "HBN", "HBV", "HBS", "HDN", "HDV", "HDS", "HZN", "HZV", "HZS"
                    support = "Route"
                Case "KHD", "KVD"
                    support = "RodEnd"
                Case "MBS", "MBW"
                    support = "Structure"
                    ' After a part whose header starts with SS, SB or FS, this part is anchored on
                    ' Structure and flipped about X. Otherwise it hangs on its Pin with a quarter
                    ' turn. It gets one more quarter turn when it is first or last in the chain,
                    ' or when a neighbour's part is unknown.
                    If sCatObj.PreviousTyp(dicParts).StartsWith("SS") Or sCatObj.PreviousTyp(dicParts).StartsWith("SB") Or sCatObj.PreviousTyp(dicParts).StartsWith("FS") Then
                        portX = "Structure"
                        rotX += Math.PI
                    Else
                        support = "Pin"
                        RotationZ += Math.PI / 2
                    End If
                    If sCatObj.PreviousTyp(dicParts) = "" Or sCatObj.NextTyp(dicParts) = "" Then
                        RotationZ += Math.PI / 2
                    End If
                Case "MSL"
                    support = "Route"
                    ' Lifted by Einbaumass only when the next part's header starts with SS.
                    If sCatObj.NextTyp(dicParts).StartsWith("SS") Then
                        ort.Z = ort.Z + Einbaumass
                        pos1.Z = pos1.Z + Einbaumass
                    End If
                Case "SBV"
                    support = "Port1"
                    Occlength = Einbaumass
                    bOccLength = True
                Case "SSB"
                    support = "Port1"
                    ' A quarter turn is added when the support is turned away from global X, on
                    ' top of the refAngle turn applied above.
                    If (refAngle > 2 * gParameters.EPSILON) Then
                        RotationZ += Math.PI / 2
                    End If
                    ' The second piece is lifted by Einbaumass unless the next part is an SB type.
                    ' The first piece gets an occurrence length of Einbaumass minus half its
                    ' Diameter1, and when an SB part follows it is also flipped about Port1 and
                    ' lifted.
                    If SecondPart Then
                        If sCatObj.NextTyp(dicParts).StartsWith("SB") Then
                            pos1.Z = pos1.Z + 0
                        Else
                            pos1.Z = pos1.Z + Einbaumass
                        End If
                    Else
                        Dim d1 As Double = CType(oPart.GetPropertyValue("IJUAhsDiameter1", "Diameter1"), PropertyValueDouble).PropValue.Value
                        bOccLength = True
                        Occlength = Einbaumass - 0.5 * d1
                        If sCatObj.NextTyp(dicParts).StartsWith("SB") Then
                            portX = "Port1"
                            rotX += Math.PI
                            ort.Z = ort.Z + Einbaumass
                            pos1.Z = pos1.Z + Einbaumass
                        End If
                    End If
                Case "SSG"
                    support = "Port1"
                    If (refAngle > 2 * gParameters.EPSILON) Then
                        RotationZ += Math.PI / 2
                    End If
                    If SecondPart Then
                        pos1.Z = pos1.Z + Einbaumass
                    Else
                        Dim d1 As Double = CType(oPart.GetPropertyValue("IJUAhsDiameter1", "Diameter1"), PropertyValueDouble).PropValue.Value
                        bOccLength = True
                        Occlength = Einbaumass - 0.5 * d1
                        ' The shape length is written on the catalog part before the component is
                        ' added, and the formula depends on the subtype tag that createPartName
                        ' put into the name. For example, F1 with Einbaumass 0.5, Diameter1 0.02
                        ' and Shape1Length 0.05 gives Shape2Length 0.5 - 0.02 - 0.1 = 0.38.
                        Dim d01 As Double = CType(oPart.GetPropertyValue("IJUAhsShape1", "Shape1Length"), PropertyValueDouble).PropValue.Value
                        If sPartName.Contains("F1") Then
                            oPart.SetPropertyValue(Einbaumass - d1 - 2 * d01, "IJUAhsShape2", "Shape2Length")
                        ElseIf sPartName.Contains("F2k") Then
                            oPart.SetPropertyValue(Einbaumass - d1 - 4 * d01, "IJUAhsShape3", "Shape3Length")
                        Else
                            Dim d02x As Double = CType(oPart.GetPropertyValue("IJUAhsShape2", "Shape2Length"), PropertyValueDouble).PropValue.Value
                            oPart.SetPropertyValue(Einbaumass - d1 - 2 * d01 - 2 * d02x, "IJUAhsShape3", "Shape3Length")
                        End If
                    End If
                Case "MSN"
                    support = "Route"
                    RotationZ += Math.PI / 2
                Case "ZBK"
                    support = "Port1"
                Case "ZGM"
                    support = "RodEnd"
                    ' A quarter turn is added after a ZLN. Before a ZRM or ZLM the part is flipped
                    ' about RodEnd; otherwise it is lifted by Einbaumass.
                    Select Case sCatObj.PreviousTyp(dicParts)
                        Case "ZLN"
                            RotationZ += Math.PI / 2
                    End Select
                    Select Case sCatObj.NextTyp(dicParts)
                        Case "ZRM", "ZLM"
                            portX = "RodEnd"
                            rotX += Math.PI
                        Case Else
                            ort.Z = ort.Z + Einbaumass
                            pos1.Z = pos1.Z + Einbaumass
                    End Select
                Case "ZGW"
                    support = "Structure"
                    ' After a ZOM there is no lift; every other predecessor lifts the part by
                    ' Einbaumass.
                    Select Case sCatObj.PreviousTyp(dicParts)
                        Case "ZOM"
                        Case Else
                            ort.Z = ort.Z + Einbaumass
                            pos1.Z = pos1.Z + Einbaumass
                    End Select
                Case "ZLB"
                    support = "Route"
                Case "ZLN"
                    ' The hole-based X turn and extra quarter Z turn apply only when bKeepPosition
                    ' is true. A ZGM before it adds a half turn about X.
                    If bKeepPosition Then
                        rotX = Math.PI / 2
                        portX = "Hole1"
                        RotationZ += Math.PI / 2
                    End If
                    support = "Hole1"
                    Select Case sCatObj.PreviousTyp(dicParts)
                        Case "ZGM"
                            rotX += Math.PI
                    End Select
                Case "ZVN", "ZVV", "ZVS"
                    If bKeepPosition Then
                        portX = "Hole1"
                        rotX = Math.PI / 2
                    End If
                    support = "Hole1"
                Case "ZLV"
                    support = "Route"
                    If bKeepPosition Then
                        portX = "Route"
                    End If
                Case "ZOM"
                    If bKeepPosition Then
                        ' Swapping pos1 and ort anchors the RodEnd at the object's Height instead
                        ' of Einbaumass below it. After a ZGW, both points drop by Einbaumass
                        ' again and the part is flipped about X.
                        Dim tmpPos As Valnovex.SP3D.Common.Middle.Position = pos1
                        pos1 = ort
                        ort = tmpPos
                        support = "RodEnd"
                        portX = "RodEnd"
                        Select Case sCatObj.PreviousTyp(dicParts)
                            Case "ZGW"
                                rotX += Math.PI
                                ort.Z = ort.Z - Einbaumass
                                pos1.Z = pos1.Z - Einbaumass
                        End Select
                    End If
                Case "ZHM", "ZSM"
                    support = "RodEnd1"
                Case "ZLK"
                    support = "Hole1"
                    If bKeepPosition Then
                        portY = "Hole1"
                        rotX = Math.PI / 2
                        portX = "Hole1"
                        support = "Hole1"
                        RotationZ += Math.PI
                    End If
                Case "ZLM"
                    support = "RodEnd1"
                Case "ZRM"
                    support = "RodEnd1"
                    bOccLength = True
                    Occlength = Einbaumass
                Case "ZPK"
                    support = "Port1"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                    Select Case sCatObj.PreviousTyp(dicParts)
                        Case "ZRM", "ZLM"
                            rotX += Math.PI
                    End Select
                Case "ZRN"
                    support = "RodEnd1"
                Case "ZTN"
                    support = "Route"
                    ' An extra 10.5 mm is added to the lift; for example, Einbaumass 0.2 gives a
                    ' lift of 0.2105.
                    Dim ZTlength As Double = 10.5
                    ort.Z = ort.Z + Einbaumass + 0.001 * ZTlength
                    pos1.Z = pos1.Z + Einbaumass + 0.001 * ZTlength
                    RotationZ += Math.PI / 2
                Case "ZZF"
                    ' Tests the character at index 11 of the catalog name. When that character is
                    ' "0" and bKeepPosition is true, the upper point is shifted back by half the
                    ' part's Length1 and Width1. The occurrence length is Einbaumass in either
                    ' case.
                    If oInfo.mPartName.Substring(11, 1) = "0" Then
                        support = "Port1"
                        If bKeepPosition Then
                            Dim a, b As Double
                            a = CType(oInfo.mPart.GetPropertyValue("IJUAhsLength1", "Length1"), PropertyValueDouble).PropValue.Value
                            b = CType(oInfo.mPart.GetPropertyValue("IJUAhsWidth1", "Width1"), PropertyValueDouble).PropValue.Value
                            ort.X = ort.X - 0.5 * a
                            ort.Y = ort.Y - 0.5 * b

                        End If
                    End If
                    bOccLength = True
                    Occlength = Einbaumass
                Case "HGN", "HGV", "VGR"
                    support = "Route"
                Case "VKK", "VKR"
                    support = "Route"
                    ' The part gets a quarter turn about X and a negative quarter turn about Y,
                    ' both pivoting on Route.
                    rotX = Math.PI / 2
                    portX = "Route"
                    portY = "Route"
                    rotY = -Math.PI / 2
                Case "VBK"
                    support = "Route"
                    ' The part is lifted by Einbaumass minus half of Width1; for example, Width1
                    ' 0.1 and Einbaumass 0.25 give a lift of 0.2.
                    Dim w1 As Double = CType(oPart.GetPropertyValue("IJUAhsWidth1", "Width1"), PropertyValueDouble).PropValue.Value
                    ort.Z = ort.Z - w1 * 0.5 + Einbaumass
                    pos1.Z = pos1.Z - w1 * 0.5 + Einbaumass
                Case "ZKB", "ZKN"
                    support = "Structure"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                Case "KHS"
                    support = "RodEnd"
                Case "LSL", "LKL", "LXL", "FSN", "FSD"
                    support = "Route"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                    ' The part is flipped half a turn about Route when the support has no
                    ' supporting object or the previous part is a ZTN.
                    If (i = 0) Or (sCatObj.PreviousTyp(dicParts) = "ZTN") Then
                        portY = "Route"
                        rotY += Math.PI
                    End If
                Case "LSF", "LKF", "LXF"
                    support = "Route"
                    ort.Z = ort.Z + Einbaumass
                    pos1.Z = pos1.Z + Einbaumass
                    ' Same as the rule above, but without the ZTN predecessor case.
                    If i = 0 Then
                        portY = "Route"
                        rotY += Math.PI
                    End If
                Case Else
                    Debug.Print("No info for " & oInfo.mHeader)
            End Select
            Debug.Print("Previous Part: " & sCatObj.PreviousTyp(dicParts))
            Debug.Print("Next Part: " & sCatObj.NextTyp(dicParts))
            If bCheckPort2 Then
                oBCO3 = mSupport.AddSupportComponent(oPart, pos1, ort)
                node = mNode.Nodes.Add(PartNameDebug + gFrmLog.Output("Part added: " & sPartName & " at " & PosToString(pos1) & " -  " & PosToString(ort), FrmLog.ErrorStates.ES_Informational, ""))
            Else
                ' The component is added at pos1 only; the exact placement comes from the
                ' transforms that follow.
                oBCO3 = mSupport.AddSupportComponent(oPart, pos1)
                node = mNode.Nodes.Add(PartNameDebug + gFrmLog.Output("Part added: " & sPartName & " at " & PosToString(pos1), FrmLog.ErrorStates.ES_Informational, ""))
            End If
            iCreated += 1
            ' Stamps the component so that RemoveOldParts can recognise it on a later run.
            Add3dParty(oBCO3)
            node.Tag = oBCO3
            ' Each of these three values is written only when the component supports the matching
            ' interface.
            If oBCO3.SupportsInterface("IJOAHgrOccLength") Then
                oBCO3.SetPropertyValue(Occlength, "IJOAHgrOccLength", "Length")
            End If

            If oBCO3.SupportsInterface("IJUAhsInstalledRodTakeOut") Then
                oBCO3.SetPropertyValue(Einbaumass, "IJUAhsInstalledRodTakeOut", "InstalledRodTakeOut")
            End If

            If oBCO3.SupportsInterface("IJUAhsInstalledRodAddIn") Then
                oBCO3.SetPropertyValue(Einbaumass, "IJUAhsInstalledRodAddIn", "InstalledRodAddIn")
            End If

            Dim AsdxDown As String
            Dim sName, sValue As String
            Dim pos As Integer

            ' Load data applies only to types whose header starts with FH, FSS or FSP. Each line
            ' is "KEY value", with the value read in the invariant culture.
            If oInfo.mHeader.StartsWith("FH") Or oInfo.mHeader.StartsWith("FSS") Or oInfo.mHeader.StartsWith("FSP") Then
                AsdxDown = ""
                For Each sValue In oFinActionAddData.AddDataList
                    pos = sValue.IndexOf(" ")
                    If pos < 0 Then
                        sName = sValue
                    Else
                        sName = sValue.Substring(0, pos).Trim
                        sValue = sValue.Substring(pos + 1).Trim
                        Select Case sName
                            Case "FH_TYP"
                                If mSupport.SupportsInterface("IJUAHgrDesignSupp") Then
                                    mSupport.SetPropertyValue(sValue, "IJUAHgrDesignSupp", "FH_TYP")
                                End If
                            Case "HOT"
                                If oBCO3.SupportsInterface("IJUAhsOperatingLoad") Then
                                    ' HOT is multiplied by 1000 and stored as text; for example,
                                    ' HOT 1.5 gives 1500.
                                    oBCO3.SetPropertyValue(CStr(Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat) * 1000), "IJUAhsOperatingLoad", "OperatingLoad")
                                End If
                            Case "TRAVEL"
                                If oBCO3.SupportsInterface("IJUAhsMovement") Then
                                    oBCO3.SetPropertyValue(Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat), "IJUAhsMovement", "Movement")
                                End If
                                If oBCO3.SupportsInterface("IJUAhsMovementDir") Then
                                    ' A negative TRAVEL sets direction 2; zero or positive sets
                                    ' direction 1.
                                    If Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat) < 0 Then
                                        AsdxDown = "Down"
                                        oBCO3.SetPropertyValue(2, "IJUAhsMovementDir", "MovementDirection")
                                    Else
                                        AsdxDown = "Up"
                                        oBCO3.SetPropertyValue(1, "IJUAhsMovementDir", "MovementDirection")
                                    End If
                                End If
                            Case "DEVIATION"
                                ' DEVIATION is applied only above 25 and is stored divided by 100;
                                ' for example, 30 becomes 0.3.
                                If Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat) > 25 Then
                                    If oBCO3.SupportsInterface("IJUAhsMaxVariability") Then
                                        oBCO3.SetPropertyValue(CStr(Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat) / 100), "IJUAhsMaxVariability", "MaxVariability")
                                    End If
                                End If
                            Case "BLOCKPOS"
                                If oBCO3.SupportsInterface("IJUAhsColumnHeight") And (oInfo.mHeader.StartsWith("FSS") Or oInfo.mHeader.StartsWith("FSP")) Then
                                    ' BLOCKPOS, in millimetres, is added to Einbaumass; for
                                    ' example, 120 with Einbaumass 0.25 gives 0.37.
                                    oBCO3.SetPropertyValue(Einbaumass + Double.Parse(sValue, System.Globalization.CultureInfo.InvariantCulture.NumberFormat) / 1000, "IJUAhsColumnHeight", "ColumnHeight")
                                End If
                        End Select
                    End If
                Next
            End If
            Dim port2 As Valnovex.SP3D.Common.Middle.Position = Nothing

            Select Case oInfo.mHeader
                Case "KHS"
                    ' The anchor takes the RodEnd port's X and Y with a Z set Einbaumass below the
                    ' Structure port. The translation below therefore puts the Structure port
                    ' Einbaumass above pos1.
                    Dim origin As Valnovex.SP3D.Common.Middle.Position = getOriginOfPart(oBCO3, "Structure")
                    port2 = getOriginOfPart(oBCO3, "RodEnd")
                    ' Moved by Einbaumass
                    Dim Delta3 As Double = origin.Z - port2.Z
                    port2.Z = port2.Z + Delta3 - Einbaumass
            End Select

            ' Other types anchor on the port named by support. If that port is missing, the
            ' placement counts as an error and the remaining steps are skipped, so the component
            ' stays where it was added.
            If port2 Is Nothing Then
                port2 = getOriginOfPart(oBCO3, support)
                If port2 Is Nothing Then
                    gFrmLog.Output("Port '" + portX + "' not found.", FrmLog.ErrorStates.ES_Error, "")
                    bError = True
                    Exit Try
                End If
            End If
            ' Translates the part so the anchor lands on pos1; gaps under 0.1 mm are ignored.
            If pos1.DistanceToPoint(port2) > 0.0001 Then
                Dim myMatrix As New Valnovex.SP3D.Common.Middle.Matrix4X4
                myMatrix.Translate(pos1.Subtract(port2))
                oBCO3.Transform(myMatrix)
                port2 = New Valnovex.SP3D.Common.Middle.Position(pos1.X, pos1.Y, pos1.Z)
            End If
            ' Each rotation pivots about the current origin of its port. The part is moved so that
            ' port is at the global origin, rotated about the global axis, and moved back. X, Y
            ' and Z rotations run in that order. A missing pivot port counts as an error, but the
            ' other rotations still run.
            If Math.Abs(rotX) > gParameters.EPSILON Then
                Dim orig As Valnovex.SP3D.Common.Middle.Position = getOriginOfPart(oBCO3, portX)
                If (Not orig Is Nothing) Then
                    Dim myMatrix As New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(-orig.X, -orig.Y, -orig.Z))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Rotate(rotX, New Valnovex.SP3D.Common.Middle.Vector(1, 0, 0))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(orig.X, orig.Y, orig.Z))
                    oBCO3.Transform(myMatrix)
                Else
                    bError = True
                End If
            End If
            If Math.Abs(rotY) > gParameters.EPSILON Then
                Dim orig As Valnovex.SP3D.Common.Middle.Position = getOriginOfPart(oBCO3, portY)
                If (Not orig Is Nothing) Then
                    Dim myMatrix As New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(-orig.X, -orig.Y, -orig.Z))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Rotate(rotY, New Valnovex.SP3D.Common.Middle.Vector(0, 1, 0))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(orig.X, orig.Y, orig.Z))
                    oBCO3.Transform(myMatrix)
                Else
                    bError = True
                End If
            End If
            If Math.Abs(RotationZ) > gParameters.EPSILON Then
                ' The Z rotation pivots about the anchor port. After the translation that port
                ' sits at pos1, unless an X or Y rotation has moved it.
                Dim orig As Valnovex.SP3D.Common.Middle.Position = getOriginOfPart(oBCO3, support)
                If (Not orig Is Nothing) Then
                    Dim myMatrix As New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(-orig.X, -orig.Y, -orig.Z))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Rotate(RotationZ, New Valnovex.SP3D.Common.Middle.Vector(0, 0, 1))
                    oBCO3.Transform(myMatrix)
                    myMatrix = New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(New Valnovex.SP3D.Common.Middle.Vector(orig.X, orig.Y, orig.Z))
                    oBCO3.Transform(myMatrix)
                Else
                    bError = True
                End If
            End If
            Select Case oInfo.mHeader
                ' After rotation, the part is moved so the Route port matches pos1 in X and Y
                ' while Hole1 ends Einbaumass above pos1.
                Case "VKK"
                    Dim origin As Valnovex.SP3D.Common.Middle.Position = getOriginOfPart(oBCO3, "Hole1")
                    port2 = getOriginOfPart(oBCO3, "Route")
                    port2.Z = origin.Z - Einbaumass
                    Dim myMatrix As New Valnovex.SP3D.Common.Middle.Matrix4X4
                    myMatrix.Translate(pos1.Subtract(port2))
                    oBCO3.Transform(myMatrix)
            End Select


        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
            bError = True
        Finally
            ' The error flag decides which single counter this call raises.
            If bError Then
                iErr += 1

            Else
                iOk += 1
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Marks a component as controlled by this program and records the product name and a four-part
    ''' version. RemoveOldParts deletes only children that carry the flag and this product name.
    ''' </summary>
    Private Sub Add3dParty(oSupportComponent As Valnovex.SP3D.Common.Middle.BusinessObject)
        Try
            oSupportComponent.SetPropertyValue(True, "IJHgr3rdParty", "ControlledBy3rdParty")
            oSupportComponent.SetPropertyValue(My.Application.Info.ProductName, "IJHgr3rdParty", "PluginAssyInfo")
            oSupportComponent.SetPropertyValue(My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & CType(My.Application.Info.Version.MinorRevision, Integer), "IJHgr3rdParty", "ProgVersion")
        Catch ex As Exception
            ModWitz.gFrmLog.ExceptionHandler(ex, "")
        End Try
    End Sub
    ''' <summary>
    ''' Applied to force and movement values before they are stored. Input whose length is not
    ''' exactly six characters is returned unchanged.
    ''' </summary>
    Private Function Check6ValueString(ValueString As String) As String
        Dim splitString() As String = ValueString.Trim().Split(" ")
        If ValueString.Length <> 6 Then
            Return ValueString
        End If

        Dim tmp As String = ""

        For i As Integer = 0 To 3
            If Convert.ToDouble(splitString(i).Replace(".", ",")) < Convert.ToDouble(splitString(i + 3).Replace(".", ",")) Then
                splitString(i + 3) = tmp
                splitString(i + 3) = ValueString.Chars(i)
                splitString(i) = tmp
            End If
        Next
        ' Rejoins the first six parts with single spaces.
        ValueString = splitString(0) & " " & splitString(1) & " " & splitString(2) & " " & splitString(3) & " " & splitString(4) & " " & splitString(5)

        Return ValueString
    End Function

    ''' <summary>
    ''' Returns the origin of the first primary connectable port whose IJHgrPort Name equals
    ''' sPortName. If there is none, it returns Nothing and logs a warning. A port without that
    ''' interface counts as having an empty name. Callers treat Nothing as a placement error.
    ''' </summary>
    Private Function getOriginOfPart(oSupportComponent As Valnovex.SP3D.Support.Middle.SupportComponent, sPortName As String) As Valnovex.SP3D.Common.Middle.Position
        Dim RData As Valnovex.SP3D.Common.Middle.Position
        Try
            Dim oOri As Valnovex.SP3D.Common.Middle.Position = Nothing
            Dim oPorts As System.Collections.ObjectModel.ReadOnlyCollection(Of Valnovex.SP3D.Common.Middle.IPort) = oSupportComponent.GetConnectablePorts(Valnovex.SP3D.Common.Middle.PortType.Primary)
            For Each oPort As Valnovex.SP3D.Common.Middle.IPort In oPorts
                Dim oBo As Valnovex.SP3D.Common.Middle.BusinessObject = CType(oPort, BusinessObject)
                ' Only support ports carry an Origin, so other port types are skipped.
                If Not TypeOf (oPort) Is Valnovex.SP3D.Support.Middle.Port Then Continue For
                Dim oUsPort As Valnovex.SP3D.Support.Middle.Port = CType(oPort, Valnovex.SP3D.Support.Middle.Port)
                Dim sPort As String = ""
                If oBo.SupportsInterface("IJHgrPort") Then
                    sPort = CType(oBo.GetPropertyValue("IJHgrPort", "Name"), Valnovex.SP3D.Common.Middle.PropertyValueString).PropValue
                End If
                If sPort = sPortName Then
                    oOri = oUsPort.Origin
                    Exit For
                End If
            Next
            If oOri Is Nothing Then
                gFrmLog.Output("Cannot find port " + sPortName + " on Part", FrmLog.ErrorStates.ES_Warning, "")
            End If
            RData = oOri

        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
            RData = Nothing
        End Try
        Return RData
    End Function

    ''' <summary>
    ''' Turns a part designation from the file into a catalog part name. The first three characters
    ''' choose a rule that trims trailing fields and changes separators. Then every "-" becomes "_"
    ''' except for HZ, FSN and FSD types, and all but FSN and FSD get the WZN_ prefix. Header
    ''' returns the three-letter type, sParts a second name for two-piece types, and sMsg a message
    ''' for unsupported types.
    ''' </summary>
    Private Function createPartName(sIn As String, ByRef Header As String, ByRef sMsg As String, ByRef sParts As String, sCatData As String) As String
        Header = sIn.Substring(0, 3)
        Select Case Header
            ' For example, ZLK 20-5 drops its last dash field to give ZLK 20, becomes ZLK-20, and
            ' ends as WZN_ZLK_20.
            Case "ZLK", "ZLN", "ZGM", "ZHM", "ZLM", "ZMM", "ZOM", "ZSM", "ZGW", "ZPK"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
            Case "HZN", "HZV", "HZS"
                ' Drops the last dot field and, except for HZN, a final 37 field. The dashes
                ' remain because HZ types skip the final dash replacement.
                Dim pos As Integer = sIn.LastIndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
                Dim value As String = sIn.Substring(sIn.LastIndexOf("-") + 1)
                If Header <> "HZN" And value = "37" Then
                    sIn = sIn.Substring(0, sIn.LastIndexOf("-"))
                End If
            Case "MBW"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
            Case "MBS"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
            Case "KHS", "KVS", "KSR", "KSP"
                Dim pos As Integer = sIn.IndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
            Case "KHD", "ZRM", "KVD"
                ' For example, KHD 05.3 becomes KHD 05, then KHD-05, then loses the zero at index
                ' 4 to give KHD-5, and ends as WZN_KHD_5.
                Dim pos As Integer = sIn.IndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-")
                If sIn.Substring(4, 1) = "0" Then
                    sIn = sIn.Substring(0, 4) + sIn.Substring(5)
                End If
            Case "ZLB", "ZVN", "ZVV", "ZVS"
                Dim pos As Integer = sIn.LastIndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(".", "_")
                sIn = sIn.Replace(" ", "_")
            Case "ZLV"
                ' Needs at least one dot. Only the first two dot fields are kept, joined by an
                ' underscore.
                Dim s() As String = sIn.Split(".")
                s(0) = s(0).Replace(" ", "_")
                sIn = s(0) & "_" & s(1)
            Case "HBN", "HBS", "HBV"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(".", "-")
                sIn = sIn.Replace(" ", "_")
            Case "HDN", "HDS", "HDV"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(".", "_")
                sIn = sIn.Replace(" ", "_")
            Case "MSL"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If

                pos = sIn.LastIndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(".", "_")
                sIn = sIn.Replace(" ", "_")
            Case "MSN"
                sIn = sIn.Replace("-", ".")
                Dim s() As String = sIn.Split(".")
                s(0) = s(0).Replace(" ", "_")
                While s(3).Length < 3
                    s(3) = "0" & s(3)
                End While
                sIn = s(0) & "-" & s(1) & "-" & s(2) & "-" & s(3)
            Case "LKF"
                ' One leading zero is stripped from the second and third fields, and they are
                ' swapped. For example, LKF 3-07.08 gives LKF3_8-7 and then WZN_LKF3_8_7.
                sIn = sIn.Replace("-", ".")
                Dim s() As String = sIn.Split(".")
                s(0) = s(0).Replace(" ", "")
                If s(1).StartsWith("0") Then
                    s(1) = s(1).Substring(1)
                End If
                If s(2).StartsWith("0") Then
                    s(2) = s(2).Substring(1)
                End If
                sIn = s(0) & "_" & s(2) & "-" & s(1)
            Case "FSN", "FSD"
                Dim sS() As String = sIn.Split(".")
                sIn = sS(0) + "." + sS(1) + "." + sS(2)
            Case "ZTN"
                sIn = sIn.Replace("-", ".")
                Dim s() As String = sIn.Split(".")
                s(0) = s(0).Replace(" ", "_")
                sIn = s(0) & "_" & s(1) & "-" & s(2) & "." & s(3)
            Case "FSG"
                ' For example, FSG 05.1 gives the main name WZN_FSG_A_5 and the second name
                ' WZN_FSG_B_5.
                Dim sS() As String = sIn.Split(".")
                Dim sS2() As String = sS(0).Split(" ")
                If sS2(1).StartsWith("0") Then
                    sS2(1) = sS2(1).Substring(1)
                End If
                sIn = sS2(0) & "_A-" & sS2(1)
                sParts = sS2(0) & "_B-" & sS2(1)
            Case "SBV"
                Dim sS() As String = sIn.Split(".")
                ' Keeps the first and third dot fields; the space becomes _A-.
                sS(0) = sS(0).Replace(" ", "_A-")
                sIn = sS(0) & "-" & sS(2)
            Case "SSB"
                ' The main name gets _A- and the second name gets _B-, both followed by the first
                ' dot field after the space.
                Dim sS() As String = sIn.Split(".")
                Dim sS2() As String = sS(0).Split(" ")
                sIn = sS2(0) & "_A-" & sS2(1) & "-" & sS(1)
                sParts = sS2(0) & "_B-" & sS2(1) & "-" & sS(1)
            Case "SSG"
                ' The subtype comes from the matching DATA line with spaces removed. SUBTYP1,
                ' SUBTYP2 and SUBTYP3 map to F1, F2k and F2l, and a missing subtype is logged and
                ' falls back to F1. PlaceComponent later picks its shape formula from these tags.
                Dim sCatData1 As String = sCatData.Replace(" ", "")
                Dim suBtyp As String
                If sCatData1.Contains("SUBTYP1") Then
                    suBtyp = "F1"
                ElseIf sCatData1.Contains("SUBTYP2") Then
                    suBtyp = "F2k"
                ElseIf sCatData1.Contains("SUBTYP3") Then
                    suBtyp = "F2l"
                Else
                    gFrmLog.Output("CAT-DATA-LIST does not contain SUBTYPE for SSG", FrmLog.ErrorStates.ES_Error, "")
                    suBtyp = "F1"
                End If

                Dim ffds() As String = sIn.Split(".")
                Dim s2() As String = ffds(0).Split(" ")
                ffds(0) = ffds(0).Replace(" ", "_A-")
                sIn = s2(0) & "_A-" & s2(1) & "_" & suBtyp
                sParts = s2(0) & "_B-" & s2(1) & "_" & suBtyp
            Case "FDT"
                Dim sS() As String = sIn.Split(".")
                sS(0) = sS(0).Replace(" ", "-")
                sIn = sS(0) + "-" + sS(1) + "_" + sS(2)
            Case "FHD", "FHG", "FHS", "FSP", "FSS"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(".", "-")
                sIn = sIn.Replace(" ", "-")
                ' After conversion, more than two dashes means one trailing field too many, and
                ' that field is dropped.
                If CountCharacter(sIn, "-"c) > 2 Then
                    pos = sIn.LastIndexOf("-")
                    If pos > 0 Then
                        sIn = sIn.Substring(0, pos)
                    End If
                End If
            Case "ZZF"
                sIn = sIn.Replace("-", ".")
                Dim s() As String = sIn.Split(".")
                ' When the third field is 0, up to two leading zeros are stripped from the second
                ' field and the name gets a _0_ segment. Otherwise the third field replaces the
                ' second.
                If s(2) = "0" Then
                    If s(1).StartsWith("0") Then
                        s(1) = s(1).Substring(1)
                    End If
                    If s(1).StartsWith("0") Then
                        s(1) = s(1).Substring(1)
                    End If
                    sIn = s(0) & "_0_" & s(1)
                    sIn = sIn.Replace(" ", "_")
                Else
                    sIn = s(0) & "_" & s(2)
                    sIn = sIn.Replace(" ", "_")
                End If
            Case "HGN"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-").Replace(".", "_")
            Case "VGR", "VSR", "VPR", "VKK", "VKR"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-").Replace(".", "_")
                ' The second underscore field is padded to four digits; for example, VGR 12.5-1
                ' gives VGR-12_0005 and then WZN_VGR_12_0005.
                Dim s() As String = sIn.Split("_")
                While s(1).Length < 4
                    s(1) = "0" & s(1)
                End While
                sIn = String.Join("_", s)
            Case "VBK"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "-").Replace(".", "_")
                Dim s() As String = sIn.Split("_")
                ' Same as the rule above, but padded to three digits.
                While s(1).Length < 3
                    s(1) = "0" & s(1)
                End While
                sIn = String.Join("_", s)
            Case "ZKB"
                sIn = sIn.Replace(" ", "_").Replace(".", "_").Replace("-", "_")
            Case "LKL"
                Dim pos As Integer = sIn.LastIndexOf("-")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "").Replace(".", "_")
                ' Swaps the second and third fields and shortens the new third field to three
                ' characters when it has four.
                Dim s() As String = sIn.Split("_")

                Dim t As String = s(1)
                s(1) = s(2)
                s(2) = t
                If s(2).Length = 4 Then
                    s(2) = s(2).Substring(1)
                End If
                sIn = String.Join("_", s)
            Case "LSL", "LXL", "LSF", "LXF"
                Dim pos As Integer = sIn.LastIndexOf(".")
                If pos > 0 Then
                    sIn = sIn.Substring(0, pos)
                End If
                sIn = sIn.Replace(" ", "").Replace("-", ".")
                ' Spaces are removed and dashes become dots, then the fields are joined with
                ' underscores; a four-character second field loses its first character.
                Dim s() As String = sIn.Split(".")
                If s(1).Length = 4 Then
                    s(1) = s(1).Substring(1)
                End If
                sIn = String.Join("_", s)
            Case "ZKN"
                ' Only names starting with "ZKN 1" are rewritten, to their first eight characters
                ' plus _2. Other ZKN names pass through unchanged.
                If sIn.StartsWith("ZKN 1") Then
                    sIn = sIn.Substring(0, 8)
                    sIn = sIn.Replace(" ", "_").Replace(".", "_") + "_2"
                End If
            Case "LGA", "LGV"
                ' Needs at least one dot; without one, Substring throws and CreateParts aborts
                ' through its catch.
                sIn = sIn.Substring(0, sIn.LastIndexOf("."))
                sIn = sIn.Replace(" ", "_").Replace(".", "_")
            Case "DIN", "ZZK", "IPE", "Ble", "GEW"
                ' Known types without a catalog counterpart, and all unlisted types, set sMsg. The
                ' caller then records an error instead of looking up a part.
                sMsg = gFrmLog.Output("part does not exist in S3D.", FrmLog.ErrorStates.ES_Error, "")
            Case Else
                sMsg = gFrmLog.Output("part not implemented.", FrmLog.ErrorStates.ES_Error, "")
        End Select

        ' HZ, FSN and FSD names keep their dashes; all other names and second-part names get
        ' underscores.
        If Header.StartsWith("HZ") Or Header.StartsWith("FSN") Or Header.StartsWith("FSD") Then
        Else
            sParts = sParts.Replace("-", "_")
            sIn = sIn.Replace("-", "_")
        End If
        If sParts.Length > 0 Then
            sParts = "WZN_" & sParts
        End If

        ' FSN and FSD names are returned without the prefix.
        If Header.StartsWith("FSN") Or Header.StartsWith("FSD") Then
            Return sIn
        Else
            Return "WZN_" & sIn
        End If

    End Function
    ''' <summary>
    ''' Counts every occurrence of ch; for example, "A-B-C" with "-" gives 2.
    ''' </summary>
    Public Function CountCharacter(value As String, ch As Char) As Integer
        Return value.Count(Function(c As Char) c = ch)
    End Function
    ''' <summary>
    ''' Deletes the support's child components only when every child carries ControlledBy3rdParty
    ''' and this product's name. The first child that fails either test makes the method return
    ''' before anything is deleted. Children are collected first and deleted in a second loop, so
    ''' the deletions happen after the relation has been fully enumerated.
    ''' </summary>
    Private Sub RemoveOldParts(oSupport As Valnovex.SP3D.Common.Middle.BusinessObject)
        Try
            Dim oRelationCollection As Valnovex.SP3D.Common.Middle.RelationCollection = oSupport.GetRelationship("AssemblyHierarchy", "IsChildOf")
            Dim col As Collection = New Microsoft.VisualBasic.Collection
            For Each oBusinessObject As Valnovex.SP3D.Common.Middle.BusinessObject In oRelationCollection.TargetObjects
                ' Both stamp values are read from each child and compared against what Add3dParty
                ' writes.
                Dim sVal As Valnovex.SP3D.Common.Middle.PropertyValueString = oBusinessObject.GetPropertyValue("IJHgr3rdParty", "PluginAssyInfo")
                Dim b3rd As Valnovex.SP3D.Common.Middle.PropertyValueBoolean = oBusinessObject.GetPropertyValue("IJHgr3rdParty", "ControlledBy3rdParty")
                If Not b3rd.PropValue Then
                    Exit Sub
                End If

                If sVal.PropValue <> My.Application.Info.ProductName Then
                    'Not controlled by the plugin
                    Exit Sub
                End If

                col.Add(oBusinessObject)
            Next
            For Each oBo As Valnovex.SP3D.Common.Middle.BusinessObject In col
                oBo.Delete()
            Next
        Catch ex As Exception
            gFrmLog.ExceptionHandler(ex, "")
        End Try
    End Sub
End Class
