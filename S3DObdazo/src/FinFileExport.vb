Imports System.Globalization
Imports System.IO
Imports Valnovex.SP3D.Common.Middle
Imports Valnovex.SP3D.Support.Middle

''' <summary>
''' Writes the fin file of one designed support in the format FinFile reads: the SUPPORTOBID that
''' names the support, and its IJUAHgrDesignSupp values in a REQUIRED-DATA section under the keys
''' FinFile.CreateParts writes back to the support. A support that can't be written sets sError
''' and leaves no file.
''' </summary>
Public Class FinFileExport

    ''' <summary>
    ''' The keys FinFile writes to IJUAHgrDesignSupp; each is written from the property of its own
    ''' name, except LK_TYP from LK_Typ.
    ''' </summary>
    Private Shared ReadOnly DesignSuppKeys() As String = {"RH_TYP", "LK_TYP", "LK_NUM", "DISTANCE", "LOAD_TYPE", "SPRINGRATE_G",
        "FORCE_NORMAL", "FORCE_ALL", "Z_STATLOAD", "DYNFORCE", "MOV_NORMAL", "MOV_ALL", "MOV_HANGER", "Z_TEST_LOAD", "VERTIKALDIR_UP"}

    Public Sub New(ByVal oSupport As BusinessObject, ByVal sFullName As String, ByVal oNode As TreeNode, ByRef sError As String)
        Try
            If Not TypeOf oSupport Is DesignSupport Then
                sError = oSupport.ToString & " is not a designed support."
                Return
            End If
            Dim oText As New Text.StringBuilder
            oText.AppendLine("// " & My.Application.Info.ProductName & " " & My.Application.Info.Version.ToString & ": " & oSupport.ToString)
            oText.AppendLine("BEGIN SUPPORT-DATA")
            oText.AppendLine("SUPPORTOBID " & ObidString(oSupport))
            oText.AppendLine("END SUPPORT-DATA")
            oText.AppendLine("BEGIN REQUIRED-DATA")
            If oSupport.SupportsInterface("IJUAHgrDesignSupp") Then
                For Each sKey As String In DesignSuppKeys
                    Dim sProperty As String = If(sKey = "LK_TYP", "LK_Typ", sKey)
                    Dim oValue As PropertyValue = oSupport.GetAllProperties.FirstOrDefault(
                        Function(p) p.PropertyInfo.InterfaceInfo.Name = "IJUAHgrDesignSupp" AndAlso p.PropertyInfo.Name = sProperty)
                    If oValue IsNot Nothing AndAlso oValue.ObjectValue IsNot Nothing Then
                        Dim sValue As String = Convert.ToString(oValue.ObjectValue, CultureInfo.InvariantCulture)
                        If sValue.Length > 0 Then oText.AppendLine(sKey & " " & sValue)
                    End If
                Next
            End If
            oText.AppendLine("END REQUIRED-DATA")
            File.WriteAllText(sFullName, oText.ToString)
        Catch ex As Exception
            sError = gFrmLog.ExceptionHandler(ex, sFullName)
            If File.Exists(sFullName) Then File.Delete(sFullName)
        End Try
    End Sub

End Class
