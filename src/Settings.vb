Imports System.Xml

''' <summary>
''' Values as AttachedDocumentData and AutoUpdate read them: 0 no proxy, 1 or 2 the system proxy,
''' 3 the proxy server in the settings.
''' </summary>
Public Enum ProxyAuthTypes
    NoProxy = 0
    WindowsProxy = 1
    ManualProxy = 3
End Enum

''' <summary>
''' The add-in's settings, kept as one element a property in SavePath\settings.xml. The password is
''' written only while SavePassword is set.
''' </summary>
Public Class Settings

    Public Property SystemLocation As String = ""
    Public Property UserName As String = ""
    Public Property Password As String = ""
    Public Property SavePassword As Boolean = False
    Public Property Category As String = ""
    Public Property ProxyAuthType As Integer = ProxyAuthTypes.WindowsProxy
    Public Property ProxyServer As String = ""
    Public Property ProxyUsername As String = ""
    Public Property ProxyPassword As String = ""
    Public Property ProxyBypassOnLocal As Boolean = False
    Public Property Debug As Boolean = False

    Public Sub SaveToFile(ByVal strFileName As String)
        Dim objDoc As New XmlDocument
        Dim objRoot As XmlNode = objDoc.AppendChild(objDoc.CreateElement("Settings"))

        For Each objProperty As Reflection.PropertyInfo In GetType(Settings).GetProperties()
            If objProperty.Name = "Password" AndAlso Not SavePassword Then Continue For
            objRoot.AppendChild(objDoc.CreateElement(objProperty.Name)).InnerText = CStr(objProperty.GetValue(Me))
        Next

        objDoc.Save(strFileName)
    End Sub

    ''' <summary>
    ''' Fills this instance from the file; a missing file keeps the current values.
    ''' </summary>
    Public Sub LoadFromFile(ByVal strFileName As String)
        If Not IO.File.Exists(strFileName) Then Exit Sub

        Dim objDoc As New XmlDocument
        objDoc.XmlResolver = Nothing
        objDoc.Load(strFileName)

        For Each objNode As XmlNode In objDoc.DocumentElement.ChildNodes
            Dim objProperty As Reflection.PropertyInfo = GetType(Settings).GetProperty(objNode.Name)
            If objProperty IsNot Nothing Then
                objProperty.SetValue(Me, Convert.ChangeType(objNode.InnerText, objProperty.PropertyType))
            End If
        Next
    End Sub

End Class
