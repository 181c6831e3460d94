' A Windows Forms log window that also sends each message to other outputs: a status-bar label and
' event, a message box, a plain-text file, an XML file and a late-bound spreadsheet, chosen by the
' Media bits in mLogWhere. Output filters a message by severity and by debug letters, counts it,
' and wraps it in an Entry that OutputIntern writes to each enabled medium. The list view keeps
' every Entry in the Tag of its first row, so a file or sheet attached later can replay the
' history through CopyFirstLines. Sheet placement depends on mlCurRow and bStartNewRow, which the
' Reference setter and OutputIntern share. An XML file needs its prolog from the XMLLogPath setter
' before any entries, and its closing tags when the path changes or the form really closes.
Option Explicit On
Imports System.Text
Imports Microsoft.Win32
Imports System.Reflection
Imports System.ComponentModel
Imports System.IO

Public Class FrmLog

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="logWhere"></param>
    ''' <remarks></remarks>
    Public Sub New(Optional logWhere As Media = Media.Form)
        ' The base constructor and InitializeComponent must run first, because CreateColumns below
        ' works on lstLog.
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' With False, closing the window only hides it (see FrmLog_FormClosing), so the list and
        ' the logging survive a user close.
        mbCanClose = False
        mbLogSaved = True
        'Initialize the variables
        ReDim mErrorMessages(ErrorStates.ESI_MAXIMUM)
        ' The default threshold is Logfile (256): every level up to and including Logfile is
        ' logged, and Debug (512) is dropped until ErrorLevel is changed.
        MaximumErrorShown = ErrorStates.ES_Logfile
        'Add any initialization after the InitializeComponent() call
        mstrFirstMessage = "Start Logging " & Header
        ' Sheet rows above 4 are left alone; columns 1 to 6 take date, severity, debug, both
        ' references and text.
        mlStartRow = 4
        mExcelColDateTime = 1
        mExcelColSeverity = 2
        mExcelColDebug = 3
        mExcelColReference1 = 4
        mExcelColReference2 = 5
        mExcelColText = 6
        mlCurRow = mlStartRow
        '
        msReference1Text = "Reference1"
        msReference2Text = "Reference2"
        '
        bStartNewRow = True
        ' All optional fields start enabled; the message text is written regardless of these
        ' flags.
        mLogFields = Fields.DateTime Or Fields.Severity Or Fields.Debug Or Fields.Reference1 Or Fields.Reference2
        ' Builds and sizes the six list columns; it needs mLogFields and the reference captions,
        ' which are set above.
        CreateColumns(lstLog)
        ' The starting set of media; file, XML, sheet and status bar are usually switched on later
        ' by their setters.
        mLogWhere = logWhere
    End Sub

    ''' <summary>
    ''' One logged message with everything captured at Output time, including the references valid
    ''' then. It is kept in the Tag of its first list row so it can be replayed, saved or sorted by
    ''' time.
    ''' </summary>
    Private Class Entry
        Public eState As ErrorStates
        Public oTime As Date
        Public sSeverity As String
        Public sDebug, sRef1, sRef2, sText As String

    End Class
    '
    <Flags>
    Public Enum Fields
        ''' <summary>
        ''' Bits that select optional fields; the message text has no bit and is always written.
        ''' </summary>
        DateTime = 1
        Severity = 2
        Debug = 4
        Reference1 = 8
        Reference2 = 16
    End Enum

    ''' <summary>
    ''' Severity levels as single bits, where a smaller value is more severe; Output logs a message
    ''' only when its value is at most MaximumErrorShown. ErrorLevelNames skips the two ESI_
    ''' members, and ErrorLevelName leaves their prefix in place.
    ''' </summary>
    Public Enum ErrorStates As Integer
        <Description("MessageBox")> ESI_MessageBox = 1
        <Description("Statusbar")> ES_Statusbar = 2
        <Description("General")> ES_General = 4
        <Description("Tracking")> ES_Tracking = 8
        <Description("Fatal")> ES_Fatal = 16
        <Description("Error")> ES_Error = 32
        <Description("Warning")> ES_Warning = 64
        <Description("Informational")> ES_Informational = 128
        <Description("Logfile")> ES_Logfile = 256
        <Description("Debug")> ES_Debug = 512
        <Description("MAXIMUM")> ESI_MAXIMUM = 1024
    End Enum

    ''' <summary>
    ''' Bits of mLogWhere, one per output; several can be on together, and OutputIntern tests each
    ''' bit on its own.
    ''' </summary>
    <Flags>
    Public Enum Media As Integer
        Form = 1
        File = 2
        Sheet = 4
        Sp3dErrorlog = 8
        StatusBar = 16
        XMLFile = 32
        MessageBox = 64
    End Enum

    ''' <summary>
    ''' Raised with the full text for every status-bar message, so a host without a
    ''' ToolStripStatusLabel can still show it.
    ''' </summary>
    Public Delegate Sub DisplayStatusbarEventHandler(sMsg As String)
    Public Event DisplayStatusbar As DisplayStatusbarEventHandler

    ''' <summary>
    ''' The threshold that each message level is compared against as a number; it is set through
    ''' ErrorLevel.
    ''' </summary>
    Private MaximumErrorShown As ErrorStates
    ''' <summary>
    ''' While this is False, closing the form only hides it; set it True before the final close so
    ''' the XML closing tags get written.
    ''' </summary>
    Public mbCanClose As Boolean

    ''' <summary>
    ''' eState=[Software.statusError|statusInformational|statusAbort|statusWarning]: Write Infomation into All available Media and Force Opposite
    ''' The metod accept a string message, eState=[S3D.statusError|statusInformational|statusAbort|statusWarning]
    ''' and and sDebugmode="DCRT": print the string to the predefined Media
    ''' </summary>
    ''' <param name="sText">Message Line</param>
    ''' <param name="eState">Statusbar=ES_Statusbar Information Level</param>
    ''' <param name="sDebugMode">for Debug information</param>
    ''' <returns>Message line</returns>
    Public Function Output(sText As String, Optional eState As ErrorStates = ErrorStates.ES_Warning, Optional sDebugMode As String = "") As String
        ' The level test runs before the debug test. A message with sDebugMode is dropped unless
        ' that string occurs in the expanded DebugMode: with DebugMode "a-c", stored as "abc",
        ' sDebugMode "b" passes and "d" does not.
        Dim oMessage As New Text.StringBuilder
        ' The return value is always the input text, whichever media are used, so a caller can log
        ' a message and reuse it in one expression.
        Output = sText
        Try
            ' Example: with the default threshold Logfile (256) a Debug (512) message is dropped
            ' and a Warning (64) passes.
            If MaximumErrorShown < eState Then
                Output = sText
                Exit Function
            Else

                If Len(sDebugMode) > 0 Then
                    If InStr(mDebugMode, sDebugMode) <= 0 Then
                        Output = sText
                        Exit Function
                    End If
                Else
                    ' A blank debug string is replaced by one space, so the Debug field shows a
                    ' space rather than staying empty.
                    sDebugMode = " "
                End If
            End If

            'Increase Error Message Count
            ErrorMessages(eState) += 1

            ' The status bar is used either when StatusBar is a selected medium or when the level
            ' itself carries the ES_Statusbar bit; the counter has already been raised at this
            ' point.
            If (mLogWhere And Media.StatusBar) <> 0 Or (eState And ErrorStates.ES_Statusbar) <> 0 Then
                'Message into the Statusbar
                If mStatusBar IsNot Nothing Then
                    If mMaxStatusBarLength > 0 Then
                        If sText.Length > mMaxStatusBarLength Then
                            ' Truncation example: with a limit of 20 and a 30-character text, the
                            ' first 18 characters plus "..." give 21 characters.
                            mStatusBar.Text = sText.Substring(0, mMaxStatusBarLength - 2) & "..."
                        Else
                            mStatusBar.Text = sText
                        End If
                    Else
                        mStatusBar.Text = sText
                    End If
                End If
                RaiseEvent DisplayStatusbar(sText)
                ' DoEvents lets the label repaint while the caller keeps the UI thread busy.
                Application.DoEvents()
                ' A pure status-bar message stops here and never reaches the list, the files or
                ' the sheet; other levels go on.
                If eState = ErrorStates.ES_Statusbar Then Exit Function
            End If

            ' The message box blocks until it is dismissed; it appears when the medium bit is set
            ' or when the level is ESI_MessageBox.
            If (mLogWhere And Media.MessageBox) <> 0 Or eState = ErrorStates.ESI_MessageBox Then
                MessageBox.Show(sText, My.Application.Info.ProductName, MessageBoxButtons.OK)
            End If

            'Send the Header to Logfile if necessary
            If Len(mstrFirstMessage) > 0 Then
                ' The header field is emptied before the nested Output call so that call cannot
                ' re-enter this block. The references are blanked so the header entry carries
                ' none, then restored for the current message.
                Dim mMess As String = mstrFirstMessage
                mstrFirstMessage = ""
                Dim sr1 = msReference1, sr2 = msReference2

                msReference1 = ""
                msReference2 = ""
                ' The header is logged as General (4), so a threshold below General drops it.
                Output(mMess, ErrorStates.ES_General)
                msReference1 = sr1
                msReference2 = sr2

            End If

            ' Time, severity name, debug text and the current references are frozen into the
            ' Entry, so later replays show the original values.
            Dim oCurrent As New Entry()
            oCurrent.eState = eState
            oCurrent.oTime = Now()
            ' ErrorLevelName drops the "ES_" prefix, giving for example "Warning". OutputIntern
            ' reads this text back with ErrorLevelNumber and also uses it as the XML element name.
            oCurrent.sSeverity = ErrorLevelName(eState)
            oCurrent.sDebug = sDebugMode
            oCurrent.sRef1 = msReference1
            oCurrent.sRef2 = msReference2
            oCurrent.sText = sText

            OutputIntern(oCurrent)

        Catch ex As Exception
            ' A failure in any medium is caught here and only printed to debug output; the caller
            ' still gets the input text.
            System.Diagnostics.Debug.Print(ex.ToString())
        End Try


    End Function

    ''' <summary>
    ''' Writes Exception Information to Output Media
    ''' </summary>
    ''' <param name="ex">Exception to Display</param>
    ''' <param name="sHeader">Optional Header to display</param>
    ''' <returns>ErrorMessage only</returns>
    ''' <remarks></remarks>
    Public Function ExceptionHandler(ex As Exception, Optional sHeader As String = "") As String
        ' The trimmed header is tested but the separator is added to the untrimmed one: "Load:"
        ' stays as it is, "Load" becomes "Load: ".
        If sHeader.Length > 0 Then
            If Not sHeader.Trim.EndsWith(":") Then
                sHeader &= ": "
            End If
            ' The full exception text, stack trace included, is logged at Tracking (8); the caller
            ' gets back only ex.Message.
            Output(sHeader & ex.ToString(), ErrorStates.ES_Tracking)
        Else
            Output(ex.ToString(), ErrorStates.ES_Tracking)
        End If
        Return ex.Message
    End Function

    ''' <summary>
    ''' CreateColumns, SaveToFile and OutputIntern all read this, so a change affects the list
    ''' widths and every later file, XML and sheet write.
    ''' </summary>
    Private mLogFields As Fields 'Fields to write
    Public Property LogFields() As Fields
        Get
            Return mLogFields
        End Get
        Set(value As Fields)
            ' Columns are resized only when the value really changes.
            If mLogFields <> value Then
                mLogFields = value
                CreateColumns(lstLog)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set True after a log file is initialised or the list is saved; OutputIntern sets it False
    ''' when an entry reached none of the sheet, text file or XML file.
    ''' </summary>
    Private mbLogSaved As Boolean
    ''' <summary>
    ''' Log file for Text Output, way between Routines,parameters,Macro Folder
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private mLogPath As String
    ''' <summary>
    ''' Assigning the same path again, compared without case, only toggles Media.File and leaves the
    ''' file alone; an empty string turns file logging off.
    ''' </summary>
    Public Property LogPath() As String
        Get
            Return mLogPath
        End Get
        Set(value As String)
            If mLogPath IsNot Nothing AndAlso value.ToLower() = mLogPath.ToLower() Then
                If 0 = value.Length Then
                    'Reset to log to file
                    mLogWhere = mLogWhere And Not Media.File
                Else
                    'Log to File
                    mLogWhere = mLogWhere Or Media.File
                End If

            Else
                mLogPath = value
                If 0 = mLogPath.Length Then
                    'Reset to log to file
                    mLogWhere = mLogWhere And Not Media.File
                Else
                    'Log File Initialisation
                    Try
                        ' A new path is emptied first, then the whole list history is replayed
                        ' into it, so the file begins with every entry logged so far.
                        My.Computer.FileSystem.WriteAllText(mLogPath, "", False)

                        'log to File
                        mLogWhere = mLogWhere Or Media.File
                        'Copy the Logfile
                        CopyFirstLines(Media.File)

                        mbLogSaved = True
                    Catch iex As System.Exception
                        'File is not a valid file, Don log to File
                        mLogWhere = mLogWhere And Not Media.File
                        ' The File bit is already cleared, so ExceptionHandler does not try to
                        ' write to the path that just failed.
                        ExceptionHandler(iex)
                    End Try
                End If
            End If

        End Set
    End Property


    ''' <summary>
    ''' XML Log file for Text Output
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private mXmlLogPath As String
    ''' <summary>
    ''' A default indexed property whose two index arguments matter only when a new path is set: the
    ''' first adds an optional line after the prolog, the second replaces the generated HEADER
    ''' element.
    ''' </summary>
    Default Public Property XMLLogPath(sStrViewLogfile As String, Optional sHeader As String = "") As String
        Get
            Return mXmlLogPath
        End Get
        Set(value As String)
            ' Assigning the same path again (case-insensitive) only toggles Media.XMLFile. A
            ' changed path writes the prolog and switches the flag on.
            If mXmlLogPath IsNot Nothing AndAlso value.ToLower() = mXmlLogPath.ToLower() Then
                If 0 = value.Length Then
                    'Reset to log to file
                    mLogWhere = mLogWhere And Not Media.XMLFile
                Else
                    'Log to File
                    mLogWhere = mLogWhere Or Media.XMLFile
                End If

            Else
                'flush and close the existing log file, if necessary
                If mXmlLogPath IsNot Nothing AndAlso mXmlLogPath.Length > 0 Then
                    'Copy the Logfile
                    Dim oMessage As New Text.StringBuilder
                    ' Closing tags finish the previous document before the switch, so each XML
                    ' file holds one LOGFILE root with one ENTRIES element.
                    oMessage.AppendLine("</ENTRIES>")
                    oMessage.AppendLine("</LOGFILE>")
                    My.Computer.FileSystem.WriteAllText(mXmlLogPath, oMessage.ToString(), True)
                End If

                mXmlLogPath = value
                If 0 = mXmlLogPath.Length Then
                    'Reset to log to file
                    mLogWhere = mLogWhere And Not Media.XMLFile
                Else
                    'Log File Initialisation
                    Dim oFirstLines As New Text.StringBuilder
                    oFirstLines.AppendLine("<?xml version=""1.0"" encoding=""UTF-8""?>")
                    oFirstLines.AppendLine("<!-- Created by XMLErrorLogging 1.0 -->")
                    If sStrViewLogfile.Length > 0 Then
                        oFirstLines.AppendLine(sStrViewLogfile)
                    End If
                    oFirstLines.AppendLine("<LOGFILE>")
                    If sHeader.Length > 0 Then
                        oFirstLines.AppendLine(sHeader)
                    Else
                        Dim os = Environment.OSVersion
                        ' The generated HEADER carries the date as "yyyy/MM/dd HH:mm:ss", the
                        ' escaped log path, the OS string, the escaped application path and the
                        ' four-part version.
                        oFirstLines.AppendLine("<HEADER date=""" & FrmLog.DateAsString(Now, True) & """ path=""" & FrmLog.formatXMLText(value) & """ OS=""" & os.ToString & """ app=""" & FrmLog.formatXMLText(My.Application.Info.DirectoryPath + "\" + My.Application.Info.AssemblyName) & """ ver=""" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision & """>")
                        oFirstLines.AppendLine("</HEADER>")
                    End If
                    oFirstLines.AppendLine("")
                    oFirstLines.AppendLine("<ENTRIES>")
                    ' The prolog is written in append mode, so any content already in the file
                    ' stays in front of it. Unlike LogPath, no list history is replayed into a new
                    ' XML file.
                    My.Computer.FileSystem.WriteAllText(mXmlLogPath, oFirstLines.ToString, True)
                    mLogWhere = mLogWhere Or Media.XMLFile

                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' A late-bound worksheet object; Cells, Rows and Range are resolved at run time.
    ''' </summary>
    Private mExcelSheet As Object = Nothing
    Public Property ExcelSheet() As Object
        Get
            Return mExcelSheet
        End Get
        Set(value As Object)
            SetExcelSheet(value)
        End Set
    End Property

    ''' <summary>
    ''' Attaching a sheet resets the write row to ExcelStartRow and clears everything from that row
    ''' down. Unless AddFirstLines is False, it then replays the list history into the sheet only.
    ''' </summary>
    Public Sub SetExcelSheet(oSheet As Object, Optional AddFirstLines As Boolean = True)
        '
        mExcelSheet = oSheet
        If mExcelSheet Is Nothing Then
            'Reset to log to Sheet
            mLogWhere = mLogWhere And Not Media.Sheet
        Else
            'log to Sheet
            mLogWhere = mLogWhere Or Media.Sheet
            mlCurRow = mlStartRow
            'Clear Sheet from curRow
            If mlStartRow > 0 And mExcelSheet IsNot Nothing Then
                ' ClearSheet removes rows from mlStartRow to the last used row, so cells above the
                ' start row are kept.
                ClearSheet(mExcelSheet, mlStartRow)
            End If
            'Append the existing Data
            If AddFirstLines Then CopyFirstLines(Media.Sheet)
        End If
    End Sub

    ''' <summary>
    ''' Log information to Log.form
    ''' </summary>
    Public mLogWhere As Media
    ''' <summary>
    ''' Toggles only the Form bit. Entries logged while it is off are missing from the list, and
    ''' therefore from later replays and from SaveToFile.
    ''' </summary>
    Public Property LogForm() As Boolean
        Get
            Return (mLogWhere And Media.Form) <> 0
        End Get
        Set(value As Boolean)
            If value Then
                'log to Sheet
                mLogWhere = mLogWhere Or Media.Form
            Else
                'Reset to log to Sheet
                mLogWhere = mLogWhere And Not Media.Form
            End If
        End Set
    End Property

    ''' <summary>
    ''' Log information to SP3D Error log
    ''' </summary>
    Public Property LogSp3d() As Boolean
        Get
            Return (mLogWhere And Media.Sp3dErrorlog) <> 0
        End Get
        Set(value As Boolean)
            If value Then
                'log to Sheet
                mLogWhere = mLogWhere Or Media.Sp3dErrorlog
            Else
                'Reset to log to Sheet
                mLogWhere = mLogWhere And Not Media.Sp3dErrorlog
            End If
        End Set
    End Property


    ''' <summary>
    ''' Log information to Statusbar
    ''' </summary>
    Private mStatusBar As ToolStripStatusLabel
    ''' <summary>
    ''' Assigning Nothing also clears the StatusBar medium. Assigning a label does not set that bit,
    ''' so status-bar output still needs the bit or a level that carries ES_Statusbar.
    ''' </summary>
    Public Property Statusbar() As ToolStripStatusLabel
        Get
            Return mStatusBar
        End Get
        Set(value As ToolStripStatusLabel)
            mStatusBar = value
            If value IsNot Nothing Then

            Else
                'Reset to log to Sheet
                mLogWhere = mLogWhere And Not Media.StatusBar
            End If
        End Set
    End Property
    ''' <summary>
    ''' First Entry in Log
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private mstrFirstMessage As String
    ''' <summary>
    ''' Emitted once, as the first entry of the next Output call that passes the filters; set an
    ''' empty string to suppress it.
    ''' </summary>
    Public Property FirstMessage() As String
        Get
            Return mstrFirstMessage
        End Get
        Set(value As String)
            mstrFirstMessage = value
        End Set
    End Property

    ''' <summary>
    ''' Return or set the start line for the log messages in the excel sheet
    ''' Setting will clear shee ExcelSheet from actual 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private mlStartRow As Integer
    ''' <summary>
    ''' A new start row clears the sheet from that row down but leaves mlCurRow as it is;
    ''' SetExcelSheet is what resets the current row.
    ''' </summary>
    Public Property ExcelStartRow() As Integer
        Get
            Return mlStartRow
        End Get
        Set(value As Integer)
            mlStartRow = value
            'Clear Sheet from curRow
            If mlStartRow > 0 And mExcelSheet IsNot Nothing Then
                ClearSheet(mExcelSheet, mlStartRow)
            End If
        End Set
    End Property


    ''' <summary>
    ''' log column for the Date and Time format
    ''' </summary>
    Public mExcelColDateTime As Integer


    ''' <summary>
    ''' log column for the Severity
    ''' </summary>
    Public mExcelColSeverity As Integer

    ''' <summary>
    ''' log column for the Debug information
    ''' </summary>
    Public mExcelColDebug As Integer

    ''' <summary>
    ''' first reference
    ''' </summary>
    Public mExcelColReference1 As Integer

    ''' <summary>
    ''' Second reference
    ''' </summary>
    Public mExcelColReference2 As Integer

    ''' <summary>
    ''' This will be the column for the text
    ''' </summary>
    Public mExcelColText As Integer

    ''' <summary>
    ''' Actual Row in Excel Sheet
    ''' </summary>
    Public mlCurRow As Integer

    ''' <summary>
    ''' Indicator if Multi columns are used in one line 
    ''' </summary>
    Public bMultiColumns As Boolean = True

    ''' <summary>
    ''' The current references, copied onto each Entry by Output.
    ''' </summary>
    Private msReference1, msReference2 As String
    ''' <summary>
    ''' Captions for list columns 3 and 4.
    ''' </summary>
    Private msReference1Text, msReference2Text As String
    ''' <summary>
    ''' True means the next sheet write starts its row at the text column. False means the current
    ''' row already has text, so further texts go into the next free column to the right.
    ''' </summary>
    Private bStartNewRow As Boolean
    ''' <summary>
    ''' Index 1 selects the first reference; any other index selects the second.
    ''' </summary>
    Public Property Reference(i As Integer) As String
        Get
            If i = 1 Then
                Return msReference1
            Else
                Return msReference2
            End If
        End Get
        Set(value As String)
            Dim bNew As Boolean
            If i = 1 Then
                bNew = value <> msReference1
            Else
                bNew = value <> msReference2
            End If
            ' In multi-column sheet output a changed reference closes the current row. The row
            ' advances only if something was written to it (bStartNewRow False), so several
            ' changes without output leave no blank rows. Example: row 4 holds text, a reference
            ' changes, and the next write goes to row 5.
            If bNew Then
                If bMultiColumns Then
                    If Not bStartNewRow Then
                        mlCurRow += 1
                    End If
                    bStartNewRow = True
                End If
            End If
            If i = 1 Then
                msReference1 = value
            Else
                msReference2 = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' creates a header with the name of the program, the Version number and date, time
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Header() As String
        Get
            ' The computer name comes from the COMPUTERNAME environment variable, and the time is
            ' taken anew on each read.
            Return My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString & " at " & Environ("COMPUTERNAME") & " " & Now()
        End Get
    End Property

    'Counting Errors Of specfic type
    Private mErrorMessages() As Integer
    ''' <summary>
    ''' Indexed by the raw ErrorStates value; an index outside 0 to 1024 is caught, reads as 0 and
    ''' is ignored on write.
    ''' </summary>
    Public Property ErrorMessages(iErr As ErrorStates) As Integer
        Get
            Try
                Return mErrorMessages(iErr)
            Catch ex As Exception
                System.Diagnostics.Debug.Print(ex.ToString())
                Return 0
            End Try

        End Get
        Set(Value As Integer)
            Try
                mErrorMessages(iErr) = Value
            Catch ex As Exception
                System.Diagnostics.Debug.Print(ex.ToString())
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Get the Maximum level name
    ''' </summary>
    ''' <param name="lLevel"></param>
    ''' <param name="bShort"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ErrorLevelName(Optional lLevel As ErrorStates = -1, Optional bShort As Boolean = False) As String
        Get
            ' -1 means the current threshold; ErrorLevel reads its value this way.
            If lLevel < 0 Then
                lLevel = MaximumErrorShown
            End If
            ' Only "ES_" is removed, so ESI_MessageBox keeps its full name.
            Dim sName = lLevel.ToString.Replace("ES_", "")
            If bShort Then
                ' The short form is the first three letters in upper case: "Warning" gives "WAR".
                sName = UCase(Strings.Left(sName, 3))
            End If
            Return sName
        End Get
    End Property

    ''' <summary>
    ''' get or set the maximum error level with a number or a string
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ErrorLevel() As String
        Get
            Return ErrorLevelName()
        End Get
        Set(sValue As String)
            ' Accepts a name, part of a name or a number; anything it cannot resolve sets Tracking
            ' (see ErrorLevelNumber).
            MaximumErrorShown = ErrorLevelNumber(sValue)
        End Set
    End Property

    ''' <summary>
    ''' 0 turns off status-bar truncation; a positive value caps the length as shown in Output.
    ''' </summary>
    Public mMaxStatusBarLength As Integer = 0


    ''' <summary>
    ''' Stored already expanded, so a range such as "a-d" is tested letter by letter by Output and
    ''' DebugSet.
    ''' </summary>
    Private mDebugMode As String
    Public Property DebugMode() As String
        Get
            Return (mDebugMode)
        End Get
        Set(value As String)
            mDebugMode = expandDebugMode(value)
        End Set
    End Property
    Public Function DebugSet(sChar As Char) As Boolean
        ' True when the character occurs anywhere in the expanded mode string.
        Return InStr(mDebugMode, sChar) > 0
    End Function
    ''' <summary>
    ''' Save the text of Parameters and Routines to a File as Text
    ''' </summary>
    ''' <param name="sPath">Path for File</param>
    ''' <returns>success</returns>
    ''' <remarks></remarks>
    Public Function SaveToFile(ByRef sPath As String) As Boolean

        ' Only rows with an Entry in their Tag are written, one per entry with its full text.
        ' Continuation rows are skipped, and CRLF breaks inside a message come back as real line
        ' breaks.
        Try
            ' StreamWriter replaces any existing file at sPath.
            Using sw = New IO.StreamWriter(sPath)
                For i As Int32 = 0 To lstLog.Items.Count - 1
                    If lstLog.Items(i).Tag IsNot Nothing Then
                        Dim oCurrent As Entry = CType(lstLog.Items(i).Tag, Entry)
                        Dim oLine As New System.Text.StringBuilder
                        ' The order here is date, debug, then severity, which differs from the
                        ' file layout in OutputIntern (date, severity, debug).
                        If (mLogFields And Fields.DateTime) <> 0 Then
                            oLine.Append(DateAsString(oCurrent.oTime))
                            oLine.Append(" ")
                        End If
                        If (mLogFields And Fields.Debug) <> 0 Then
                            oLine.Append(oCurrent.sDebug)
                            oLine.Append(" ")
                        End If
                        If (mLogFields And Fields.Severity) <> 0 Then
                            oLine.Append(oCurrent.sSeverity)
                            oLine.Append(": ")
                        End If
                        If (mLogFields And Fields.Reference1) <> 0 Then
                            oLine.Append(oCurrent.sRef1)
                            oLine.Append(vbTab)
                        End If
                        If (mLogFields And Fields.Reference2) <> 0 Then
                            oLine.Append(oCurrent.sRef2)
                            oLine.Append(vbTab)
                        End If
                        oLine.Append(oCurrent.sText)
                        sw.WriteLine(oLine.ToString())
                    End If

                Next
            End Using
            ' On failure the method returns False, prints the message to debug output and leaves
            ' mbLogSaved unchanged.
            mbLogSaved = True
            Return True
        Catch ex As Exception
            System.Diagnostics.Debug.Print(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Creates a Form with the Logging Information if there are any and returns any Problem
    ''' </summary>
    ''' <returns>Any Error or Nothing if Success</returns>
    ''' <remarks></remarks>
    Public Function ShowLog(Optional bModal As Boolean = False) As String
        ' Returns "No messages." only when a modeless show is asked for an empty list; otherwise
        ' "". A modal request on an empty list falls through to the modeless path.
        ShowLog = ""
        If bModal And lstLog.Items.Count > 0 Then
            Try
                ' ShowDialog refuses a form that is already visible, so the window is hidden
                ' first.
                Me.Visible = False
                Me.ShowDialog()
            Catch ex As Exception
                System.Diagnostics.Debug.Print(ex.Message)
            End Try
            ShowLog = ""
        Else
            If Not Me.Visible Then
                If lstLog.Items.Count > 0 Then
                    Try
                        Me.Show()
                    Catch exrr As Exception
                        Try
                            ' If the modeless Show fails, a modal display is tried instead.
                            Me.ShowDialog()
                        Catch ex As Exception
                            System.Diagnostics.Debug.Print(ex.Message)
                        End Try
                    End Try
                Else
                    'No Any Log Information
                    ShowLog = "No messages."
                    Exit Function
                End If
            Else
                ' A window that is already visible is only brought to the top.
                Me.SetTopLevel(True)
            End If
            ShowLog = ""
        End If

    End Function
    ''' <summary>
    ''' Each line of the file becomes its own Informational entry. A missing file logs a Warning; a
    ''' read error logs an Error after the lines read so far.
    ''' </summary>
    Public Sub AddFile(ByRef sPath As String)
        Try
            If Not System.IO.File.Exists(sPath) Then
                Output("Cannot find file: " & sPath)
                Exit Sub
            End If
            Using sr = New StreamReader(sPath)
                Dim line As String = sr.ReadLine()

                Do While line IsNot Nothing
                    Output(line, ErrorStates.ES_Informational)
                    'Continue to read until you reach end of file
                    line = sr.ReadLine()
                Loop
            End Using
        Catch ex As Exception
            Output("Error reading file: " & sPath & ": " & ex.Message, ErrorStates.ES_Error)
        End Try
    End Sub

    ''' <summary>
    ''' count all error messages and give out a info
    ''' </summary>
    Public Sub ErrorStatistic()
        ' Summarises the counters of the four most severe real levels. The lines it writes are
        ' Informational and raise only that counter, so a second call reports the same numbers.
        If ErrorMessages(ErrorStates.ES_Fatal) > 0 Or ErrorMessages(ErrorStates.ES_Error) > 0 Or ErrorMessages(ErrorStates.ES_Warning) <> 0 Or ErrorMessages(ErrorStates.ES_Tracking) > 0 Then
            Output("Error Messages:", ErrorStates.ES_Informational)
            If ErrorMessages(ErrorStates.ES_Fatal) > 0 Then
                ' fixRight right-aligns the count in 8 characters: 3 becomes seven spaces followed
                ' by "3".
                Output(fixRight(ErrorMessages(ErrorStates.ES_Fatal).ToString, 8, " ") & " Fatal Errors.", ErrorStates.ES_Informational)
            End If
            If ErrorMessages(ErrorStates.ES_Error) > 0 Then
                Output(fixRight(ErrorMessages(ErrorStates.ES_Error).ToString, 8, " ") & " Errors.", ErrorStates.ES_Informational)
            End If
            If ErrorMessages(ErrorStates.ES_Tracking) > 0 Then
                Output(fixRight(ErrorMessages(ErrorStates.ES_Tracking).ToString, 8, " ") & " Tracking Errors(Program Aborts).", ErrorStates.ES_Informational)
            End If
            If ErrorMessages(ErrorStates.ES_Warning) > 0 Then
                Output(fixRight(ErrorMessages(ErrorStates.ES_Warning).ToString, 8, " ") & " Warnings.", ErrorStates.ES_Informational)
            End If
            Output("---------------------------------------------------------------", ErrorStates.ES_Informational)
        End If
    End Sub

    ''' <summary>
    ''' Index 1 is the first caption and any other index the second; the captions are written to
    ''' list columns 3 and 4 at once.
    ''' </summary>
    Public Property ReferenceText(iPos As Integer) As String
        Get
            If iPos = 1 Then
                Return msReference1Text
            Else
                Return msReference2Text
            End If
        End Get
        Set(value As String)
            If iPos = 1 Then
                msReference1Text = value
            Else
                msReference2Text = value
            End If
            ' The columns already exist here, so CreateColumns only resizes them; the captions are
            ' therefore set explicitly below.
            CreateColumns(lstLog)
            With lstLog.Columns
                .Item(3).Text = msReference1Text
                .Item(4).Text = msReference2Text
            End With
        End Set
    End Property

    ''' <summary>
    ''' When the list has entries and no log file is active, the list is saved as the application's
    ''' .log file in the TEMP folder; every error is ignored.
    ''' </summary>
    Public Sub FinalSave()
        'If we have errors, and the log isn't saved output it
        Try
            If lstLog.Items.Count > 0 Then
                If (mLogWhere And Media.File) = 0 Then
                    Dim sPath As String = Environ("TEMP") & "\" & My.Application.Info.AssemblyName & ".log"
                    SaveToFile(sPath)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' need Output if a certain Level is shown
    ''' this is helpful if outputs causes some expensive computations
    ''' </summary>
    ''' <param name="testLevel"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ShowLevel(testLevel As ErrorStates) As Boolean
        ' Uses the same comparison as Output's filter, so a caller can skip building an expensive
        ' message that would be dropped.
        Return testLevel <= MaximumErrorShown
    End Function

    ''' <summary>
    ''' formats a String to Be compatible with xML format
    ''' </summary>
    ''' <param name="strInput">text to be formatted</param>
    ''' <returns>formatted text</returns>
    ''' <remarks></remarks>
    Public Shared Function formatXMLText(ByRef strInput As String) As String
        ' The ampersand is replaced first; replacing it later would turn the entities produced
        ' below into "&amp;lt;" and the like.
        formatXMLText = strInput
        formatXMLText = Replace(formatXMLText, "&", "&amp;")
        formatXMLText = Replace(formatXMLText, "<", "&lt;")
        formatXMLText = Replace(formatXMLText, ">", "&gt;")
        formatXMLText = Replace(formatXMLText, """", "&quot;")
        formatXMLText = Replace(formatXMLText, "'", "&apos;")
        'Umlaute
        formatXMLText = Replace(formatXMLText, "Ã¤", "&#228;") ' ? &auml;
        formatXMLText = Replace(formatXMLText, "Ã„", "&#196;") ' ? &Auml;
        formatXMLText = Replace(formatXMLText, "Ã¶", "&#246;") ' ? &ouml;
        formatXMLText = Replace(formatXMLText, "Ã–", "&#214;") ' ? &Ouml;
        formatXMLText = Replace(formatXMLText, "Ã¼", "&#252;") ' ? &uuml;
        formatXMLText = Replace(formatXMLText, "Ãœ", "&#220;") ' ? &Uuml;
        formatXMLText = Replace(formatXMLText, "ÃŸ", "&#223;") ' ? &szlig;
        'Special Characters
        formatXMLText = Replace(formatXMLText, "Â§", "&#167;") ' ? &sect;
        formatXMLText = Replace(formatXMLText, "Â°", "&#176;") ' ? &deg;
    End Function
    ''' <summary>
    ''' Describes the caller of this function, which is frame 1 of the stack; frame 0 is this
    ''' function itself.
    ''' </summary>
    Public Shared Function CodePosition() As String
        Dim st As New StackTrace(True)
        Dim methodName = st.GetFrame(1).GetMethod().Name
        Dim fileName = st.GetFrame(1).GetFileName()
        Dim lineNumber = st.GetFrame(1).GetFileLineNumber()
        ' File and line come from debug symbols; without them they are empty or 0, and only the
        ' method name is returned.
        If lineNumber <> 0 Or fileName IsNot Nothing Then
            Return methodName & ", File: " & fileName & ", Line: " & lineNumber
        Else
            Return methodName
        End If

    End Function

    ''' <summary>
    ''' Return the Foundation Version
    ''' </summary>
    ''' <param name="TaskName"></param>
    ''' <returns></returns>
    ''' <remarks>https://www.toolbox.com/tech/microsoft/answers/what-is-meaning-of-hivelocalmachine-and-hivecurrentuser-in-registry-/</remarks>
    Public Shared Function FindSP3dVersion(Optional ByRef TaskName As String = "ProductVersion") As String
        ' Tries the Version key under the current user, then the local machine, then both again
        ' under Wow6432Node. It returns the default (unnamed) value of the first key found, or ""
        ' when there is none; open failures just move on to the next candidate.
        FindSP3dVersion = ""
        ' Open SP3D registry key for version
        Dim regKey As RegistryKey = Nothing
        Try
            regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Intergraph\SP3D\Core\Version")
        Catch ex As Exception
        End Try
        If regKey Is Nothing Then
            Try
                regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Intergraph\SP3D\Core\Version")
            Catch ex As Exception
            End Try
        End If
        If regKey Is Nothing Then
            Try
                regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\Wow6432Node\Intergraph\SP3D\Core\Version")
            Catch ex As Exception
            End Try
        End If
        If regKey Is Nothing Then
            Try
                regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Wow6432Node\Intergraph\SP3D\Core\Version")
            Catch ex As Exception
            End Try
        End If
        If regKey IsNot Nothing Then
            FindSP3dVersion = CStr(regKey.GetValue(""))
            regKey.Close()
        End If
    End Function
    ''' <summary>
    ''' Return Error Level Number
    ''' </summary>
    ''' <param name="sName">Name to convert</param>
    ''' <returns>Error Level Number</returns>
    ''' <remarks></remarks>
    Public Shared Function ErrorLevelNumber(ByRef sName As String) As ErrorStates
        ' First pass: a text of at least 3 characters matches the first ErrorStates name, in
        ' ascending value order, that contains it, ignoring case. So "err" gives ES_Error, "inf"
        ' gives ES_Informational and "Warning" gives ES_Warning.
        If sName.Length >= 3 Then
            For Each oState As ErrorStates In [Enum].GetValues(GetType(ErrorStates))
                If oState.ToString.ToLower.Contains(sName.ToLower) Then
                    Return oState
                End If
            Next
        End If

        ' Reached for texts shorter than 3 characters or with no substring match, such as
        ' "logging", which maps to ES_Logfile.
        Select Case sName.ToLower()
            Case "fatal" : Return ErrorStates.ES_Fatal
            Case "error" : Return ErrorStates.ES_Error
            Case "warning" : Return ErrorStates.ES_Warning
            Case "tracking" : Return ErrorStates.ES_Tracking
            Case "debug" : Return ErrorStates.ES_Debug
            Case "informational" : Return ErrorStates.ES_Informational
            Case "logfile", "logging" : Return ErrorStates.ES_Logfile
        End Select

        'Finally
        Dim iVal As Integer = -1
        Try
            ' The last resort is a number: "64" gives ES_Warning, and an unparsable, zero or
            ' negative value gives ES_Tracking. A positive number that names no member is returned
            ' as it is.
            iVal = CInt(sName)
        Catch ex As Exception

        End Try
        If iVal > 0 Then
            Return CType(iVal, ErrorStates)
        Else
            Return ErrorStates.ES_Tracking
        End If

    End Function
    ''' <summary>
    ''' Return a String with the Error Levels sorted by Severity
    ''' </summary>
    ''' <param name="Separator">Separator between two values</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ErrorLevelNames(Optional Separator As String = "|") As String
        ' Skips the ESI_ members and lists the rest in ascending value, from Statusbar to Debug,
        ' joined by Separator.
        Dim sRet As New System.Text.StringBuilder()
        For Each oState As ErrorStates In [Enum].GetValues(GetType(ErrorStates))
            Dim oName As String = oState.ToString
            If oName.StartsWith("ES_") Then
                If sRet.Length > 0 Then sRet.Append(Separator)
                sRet.Append(oName.Substring(3))
            End If
        Next
        Return sRet.ToString()
    End Function

    ''' <summary>
    ''' Filling up the string lInp with the string sFill on the right side
    ''' </summary>
    ''' <param name="Inp">String to Change</param>
    ''' <param name="lSize">give size after the function</param>
    ''' <param name="sFill">Fill String</param>
    ''' <returns>return value, with filling</returns>
    ''' <remarks></remarks>
    Public Shared Function fixRight(Inp As String, ByRef lSize As Integer, ByRef sFill As String) As String
        ' Pads on the left, which right-aligns the text: fixRight("42", 8, " ") returns six spaces
        ' and "42". Text already at least lSize long is returned unchanged, never cut, and only
        ' the first character of sFill is used.
        If Len(Inp) >= lSize Then
            Return Inp
        Else
            Return Strings.Right(New String(CChar(sFill), lSize) & Inp, lSize)
        End If
    End Function

    ''' <summary>
    ''' resolve debug modes as "A-Z" to "abcdefgh..."
    ''' </summary>
    ''' <param name="sIn">String with expressions</param>
    ''' <returns>String without expressions</returns>
    ''' <remarks></remarks>
    Public Shared Function expandDebugMode(ByRef sIn As String) As String
        ' Each "-" is replaced by the letters strictly between its two neighbours, which stay in
        ' place: "a-e" becomes "abcde" and "a-b" becomes "ab". A dash at either end, or between
        ' neighbours not in ascending order, is simply removed, so "e-a" becomes "ea".
        Dim sOut As String = sIn
        Dim lpos As Integer = InStr(sOut, "-")
        While lpos > 0
            'Find start char
            Dim scha As String = If(lpos > 1, Mid(sOut, lpos - 1, 1), "")
            Dim sita As String = Mid(sOut, lpos + 1, 1)
            Dim sres As String
            If (Not (scha = "")) And (Not (sita = "")) And scha < sita Then
                scha = Chr(Asc(scha) + 1)
                sres = ""
                While scha < sita
                    sres = sres & scha
                    scha = Chr(Asc(scha) + 1)
                End While
            Else
                sres = ""
            End If
            sOut = Strings.Left(sOut, lpos - 1) & sres & Mid(sOut, lpos + 1)
            lpos = InStr(sOut, "-")
        End While

        Return sOut
    End Function

    ''' <summary>
    ''' Creates a date without time to put into the sheet
    ''' </summary>
    ''' <param name="dd">Date to create</param>
    ''' <param name="bAndTime">if true also the time will be added</param>
    ''' <returns>String with date</returns>
    ''' <remarks></remarks>
    Public Shared Function DateAsString(dd As DateTime, Optional bAndTime As Boolean = True) As String
        ' A fixed "yyyy/MM/dd" with optional 24-hour "HH:mm:ss", independent of culture, so these
        ' strings sort by time as plain text; the list's text sort of the date column depends on
        ' that.
        Dim sRet As String = dd.Year.ToString("0000") & "/" & dd.Month.ToString("00") & "/" & dd.Day.ToString("00")
        If bAndTime Then
            sRet = sRet & " " & dd.Hour.ToString("00") & ":" & dd.Minute.ToString("00") & ":" & dd.Second.ToString("00")
        End If
        Return sRet
    End Function


    ''' <summary>
    ''' Clears an worksheet from a line
    ''' </summary>
    ''' <param name="oSheet"></param>
    ''' <param name="lStartRow"></param>
    ''' <param name="blnDelete"></param>
    ''' <remarks></remarks>
    Public Shared Sub ClearSheet(ByRef oSheet As Object, ByRef lStartRow As Integer, Optional ByRef blnDelete As Boolean = True)

        ' Find with "*" after A1, searching by rows (1) backwards (2), wraps round to the last
        ' non-empty row. On an empty sheet Find yields Nothing, and reading Row throws, which ends
        ' the method.
        Dim lLastRow As Integer
        Try
            lLastRow = oSheet.Cells.Find("*", oSheet.Range("A1"), , , 1, 2).Row
        Catch
            'error -> the sheet is empty
            Exit Sub
        End Try

        ' Rows are cleared only when the used area reaches lStartRow. Deleting shifts the rows
        ' below upwards.
        If lLastRow >= (lStartRow) Then
            'Delete values
            oSheet.Rows(lStartRow & ":" & lLastRow).Clear()
            ' Clear removes values and formats; Delete then removes the rows themselves, so
            ' content below moves up.
            If blnDelete Then
                'Delete Rows completely
                oSheet.Rows(lStartRow & ":" & lLastRow).Delete
            End If
        End If

    End Sub


    ''' <summary>
    ''' The six columns are added only when none exist, and later calls just resize them. Width -2
    ''' fits each column to its header, then columns of disabled fields get width 0; the date column
    ''' 0 and the text column 5 are never hidden.
    ''' </summary>
    Private Sub CreateColumns(olistView As ListView)
        With olistView
            .View = View.Details
            .FullRowSelect = True
            With .Columns
                If .Count = 0 Then
                    .Clear()
                    .Add("Date")
                    .Add("Severity")
                    .Add("Debug")
                    .Add(msReference1Text)
                    .Add(msReference2Text)
                    .Add("Text")
                End If
            End With
            For li32 As Int32 = 0 To olistView.Columns.Count - 1
                olistView.Columns(li32).Width = -2
            Next li32
            If (mLogFields And Fields.Severity) = 0 Then olistView.Columns(1).Width = 0
            If (mLogFields And Fields.Debug) = 0 Then olistView.Columns(2).Width = 0
            If (mLogFields And Fields.Reference1) = 0 Then olistView.Columns(3).Width = 0
            If (mLogFields And Fields.Reference2) = 0 Then olistView.Columns(4).Width = 0
        End With
    End Sub


    ''' <summary>
    ''' Copy the First lines to the log
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CopyFirstLines(eMedium As Media)
        Dim oCurrent As Entry
        ' Replays every listed entry to eMedium alone, the medium just attached, so no other
        ' medium gets them twice. Rows without a Tag are continuation lines and are skipped.
        Dim oSave As Media = mLogWhere
        mLogWhere = eMedium 'Not double on Logform
        For i As Integer = 0 To lstLog.Items.Count - 1
            ' Continuation rows have no Tag, so the cast gives Nothing and they are skipped.
            oCurrent = CType(lstLog.Items(i).Tag, Entry)
            If oCurrent IsNot Nothing Then
                OutputIntern(oCurrent)
            End If
        Next
        ' The saved media set is restored after the replay, so the caller's selection is
        ' unchanged.
        mLogWhere = oSave
    End Sub

    ''' <summary>
    ''' Print an entry to all available Media
    ''' </summary>
    ''' <param name="oEntry"></param>
    ''' <remarks></remarks>
    Private Sub OutputIntern(oEntry As Entry)
        ' bDone records whether the entry reached a sheet, text file or XML file; showing it only
        ' in the list does not count.
        Dim bDone As Boolean = False
        Dim sTimeInfo = DateAsString(oEntry.oTime, True)
        If (mLogWhere And Media.Form) <> 0 Then
            Dim sLines() As String
            ' The text is split at CRLF, and each part becomes list rows of at most 259
            ' characters: one 600-character line gives rows of 259, 259 and 82 characters.
            If Len(oEntry.sText) = 0 Then
                sLines = {""}
            Else
                'Add Line Breaks for the Sheet
                sLines = Split(oEntry.sText, vbCrLf)
            End If

            With lstLog.Items
                Dim oActLine = .Add(sTimeInfo)
                ' Only this first row carries the Entry. The rows added below for overflow and
                ' further lines have no Tag and are blank except for the text; SaveToFile,
                ' CopyFirstLines and the comparer depend on that.
                oActLine.Tag = oEntry 'Link to content for future changes

                Dim sTextLines As String = sLines(0)
                Dim sNextLine As String = ""
                If sTextLines.Length > 259 Then
                    sNextLine = sTextLines.Substring(259)
                    sTextLines = sTextLines.Substring(0, 259)
                End If

                With oActLine
                    .SubItems.Add(oEntry.sSeverity)
                    .SubItems.Add(oEntry.sDebug)
                    .SubItems.Add(oEntry.sRef1)
                    .SubItems.Add(oEntry.sRef2)
                    .SubItems.Add(sTextLines)
                End With
                'Add the next Lines after sorted by Date which are empty
                Do While sNextLine.Length > 0
                    If sNextLine.Length > 259 Then
                        sTextLines = sNextLine.Substring(0, 259)
                        sNextLine = sNextLine.Substring(259)
                    Else
                        sTextLines = sNextLine
                        sNextLine = ""

                    End If
                    oActLine = .Add("")
                    oActLine.Tag = Nothing 'Link to content for future changes
                    With oActLine
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add(sTextLines)
                    End With
                Loop

                'Add more lines to the List
                For lIdx As Int32 = 1 To UBound(sLines)
                    sTextLines = sLines(lIdx)
                    sNextLine = ""
                    If sTextLines.Length > 259 Then
                        sNextLine = sTextLines.Substring(259)
                        sTextLines = sTextLines.Substring(0, 259)
                    End If

                    oActLine = .Add("")
                    oActLine.Tag = Nothing 'Link to content for future changes
                    With oActLine
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add("")
                        .SubItems.Add(sTextLines)
                    End With
                    Do While sNextLine.Length > 0
                        If sNextLine.Length > 259 Then
                            sTextLines = sNextLine.Substring(0, 259)
                            sNextLine = sNextLine.Substring(259)
                        Else
                            sTextLines = sNextLine
                            sNextLine = ""

                        End If
                        oActLine = .Add("")
                        oActLine.Tag = Nothing 'Link to content for future changes
                        With oActLine
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add("")
                            .SubItems.Add(sTextLines)
                        End With
                    Loop
                Next
            End With


        End If

        ' Sheet output needs both the Sheet bit and an attached sheet; mlCurRow and bStartNewRow
        ' choose the target row and are shared with the Reference setter.
        If (mLogWhere And Media.Sheet) <> 0 And (mExcelSheet IsNot Nothing) Then
            'Append at a label for reference search
            If 0 = Me.bStartNewRow Then
                ' When the current row already holds text, an entry whose references are missing
                ' or both empty starts the next row, while an entry with a reference stays on the
                ' same row.
                If oEntry.sRef1 Is Nothing Or oEntry.sRef2 Is Nothing Then
                    bStartNewRow = True
                    mlCurRow += 1
                Else
                    If oEntry.sRef1.Length = 0 And oEntry.sRef2.Length = 0 Then
                        bStartNewRow = True
                        mlCurRow += 1
                    End If
                End If
            End If
            ' The text format "@" stops the sheet from turning the date string into a date value.
            If (mExcelColDateTime > 0) And (mLogFields And Fields.DateTime) <> 0 Then
                mExcelSheet.Cells(mlCurRow, mExcelColDateTime).NumberFormat = "@"
                mExcelSheet.Cells(mlCurRow, mExcelColDateTime) = sTimeInfo
            End If

            If (mExcelColSeverity > 0) And (mLogFields And Fields.Severity) <> 0 Then
                If bMultiColumns Then
                    ' In multi-column mode the severity cell keeps the most severe level on the
                    ' row: the stored name is read back and replaced only when its number is
                    ' larger. "Warning" (64) in the cell is overwritten by an Error (32) entry,
                    ' but not by a later Informational (128) one.
                    Dim sText As String = mExcelSheet.Cells(mlCurRow, mExcelColSeverity).Text()
                    If sText.Length = 0 Then
                        mExcelSheet.Cells(mlCurRow, mExcelColSeverity) = oEntry.sSeverity
                    ElseIf (ErrorLevelNumber(sText) > oEntry.eState) Then
                        mExcelSheet.Cells(mlCurRow, mExcelColSeverity) = oEntry.sSeverity
                    End If
                Else
                    mExcelSheet.Cells(mlCurRow, mExcelColSeverity) = oEntry.sSeverity
                End If
                ' Tracking (8), Fatal (16) and Error (32) cells get a light red fill.
                If (oEntry.eState <= ErrorStates.ES_Error) And (oEntry.eState >= ErrorStates.ES_Tracking) Then
                    mExcelSheet.cells(mlCurRow, mExcelColSeverity).interior.color = RGB(255, 160, 160)
                End If
            End If

            If (mExcelColDebug > 0) And (mLogFields And Fields.Debug) <> 0 Then
                mExcelSheet.Cells(mlCurRow, mExcelColDebug) = oEntry.sDebug
            End If

            If (mExcelColReference1 > 0) And (mLogFields And Fields.Reference1) <> 0 Then
                mExcelSheet.Cells(mlCurRow, mExcelColReference1) = oEntry.sRef1
            End If

            If (mExcelColReference2 > 0) And (mLogFields And Fields.Reference2) <> 0 Then
                ' The text format keeps the second reference from being read as a number or a
                ' date.
                mExcelSheet.Cells(mlCurRow, mExcelColReference2).NumberFormat = "@"
                mExcelSheet.Cells(mlCurRow, mExcelColReference2) = oEntry.sRef2
            End If

            If (mExcelColText > 0) Then
                ' The first text of a row goes into the text column. Later texts on the same open
                ' row go to the first empty column to its right, scanning no further than column
                ' 101.
                If Me.bStartNewRow Then
                    mExcelSheet.Cells(mlCurRow, mExcelColText).NumberFormat = "@"
                    mExcelSheet.Cells(mlCurRow, mExcelColText) = oEntry.sText
                    If bMultiColumns Then
                        ' In single-column mode bStartNewRow stays True, and the row advances
                        ' after every entry instead.
                        bStartNewRow = False
                    End If
                Else
                    Dim iCol As Integer = mExcelColText
                    Dim sText As String = mExcelSheet.Cells(mlCurRow, iCol).text
                    Do While sText.Length > 0
                        iCol += 1
                        If iCol > 100 Then Exit Do
                        sText = mExcelSheet.Cells(mlCurRow, iCol).text
                        System.Windows.Forms.Application.DoEvents()
                    Loop
                    mExcelSheet.Cells(mlCurRow, iCol).NumberFormat = "@"
                    mExcelSheet.Cells(mlCurRow, iCol) = oEntry.sText
                End If
            End If

            bDone = True
            If Not bMultiColumns Then mlCurRow += 1 'Increase automatically a line in the sheets
        End If


        ' The line holds date, severity and debug, then ": " if anything came before, then each
        ' reference followed by a tab, then the text and CRLF, appended to mLogPath.
        If (mLogWhere And Media.File) <> 0 Then
            Dim oLine = New System.Text.StringBuilder

            If (mLogFields And Fields.DateTime) <> 0 Then
                oLine.Append(sTimeInfo)
                oLine.Append(" ")
            End If

            If (mLogFields And Fields.Severity) <> 0 Then
                oLine.Append(oEntry.sSeverity)
                oLine.Append(" ")
            End If

            If (mLogFields And Fields.Debug) <> 0 Then
                oLine.Append(oEntry.sDebug)
            End If
            If oLine.Length > 0 Then
                oLine.Append(": ")
            End If

            If (mLogFields And Fields.Reference1) <> 0 Then
                oLine.Append(oEntry.sRef1)
                oLine.Append(vbTab)
            End If

            If (mLogFields And Fields.Reference2) <> 0 Then
                oLine.Append(oEntry.sRef2)
                oLine.Append(vbTab)
            End If
            oLine.Append(oEntry.sText)
            oLine.Append(vbCrLf)

            ' Each entry opens, appends to and closes the file, so the file is complete after
            ' every entry.
            My.Computer.FileSystem.WriteAllText(mLogPath, oLine.ToString, True)
            bDone = True
        End If
        If (mLogWhere And Media.XMLFile) <> 0 Then
            ' Each entry is one element named by its severity text, such as <Warning ...>. Date
            ' and debug are plain attributes, the references are escaped, and the escaped text is
            ' followed by the matching closing tag.
            Dim ox1 As New Text.StringBuilder("<" & oEntry.sSeverity & " ")
            If (mLogFields And Fields.DateTime) <> 0 Then
                ox1.Append("date=""" & sTimeInfo & """ ")
            End If
            If (mLogFields And Fields.Debug) <> 0 Then
                ox1.Append("debug=""" & oEntry.sDebug & """ ")
            End If
            If (mLogFields And Fields.Reference1) <> 0 Then
                ox1.AppendLine("ref1=""")
                ox1.Append(formatXMLText(oEntry.sRef1))
                ox1.Append(""" ")
            End If

            If (mLogFields And Fields.Reference2) <> 0 Then
                ox1.AppendLine("ref2=""")
                ox1.Append(formatXMLText(oEntry.sRef2))
                ox1.Append(""" ")
            End If
            ox1.AppendLine(">")
            ox1.AppendLine(formatXMLText(oEntry.sText))
            ox1.Append("</")
            ox1.Append(oEntry.sSeverity)
            ox1.AppendLine(">")

            My.Computer.FileSystem.WriteAllText(mXmlLogPath, ox1.ToString, True)
            bDone = True
        End If

        'Nothing as done
        If Not bDone Then
            mbLogSaved = False 'the entry was not saved to the any media
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is cancelled; overwriting an existing file
    ''' needs confirmation.
    ''' </summary>
    Private Function selectFileForWrite() As String

        With SaveFileDialog1
            selectFileForWrite = ""
            .OverwritePrompt = True
            .CheckPathExists = True
            .Filter = "Log Files|*.log|All Files|*.*"
            .InitialDirectory = "."
            .Title = "Select Path for Error Messages"
            .FileName = "Errors.log"
            .DefaultExt = "log"
            If .ShowDialog() = DialogResult.OK Then
                selectFileForWrite = .FileName
            End If
        End With
    End Function

    Private Sub FrmLog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The close is cancelled and the window hidden unless mbCanClose is True; only a real
        ' close appends the closing tags to the active XML file.
        e.Cancel = Not mbCanClose
        If Not mbCanClose Then
            Me.Hide()
        Else
            'close Logfifle if available
            'flush and close the existing log file, if necessary
            Try

                If mXmlLogPath.Length > 0 Then
                    'Copy the Logfile
                    Dim oMessage As New Text.StringBuilder
                    oMessage.AppendLine("</ENTRIES>")
                    oMessage.AppendLine("</LOGFILE>")
                    My.Computer.FileSystem.WriteAllText(mXmlLogPath, oMessage.ToString(), True)
                End If
            Catch ex As Exception
                System.Diagnostics.Debug.Print(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Shows the selected row in the text box: the date column and every non-blank column, joined
    ''' by tabs.
    ''' </summary>
    Private Sub lstLog_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstLog.SelectedIndexChanged
        Try
            If lstLog.SelectedItems.Count > 0 Then
                Dim oSubitem = lstLog.SelectedItems(0)
                Dim sText As New StringBuilder(oSubitem.Text())
                For iSub As Integer = 1 To oSubitem.SubItems.Count - 1
                    Dim oS1 As ListViewItem.ListViewSubItem = oSubitem.SubItems(iSub)
                    If oS1.Text.Trim.Length > 0 Then
                        sText.Append(vbTab)
                        sText.Append(oS1.Text)
                    End If
                Next
                txtActualLine.Text = sText.ToString()
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.Print(ex.Message)
        End Try
    End Sub

    Private Sub ColumnClick(o As Object, e As ColumnClickEventArgs) Handles lstLog.ColumnClick
        Dim col = e.Column
        ' With dates enabled, column 0 is sorted as -1, which makes ListViewItemComparer compare
        ' Entry times rather than text.
        If col = 0 AndAlso (mLogFields And Fields.DateTime) <> 0 Then
            col = -1
        End If

        ' Figure out the new sorting order. 
        Dim sort_order As New ListViewItemComparer(col)

        ' If this column is selected, re-sort the ListView. 
        If lstLog.ListViewItemSorter IsNot Nothing Then
            Dim old_sort_order As ListViewItemComparer =
                DirectCast(lstLog.ListViewItemSorter, ListViewItemComparer)

            ' A second click on the same column reverses the current comparer's direction and
            ' sorts again; any other column gets a fresh ascending comparer.
            If col = lastSortedColumn Then
                old_sort_order.ascending = Not old_sort_order.ascending
                lstLog.Sort()
                Exit Sub
            End If
        End If

        ' Sort. 
        lastSortedColumn = col
        ' Assigning the sorter makes the ListView sort at once.
        lstLog.ListViewItemSorter = sort_order

    End Sub


    ''' <summary>
    ''' -1 equals the date column's sort code, but the first click still creates a comparer because
    ''' no sorter exists yet.
    ''' </summary>
    Private lastSortedColumn As Integer = -1

    ''' <summary>
    ''' Sorts list rows by one column: col -1 means by Entry time, and ascending is flipped by
    ''' repeated clicks.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements System.Collections.IComparer
        Public col As Integer = 0
        Public ascending As Boolean = True

        Public Sub New()
        End Sub
        Public Sub New(column As Integer)
            col = column
            ascending = True
        End Sub

        Public Function Compare(x As Object, y As Object) As Integer _
                Implements System.Collections.IComparer.Compare
            Dim iret As Int32

            ' Continuation rows carry no Entry; with them the date column sorts by its text.
            If col = -1 AndAlso CType(x, ListViewItem).Tag IsNot Nothing AndAlso CType(y, ListViewItem).Tag IsNot Nothing Then
                Dim oa As Entry = CType(CType(x, ListViewItem).Tag, Entry)
                Dim ob As Entry = CType(CType(y, ListViewItem).Tag, Entry)
                ' Equal times compare as 0.
                iret = DateTime.Compare(oa.oTime, ob.oTime)
            Else
                ' Column -1 falls back to the text of column 0, and String.Compare uses the
                ' current culture.
                iret = String.Compare(CType(x, ListViewItem).SubItems(Math.Max(col, 0)).Text,
                                   CType(y, ListViewItem).SubItems(Math.Max(col, 0)).Text)
            End If
            If Not ascending Then iret = -iret
            Return iret


        End Function

    End Class

    ''' <summary>
    ''' Cancel only hides the window; the list and all media stay active.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Writes the whole list to a chosen file through SaveToFile; a failure is logged as Error, and
    ''' cancelling does nothing.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sPath = selectFileForWrite()
        If sPath.Length > 0 Then
            If Not SaveToFile(sPath) Then
                Output("Cannot write to file: " & sPath, ErrorStates.ES_Error)
                Exit Sub
            End If
        End If

    End Sub
End Class
