Imports System.IO

Public Module GlobalUtils

    ''' <summary>
    ''' Appends a line to SavePath\debug.txt while debug mode is on, with a separator before a new
    ''' section. Logging never throws.
    ''' </summary>
    Public Sub DebugGenerator(ByVal strSource As String, ByVal strMessage As String, ByVal fNewSection As Boolean)
        Try
            If Not Globals.ThisAddIn.objSettings.Debug Then Exit Sub

            Dim strLog As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strSource & " " & strMessage & vbCrLf
            If fNewSection Then strLog = New String("-"c, 80) & vbCrLf & strLog

            File.AppendAllText(Globals.ThisAddIn.SavePath & "debug.txt", strLog)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The MAPI named-property address of a custom string property in the public-strings property
    ''' set, for PropertyAccessor.GetProperty and SetProperty.
    ''' </summary>
    Public Function GetCustomMessageProperty(ByVal strPropertyName As String) As String
        Return "http://schemas.microsoft.com/mapi/string/{00020329-0000-0000-C000-000000000046}/" & strPropertyName
    End Function

End Module
