Imports System.IO
Imports DORTAZO.Database

''' <summary>
''' The example's system information, read from the settings XML given with -I. Relative
''' folders are taken from the settings file's own folder.
''' </summary>
Public Class ExampleSystemInfo
    Inherits ST2SystemInfo

    Private ReadOnly strSettingsPath As String

    Public Sub New(ByVal strSettingsPath As String)
        ' Made absolute once, against the current directory at construction, so every later Folder
        ' call resolves against the same settings folder.
        Me.strSettingsPath = Path.GetFullPath(strSettingsPath)
    End Sub

    Public Overrides Function SetSystemInfo() As Boolean
        Dim xmlDoc As New System.Xml.XmlDocument
        xmlDoc.Load(strSettingsPath)
        Dim root As System.Xml.XmlElement = xmlDoc.DocumentElement
        ' Enum.Parse here is case-sensitive, and text that names no DBType member throws.
        eConDBType = [Enum].Parse(GetType(DBType), GetElemText(root, "DBType"))
        strConTNSName = GetElemText(root, "TNSName")
        strConUser = GetElemText(root, "User")
        strConPass = GetElemText(root, "Password")
        strEnvironmentFilePath = Folder(GetElemText(root, "EnvironmentFilePath"))
        strErrLogFilePath = Folder(GetElemText(root, "ErrLogFilePath"))
        strOutPutPath = Folder(GetElemText(root, "OutPutPath"))
        strLoginId = GetElemText(root, "LoginId")
        Return True
    End Function

    Private Function Folder(ByVal strPath As String) As String
        ' With the settings at /app/settings.xml, "logs" becomes /app/logs. Path.Combine returns
        ' an absolute strPath unchanged.
        Dim strFull As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(strSettingsPath), strPath))
        ' Creates the folder and any missing parents. An existing folder is left as it is.
        Directory.CreateDirectory(strFull)
        Return strFull
    End Function

End Class
