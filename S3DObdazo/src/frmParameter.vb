Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Common.Middle.Services
Imports Valnovex.SP3D.Common.Client.Services

''' <summary>
''' The parameters of the Obdazo command. A property or field of an object is registered under a
''' key: its value is restored from the configuration file at registration and written back when
''' it changes. The form lists the parameters with value, default and description; a double click
''' or Edit edits one in frmParamsEdit2.
''' </summary>
Public Class frmParameter

    ''' <summary>
    ''' One registered property or field, with what frmParamsEdit2 needs to edit it.
    ''' </summary>
    Public Class lParameter
        Public Name As String
        Public sDescription As String
        Public oObject As Object
        Public sCodelist As String
        Public oUnit As Sp3dUnit
        Public oLVItem As ListViewItem
        Public Default_Value As Object
        Public bReadOnly As Boolean
        Public bPersist As Boolean
        Friend oMember As MemberInfo

        Public ReadOnly Property Type As Type
            Get
                If TypeOf oMember Is PropertyInfo Then Return CType(oMember, PropertyInfo).PropertyType
                Return CType(oMember, FieldInfo).FieldType
            End Get
        End Property

        ''' <summary>
        ''' The type without Nullable around it.
        ''' </summary>
        Public ReadOnly Property ExactType As Type
            Get
                Return If(Nullable.GetUnderlyingType(Type), Type)
            End Get
        End Property

        Public Property Value As Object
            Get
                If TypeOf oMember Is PropertyInfo Then Return CType(oMember, PropertyInfo).GetValue(oObject, Nothing)
                Return CType(oMember, FieldInfo).GetValue(oObject)
            End Get
            Set(value As Object)
                If TypeOf oMember Is PropertyInfo Then
                    CType(oMember, PropertyInfo).SetValue(oObject, value, Nothing)
                Else
                    CType(oMember, FieldInfo).SetValue(oObject, value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' The text of a value as the list, the editor and the configuration file show it.
        ''' </summary>
        Public Function FormatValue(ByVal oValue As Object) As String
            If oValue Is Nothing Then Return ""
            If TypeOf oValue Is BusinessObject Then Return ObidString(oValue)
            If TypeOf oValue Is Color Then Return CType(oValue, Color).Name
            If TypeOf oValue Is [Enum] Then Return oValue.ToString.Replace(", ", "+")
            If TypeOf oValue Is Double AndAlso oUnit IsNot Nothing Then Return oUnit.Format(oValue)
            Return Convert.ToString(oValue, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' True when sText is a valid value and the parameter's object takes it (it is applied
        ''' then); sNewVal then holds it as FormatValue writes it, and dNewVal the number of a
        ''' numeric value. Otherwise sNewVal says what is wrong, e.g. a number out of a control's range.
        ''' </summary>
        Public Function TestValue(ByVal sText As String, ByRef sNewVal As String, ByRef dNewVal As Double) As Boolean
            Try
                Dim oValue As Object = Parse(sText)
                If sCodelist.StartsWith("DIRECTORY") AndAlso sText.Length > 0 AndAlso Not Directory.Exists(sText) Then
                    sNewVal = "Directory not found: " & sText
                    Return False
                End If
                If sCodelist.StartsWith("FILER|") AndAlso sText.Length > 0 AndAlso Not File.Exists(sText) Then
                    sNewVal = "File not found: " & sText
                    Return False
                End If
                Value = oValue
                If IsNumeric(oValue) Then dNewVal = CDbl(oValue)
                sNewVal = FormatValue(oValue)
                Return True
            Catch ex As Exception
                sNewVal = If(TypeOf ex Is TargetInvocationException, ex.InnerException, ex).Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The value of sText in the type of the parameter; a text that is none throws with the
        ''' reason.
        ''' </summary>
        Public Function Parse(ByVal sText As String) As Object
            Dim tExact As Type = ExactType
            sText = sText.Trim
            If tExact Is GetType(String) Then Return sText
            If sText.Length = 0 AndAlso (Not tExact.IsValueType OrElse tExact IsNot Type) Then Return Nothing
            If tExact Is GetType(System.Text.StringBuilder) Then Return New System.Text.StringBuilder(sText)
            If GetType(BusinessObject).IsAssignableFrom(tExact) Then Return ScParameter.GetObjectByGuid(sText, "")
            If tExact Is GetType(Color) Then
                Dim oColor As Color = Color.FromName(sText)
                If oColor.IsKnownColor Then Return oColor
                Dim iArgb As Integer
                If Integer.TryParse(sText, NumberStyles.HexNumber, CultureInfo.InvariantCulture, iArgb) Then Return Color.FromArgb(iArgb)
                Throw New FormatException("'" & sText & "' is no colour.")
            End If
            If tExact.IsEnum Then
                Dim iValue As Long = 0
                For Each sPart As String In sText.Split("+"c)
                    Dim iPart As Long
                    If Long.TryParse(sPart, iPart) Then
                        iValue = iValue Or iPart
                    Else
                        Dim sName As String = [Enum].GetNames(tExact).FirstOrDefault(Function(n) String.Equals(n, sPart.Trim, StringComparison.OrdinalIgnoreCase))
                        If sName Is Nothing Then Throw New FormatException("'" & sPart & "' is not one of " & String.Join(", ", [Enum].GetNames(tExact)) & ".")
                        iValue = iValue Or Convert.ToInt64([Enum].Parse(tExact, sName))
                    End If
                Next
                Return [Enum].ToObject(tExact, iValue)
            End If
            If tExact Is GetType(Double) Then
                If oUnit IsNot Nothing Then Return MiddleServiceProvider.UOMMgr.ParseUnit(oUnit.iSp3dType, sText)
                Dim dValue As Double
                If Double.TryParse(sText, NumberStyles.Float, CultureInfo.InvariantCulture, dValue) Then Return dValue
                Throw New FormatException("'" & sText & "' is not a number.")
            End If
            If tExact Is GetType(Boolean) Then
                Dim bValue As Boolean
                If Boolean.TryParse(sText, bValue) Then Return bValue
                Throw New FormatException("'" & sText & "' is neither True nor False.")
            End If
            If tExact Is GetType(Integer) OrElse tExact Is GetType(Long) Then
                Dim iValue As Long
                If Not Long.TryParse(sText, NumberStyles.Integer, CultureInfo.InvariantCulture, iValue) Then Throw New FormatException("'" & sText & "' is not a whole number.")
                Return Convert.ChangeType(iValue, tExact)
            End If
            Return Convert.ChangeType(sText, tExact, CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>
    ''' The units a distance is shown in: the value is shown in the primary unit with the given
    ''' decimal places.
    ''' </summary>
    Public Class Sp3dUnit
        Public iSp3dType As UnitType = UnitType.Distance
        Public iPrimaryUnit As UnitName = UnitName.DISTANCE_MILLIMETER
        Public iSecondaryUnit As UnitName = UnitName.DISTANCE_MILLIMETER
        Public iTertiaryUnit As UnitName = UnitName.DISTANCE_MILLIMETER
        Public dDecimalPlaces As Short = 2

        Public Function getValidUnits() As String()
            Return [Enum].GetNames(GetType(UnitName))
        End Function

        ''' <summary>
        ''' The unit named by sText, setting bModified when it differs from iCurrent; an unknown
        ''' name keeps iCurrent.
        ''' </summary>
        Public Function CheckUnit(ByVal sText As String, ByVal iCurrent As UnitName, ByRef bModified As Boolean) As UnitName
            Dim iNew As UnitName
            If [Enum].TryParse(sText, True, iNew) AndAlso iNew <> iCurrent Then
                bModified = True
                Return iNew
            End If
            Return iCurrent
        End Function

        Friend Function Format(ByVal dValue As Double) As String
            Dim dFactor As Double = 1
            Dim sUnit As String = "m"
            Select Case iPrimaryUnit
                Case UnitName.DISTANCE_MILLIMETER : dFactor = 0.001 : sUnit = "mm"
                Case UnitName.DISTANCE_INCH : dFactor = 0.0254 : sUnit = "in"
                Case UnitName.DISTANCE_FOOT : dFactor = 0.3048 : sUnit = "ft"
            End Select
            Return Math.Round(dValue / dFactor, Math.Max(CInt(dDecimalPlaces), 0)).ToString(CultureInfo.InvariantCulture) & " " & sUnit
        End Function
    End Class

    ''' <summary>
    ''' Finds model objects for parameters and files that name them by object id.
    ''' </summary>
    Public Class ScParameter
        ''' <summary>
        ''' The model object with this object id, braces optional; when there is none it throws,
        ''' with sMsg saying so.
        ''' </summary>
        Public Shared Function GetObjectByGuid(ByVal sObid As String, ByRef sMsg As String) As BusinessObject
            Dim sId As String = sObid.Trim
            If Not sId.StartsWith("{") Then sId = "{" & sId & "}"
            Try
                Return MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.GetObjectByID(sId)
            Catch ex As Exception
                sMsg = "Object " & sObid & " not found in model."
                Throw New ArgumentException(sMsg, ex)
            End Try
        End Function
    End Class

    Private mConfigFile As String
    Private mStored As New Dictionary(Of String, String)
    Private mParameters As New List(Of lParameter)
    Private WithEvents mEditor As frmParamsEdit2
    ''' <summary>
    ''' Set while a registration restores a value, which needs no writing back.
    ''' </summary>
    Private mRestoring As Boolean

#Region "Settings"
    Public mColor As Color = Color.Yellow
    Public mPattern As HiliterLinePattern = HiliterLinePattern.Solid
    Public mLineWidth As Integer = 2
    Public EPSILON As Double = 0.000001

    Private mStartExportSystem As BusinessObject = Nothing
    Private mStartImportDirectory As String = ""
    Private mLastDirectory As String = ""
    Private mEditorProgram As String = "notepad.exe"
    Private mTestSupports As String = ""
    Private mSystemInterface As String = "IJSystem"
    Private mHelpFile As String = "S3DObdazo.pdf"
    Private mSupportGetStkFileName As Boolean = False
    Private mOriginalPosition As Boolean = False

    Public Property StartExportSystem As BusinessObject
        Get
            Return mStartExportSystem
        End Get
        Set(value As BusinessObject)
            mStartExportSystem = value
            Save()
        End Set
    End Property

    Public Property StartImportDirectory As String
        Get
            Return mStartImportDirectory
        End Get
        Set(value As String)
            mStartImportDirectory = value
            Save()
        End Set
    End Property

    Public Property LastDirectory As String
        Get
            Return mLastDirectory
        End Get
        Set(value As String)
            mLastDirectory = value
            Save()
        End Set
    End Property

    Public Property Editor As String
        Get
            Return mEditorProgram
        End Get
        Set(value As String)
            mEditorProgram = value
            Save()
        End Set
    End Property

    Public Property TestSupports As String
        Get
            Return mTestSupports
        End Get
        Set(value As String)
            mTestSupports = value
            Save()
        End Set
    End Property

    Public Property SystemInterface As String
        Get
            Return mSystemInterface
        End Get
        Set(value As String)
            mSystemInterface = value
            Save()
        End Set
    End Property

    Public Property HelpFile As String
        Get
            Return mHelpFile
        End Get
        Set(value As String)
            mHelpFile = value
            Save()
        End Set
    End Property

    Public Property SupportGetStkFileName As Boolean
        Get
            Return mSupportGetStkFileName
        End Get
        Set(value As Boolean)
            mSupportGetStkFileName = value
            Save()
        End Set
    End Property

    Public Property OriginalPosition As Boolean
        Get
            Return mOriginalPosition
        End Get
        Set(value As Boolean)
            mOriginalPosition = value
            Save()
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Reads the configuration file, by default S3DObdazo\S3DObdazo.config.xml in the user's
    ''' application data, and registers the settings of the command.
    ''' </summary>
    Public Sub New(Optional ByVal sConfigFile As String = Nothing)
        InitializeComponent()
        If sConfigFile Is Nothing Then
            sConfigFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), My.Application.Info.ProductName, My.Application.Info.ProductName & ".config.xml")
        End If
        mConfigFile = sConfigFile
        If File.Exists(mConfigFile) Then
            For Each oElement As XElement In XDocument.Load(mConfigFile).Root.Elements("Parameter")
                mStored(oElement.@key) = oElement.Value
            Next
        End If
        AddProperty("StartExportSystem", Me, "System whose designed supports are listed when the Export tab opens")
        AddProperty("StartImportDirectory", Me, "Directory whose stk files are listed when the Import tab opens", , , "DIRECTORY|Start Import Directory")
        AddProperty("LastDirectory", Me, "Directory last used to add files", , , "DIRECTORY")
        AddProperty("Editor", Me, "Program that shows a file", , , "FILE|Programs (*.exe)|*.exe|All Files|*.*")
        AddParameter("mColor", Me, "Colour of highlighted objects", "HiliteColor")
        AddParameter("mPattern", Me, "Line pattern of highlighted objects", "HilitePattern")
        AddParameter("mLineWidth", Me, "Line width of highlighted objects", "HiliteWidth")
        AddProperty("TestSupports", Me, "Object ids of the supports created on the Test tab, taken by files without SUPPORTOBID")
        AddProperty("SystemInterface", Me, "Interfaces, separated by commas, of the systems listed by Select System")
        AddProperty("HelpFile", Me, "The manual opened by the PDF button of the help", , , "FILE|PDF Files (*.pdf)|*.pdf")
        AddProperty("SupportGetStkFileName", Me, "If true, a support named by an imported file is renamed to the file name")
        AddProperty("OriginalPosition", Me, "If true, imported parts get no extra port rotations")
        AddParameter("EPSILON", Me, "Tolerance for lengths and angles")
    End Sub

    ''' <summary>
    ''' Registers the property sName of oObject. sKey names it in the configuration file (sName
    ''' when empty), oUnit shows a distance in units, sCodelist chooses the editor (see
    ''' frmParamsEdit2), oDefault is the default (the current value when Nothing) and is set when
    ''' the file holds no value. A read-only parameter is listed but not edited; one that is not
    ''' persisted is not kept in the file.
    ''' </summary>
    Public Sub AddProperty(ByVal sName As String, ByVal oObject As Object, ByVal sDescription As String,
                           Optional ByVal sKey As String = "", Optional ByVal oUnit As Sp3dUnit = Nothing,
                           Optional ByVal sCodelist As String = "", Optional ByVal oDefault As Object = Nothing,
                           Optional ByVal bReadOnly As Boolean = False, Optional ByVal bPersist As Boolean = True)
        Register(oObject.GetType.GetProperty(sName), oObject, sDescription, sKey, oUnit, sCodelist, oDefault, bReadOnly, bPersist)
    End Sub

    ''' <summary>
    ''' Registers the field sName of oObject, as AddProperty does for a property.
    ''' </summary>
    Public Sub AddParameter(ByVal sName As String, ByVal oObject As Object, ByVal sDescription As String,
                            Optional ByVal sKey As String = "", Optional ByVal oUnit As Sp3dUnit = Nothing,
                            Optional ByVal sCodelist As String = "", Optional ByVal oDefault As Object = Nothing,
                            Optional ByVal bReadOnly As Boolean = False, Optional ByVal bPersist As Boolean = True)
        Register(oObject.GetType.GetField(sName), oObject, sDescription, sKey, oUnit, sCodelist, oDefault, bReadOnly, bPersist)
    End Sub

    Private Sub Register(ByVal oMember As MemberInfo, ByVal oObject As Object, ByVal sDescription As String, ByVal sKey As String,
                         ByVal oUnit As Sp3dUnit, ByVal sCodelist As String, ByVal oDefault As Object, ByVal bReadOnly As Boolean, ByVal bPersist As Boolean)
        If oMember Is Nothing Then Throw New ArgumentException("No such member to register: " & sKey)
        If String.IsNullOrEmpty(sKey) Then sKey = oMember.Name
        Dim oP As New lParameter With {.Name = sKey, .sDescription = sDescription, .oObject = oObject, .oMember = oMember,
                                        .oUnit = oUnit, .sCodelist = If(sCodelist, ""), .bReadOnly = bReadOnly, .bPersist = bPersist}
        oP.Default_Value = If(oDefault, oP.Value)

        ' A key registered again, by a new instance of its form, replaces the older registration.
        Dim oOld As lParameter = mParameters.FirstOrDefault(Function(p) p.Name = sKey)
        If oOld IsNot Nothing Then
            mParameters.Remove(oOld)
            lstParameters.Items.Remove(oOld.oLVItem)
        End If
        mParameters.Add(oP)

        Dim sStored As String = Nothing
        mRestoring = True
        Try
            If bPersist AndAlso mStored.TryGetValue(sKey, sStored) Then
                oP.Value = oP.Parse(sStored)
            ElseIf oDefault IsNot Nothing Then
                oP.Value = oDefault
            End If
        Catch ex As Exception
            If gFrmLog IsNot Nothing Then gFrmLog.Output("Parameter " & sKey & ": " & ex.Message, FrmLog.ErrorStates.ES_Warning)
        Finally
            mRestoring = False
        End Try

        oP.oLVItem = lstParameters.Items.Add(sKey)
        oP.oLVItem.SubItems.Add(oP.FormatValue(oP.Value))
        oP.oLVItem.SubItems.Add(oP.FormatValue(oP.Default_Value))
        oP.oLVItem.SubItems.Add(sDescription)
        oP.oLVItem.Tag = oP
        If bReadOnly Then oP.oLVItem.ForeColor = Color.Gray

        ' Controls announce a change of property X by an event XChanged; the value is kept then.
        Dim oEvent As EventInfo = oObject.GetType.GetEvent(oMember.Name & "Changed")
        If oEvent IsNot Nothing AndAlso oEvent.EventHandlerType Is GetType(EventHandler) Then
            oEvent.AddEventHandler(oObject, New EventHandler(Sub(sender, e) Save()))
        End If
    End Sub

    ''' <summary>
    ''' Writes the current values of the persisted parameters, and the values read for keys not
    ''' registered in this session, to the configuration file.
    ''' </summary>
    Public Sub Save()
        If mParameters Is Nothing OrElse mRestoring Then Return
        For Each oP As lParameter In mParameters
            If oP.bPersist Then mStored(oP.Name) = oP.FormatValue(oP.Value)
        Next
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(mConfigFile)))
            Dim oDoc As New XDocument(New XElement("Parameters",
                From kv In mStored Order By kv.Key Select New XElement("Parameter", New XAttribute("key", kv.Key), kv.Value)))
            oDoc.Save(mConfigFile)
        Catch ex As Exception
            If gFrmLog IsNot Nothing Then gFrmLog.ExceptionHandler(ex, "Saving parameters")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the list of parameters.
    ''' </summary>
    Public Sub Edit()
        For Each oP As lParameter In mParameters
            oP.oLVItem.SubItems(1).Text = oP.FormatValue(oP.Value)
        Next
        ShowDialog()
    End Sub

    Private Sub EditSelected()
        If lstParameters.SelectedItems.Count = 0 Then Return
        Dim oP As lParameter = lstParameters.SelectedItems(0).Tag
        If oP.bReadOnly Then Return
        If mEditor Is Nothing Then mEditor = New frmParamsEdit2
        Dim sMsg As String = "", sNewValue As String = ""
        Dim iResult As Integer = mEditor.Edit(sMsg, oP, oP.FormatValue(oP.Value), sNewValue, oP.oUnit)
        ' The editor ends by hiding itself; under Mono this list then stays disabled.
        Enabled = True
        Select Case iResult
            Case -1
                MessageBox.Show(sMsg, oP.Name)
            Case 1
                oP.oLVItem.SubItems(1).Text = oP.FormatValue(oP.Value)
                Save()
        End Select
    End Sub

    Private Sub lstParameters_DoubleClick(sender As Object, e As EventArgs) Handles lstParameters.DoubleClick
        EditSelected()
    End Sub

    Private Sub btnEdit_Click(sender As Object, e As EventArgs) Handles btnEdit.Click
        EditSelected()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Hide()
    End Sub

    Private Sub mEditor_Message(ByVal sText As String, ByVal p1 As String) Handles mEditor.Message
        MessageBox.Show(String.Format(sText, p1), My.Application.Info.ProductName)
    End Sub
End Class
