' Status-strip label that shortens its text with a trailing "..." so it fits within the strip's
' width less 20 pixels. The full text is kept in mText and fitted again each time the owning form
' resizes. A binary search over prefix lengths finds the longest prefix whose shortened form fits,
' measured with the form's graphics and the strip's font.
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Route.Middle
Imports Valnovex.SP3D.ReferenceData.Middle
Imports Valnovex.SP3D.Piping.Middle
Public Class ToolStripStatusLabelEllipse
    Inherits ToolStripStatusLabel

    Private mText As String
    Private mFrm As Form
    Private mStrp As StatusStrip

    Public Sub New(ByVal oFrm As Form, ByVal oStrip As StatusStrip, Optional ByVal sName As String = "ToolStripStatusLabel1")

        mFrm = oFrm
        mStrp = oStrip
        ' Resizing the form sets Text again from the full text kept in mText, so the label can
        ' grow back as well as shrink.
        AddHandler oFrm.Resize, AddressOf form_Resize
        oStrip.Items.AddRange(
        New System.Windows.Forms.ToolStripItem() {Me})
        Me.Name = sName
        Me.Size = New System.Drawing.Size(0, 17)
        MyBase.Text = Nothing

    End Sub
    Private Sub form_Resize(ByVal sender As Object, ByVal e As EventArgs)
        Me.Text = mText
    End Sub
    Public Overrides Property Text() As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            Dim sNewLabel As String
            ' The full text is stored before any shortening, so later resizes start from the
            ' original.
            mText = value
            If TextWidth(value) <= mStrp.Width - 20 Then
                MyBase.Text = value
            Else
                ' The search covers prefix lengths from 0 up to two less than the full length.
                sNewLabel = ComputeTextSize(value, 0, value.Length - 2)
                MyBase.Text = sNewLabel
            End If

        End Set
    End Property
    Private Function ComputeTextSize(ByVal sText As String, ByVal lower As Int32, ByVal upper As Int32) As String
        Dim lCenter As Int32
        ' The search stops when the bounds are adjacent and returns the prefix of length lower,
        ' which is the longest prefix found to fit. Example: with lower 7 and upper 8, the result
        ' is the first 7 characters plus "...".
        If lower + 1 >= upper Then
            Return sText.Substring(0, lower) + "..."
        End If
        ' CInt rounds halves to the even number. Example: lower 5 and upper 10 give 7.5, which
        ' becomes 8.
        lCenter = CInt((lower + upper) * 0.5)
        If TextWidth(sText.Substring(0, lCenter) + "...") <= mStrp.Width - 20 Then
            Return ComputeTextSize(sText, lCenter, upper)
        Else
            Return ComputeTextSize(sText, lower, lCenter)
        End If
    End Function

    ''' <summary>
    ''' Width of sText in the strip's font, measured with a Graphics that is disposed at once.
    ''' </summary>
    Private Function TextWidth(ByVal sText As String) As Single
        Using g As System.Drawing.Graphics = mFrm.CreateGraphics()
            Return g.MeasureString(sText, mStrp.Font, 1000000).Width
        End Using
    End Function

End Class
