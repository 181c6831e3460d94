Imports Valnovex.SP3D.Common.Middle

''' <summary>
''' State shared by the forms of the Obdazo command: the log and the parameters, both set up by the
''' command when it starts, and helpers for object ids and paths.
''' </summary>
Public Module ModWitz

    Public gFrmLog As FrmLog
    Public gParameters As frmParameter

    ''' <summary>
    ''' The object id of a model object without its braces, used as export file name and as the
    ''' SUPPORTOBID of a fin file. ScParameter.GetObjectByGuid accepts it back.
    ''' </summary>
    Public Function ObidString(ByVal oBo As BusinessObject) As String
        Return oBo.ObjectID.Trim("{"c, "}"c)
    End Function

    ''' <summary>
    ''' A position as text for messages, in metres.
    ''' </summary>
    Public Function PosToString(ByVal oPos As Position) As String
        Return String.Format(Globalization.CultureInfo.InvariantCulture, "({0:0.####}, {1:0.####}, {2:0.####})", oPos.X, oPos.Y, oPos.Z)
    End Function

    ''' <summary>
    ''' A path relative to the folder of this program, made absolute.
    ''' </summary>
    Public Function FullPath(ByVal sRelative As String) As String
        Return IO.Path.GetFullPath(IO.Path.Combine(My.Application.Info.DirectoryPath, sRelative))
    End Function

End Module
