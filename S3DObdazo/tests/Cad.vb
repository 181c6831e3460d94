Imports System.Reflection
Imports Valnovex.SP3D.Common.Client.Services
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.StandIn

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: the stand-in plant, the command as the CAD system starts it, and answers to the
''' modal dialogs the command opens.
''' </summary>
Public Module Cad

    Public ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data")

    ''' <summary>
    ''' Exceptions that reached the message loop, as the host catches and logs them.
    ''' </summary>
    Public ReadOnly Unhandled As New List(Of Exception)

    ''' <summary>
    ''' The configuration and files of each test go below this folder, emptied once per run.
    ''' </summary>
    Private ReadOnly TempRoot As String = Path.Combine(Path.GetTempPath(), "obdazo-tests")

    Sub New()
        If Directory.Exists(TempRoot) Then Directory.Delete(TempRoot, True)
        Directory.CreateDirectory(TempRoot)
        ' The command writes its final log to TEMP, which Windows always names.
        Environment.SetEnvironmentVariable("TEMP", TempRoot)
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.CatchException)
        AddHandler Application.ThreadException, Sub(s, e) Unhandled.Add(e.Exception)
    End Sub

    ''' <summary>
    ''' Loads the sample plant with a fresh client state and a fresh configuration directory.
    ''' </summary>
    Public Function LoadPlant() As String
        ClientServiceProvider.Reset()
        Unhandled.Clear()
        For Each oTimer As Timer In Waiting
            oTimer.Dispose()
        Next
        Waiting.Clear()
        ModelFile.Load(Path.Combine(DataDir, "sample-plant.xml"))
        FinFile.TestIndex = -1
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToList
            oForm.Dispose()
        Next
        Dim sConfig As String = Path.Combine(TempRoot, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(sConfig)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", sConfig)
        Return sConfig
    End Function

    ''' <summary>
    ''' Makes the configured editor a script that copies the file it is shown to sViewed.
    ''' </summary>
    Public Sub UseCopyingEditor(ByVal sConfig As String, ByVal sViewed As String)
        File.WriteAllText(Path.Combine(sConfig, "view.sh"), "#!/bin/sh" & vbLf & "cp ""$1"" """ & sViewed & ".part"" && mv """ & sViewed & ".part"" """ & sViewed & """" & vbLf)
        gParameters.Editor = "sh " & Path.Combine(sConfig, "view.sh")
    End Sub

    ''' <summary>
    ''' The text of a file a program started by the command writes, once it is there.
    ''' </summary>
    Public Function WhenWritten(ByVal sFile As String) As String
        For i As Integer = 1 To 50
            If File.Exists(sFile) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return File.ReadAllText(sFile)
    End Function

    Public Function ModelObject(ByVal sName As String) As BusinessObject
        Return Valnovex.SP3D.Common.Middle.Services.MiddleServiceProvider.SiteMgr.ActiveSite.ActivePlant.PlantModel.AllObjects.First(Function(o) o.Name = sName)
    End Function

    ''' <summary>
    ''' Starts the command with the named objects in the select set and returns its main form.
    ''' </summary>
    Public Function StartCommand(ByRef oCommand As Obdazo, ByVal ParamArray selectNames() As String) As frmWitz
        For Each sName As String In selectNames
            ClientServiceProvider.SelectSet.SelectedObjects.Add(ModelObject(sName))
        Next
        oCommand = New Obdazo
        oCommand.Start()
        Return Application.OpenForms.OfType(Of frmWitz).Single
    End Function

    ''' <summary>
    ''' The whole text of the status label, which shows it cut to the width of the form.
    ''' </summary>
    Public Function StatusText(ByVal oForm As frmWitz) As String
        Dim oLabel As ToolStripStatusLabelEllipse = oForm.StatusStrip1.Items(0)
        Return GetType(ToolStripStatusLabelEllipse).GetField("mText", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oLabel)
    End Function

    ''' <summary>
    ''' Calls a handler or method of obj that the test can't reach otherwise.
    ''' </summary>
    Public Function Run(ByVal obj As Object, ByVal sMethod As String, ByVal ParamArray args() As Object) As Object
        Return obj.GetType.GetMethod(sMethod, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(obj, args)
    End Function

    Private ReadOnly Waiting As New List(Of Timer)

    ''' <summary>
    ''' The next time a modal form whose type name ends with sFormType shows, action runs on it.
    ''' </summary>
    Public Sub WhenShown(ByVal sFormType As String, ByVal action As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 50}
        Waiting.Add(oTimer)
        AddHandler oTimer.Tick, Sub()
                                    Dim oForm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name.EndsWith(sFormType))
                                    If oForm Is Nothing Then Return
                                    oTimer.Stop()
                                    action(oForm)
                                End Sub
        oTimer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box with result and keeps its text.
    ''' </summary>
    Public Sub AnswerMessageBox(ByVal result As DialogResult, Optional ByVal texts As List(Of String) = Nothing)
        WhenShown("MessageBoxForm", Sub(f)
                                        If texts IsNot Nothing Then texts.Add(CStr(f.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f)))
                                        f.DialogResult = result
                                    End Sub)
    End Sub
End Module

Public Module Config
    ''' <summary>
    ''' Writes the configuration file the command reads at its start.
    ''' </summary>
    Public Sub WriteConfig(ByVal sConfigHome As String, ByVal ParamArray keyValues() As String)
        Dim sDir As String = Path.Combine(sConfigHome, "S3DObdazo")
        Directory.CreateDirectory(sDir)
        Dim oDoc As New XDocument(New XElement("Parameters"))
        For i As Integer = 0 To keyValues.Length - 1 Step 2
            oDoc.Root.Add(New XElement("Parameter", New XAttribute("key", keyValues(i)), keyValues(i + 1)))
        Next
        oDoc.Save(Path.Combine(sDir, "S3DObdazo.config.xml"))
    End Sub

    Public Function ReadConfig(ByVal sConfigHome As String, ByVal sKey As String) As String
        Return XDocument.Load(Path.Combine(sConfigHome, "S3DObdazo", "S3DObdazo.config.xml")).Root.Elements("Parameter").
            Where(Function(e) e.@key = sKey).Select(Function(e) e.Value).SingleOrDefault
    End Function
End Module
