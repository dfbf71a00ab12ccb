Imports System.Xml

''' <summary>
''' Reads the appSettings entries (add key="..." value="...") of a .config file into memory.
''' Changes stay in memory until Save writes the whole file back.
''' </summary>
Public Class AppSettingsEditor

    Private ReadOnly _filePath As String
    Private ReadOnly _document As New XmlDocument
    Private ReadOnly _items As New List(Of AppSettingsItem)

    ''' <summary>Throws when the file is missing or is not XML.</summary>
    Public Sub New(ByVal filePath As String)
        _filePath = filePath
        _document.Load(filePath)
        For Each node As XmlElement In _document.SelectNodes("/configuration/appSettings/add")
            _items.Add(New AppSettingsItem(node.GetAttribute("key"), node.GetAttribute("value")))
        Next
    End Sub

    Public ReadOnly Property FilePath() As String
        Get
            Return _filePath
        End Get
    End Property

    ''' <summary>The item with this key, or Nothing. Keys match ignoring case.</summary>
    Public ReadOnly Property Item(ByVal key As String) As AppSettingsItem
        Get
            For Each setting As AppSettingsItem In _items
                If String.Equals(setting.Key, key, StringComparison.OrdinalIgnoreCase) Then Return setting
            Next
            Return Nothing
        End Get
    End Property

    ''' <summary>The item stored under the key's name, such as "Theme".</summary>
    Public Function GetItem(ByVal key As DesignerSettings.ConfigurationKey) As AppSettingsItem
        Return Item(key.ToString())
    End Function

    Public Sub Add(ByVal key As String, ByVal value As String)
        _items.Add(New AppSettingsItem(key, value))
    End Sub

    Public Sub Remove(ByVal setting As AppSettingsItem)
        _items.Remove(setting)
    End Sub

    ''' <summary>Writes the items back as the file's appSettings section.</summary>
    Public Sub Save()
        Dim section As XmlNode = _document.SelectSingleNode("/configuration/appSettings")
        If section Is Nothing Then
            section = _document.DocumentElement.AppendChild(_document.CreateElement("appSettings"))
        End If
        section.RemoveAll()
        For Each setting As AppSettingsItem In _items
            Dim node As XmlElement = _document.CreateElement("add")
            node.SetAttribute("key", setting.Key)
            node.SetAttribute("value", setting.Value)
            section.AppendChild(node)
        Next
        SharedUtils.WriteXmlFile(_filePath, _document)
    End Sub

End Class

''' <summary>One appSettings entry.</summary>
Public Class AppSettingsItem

    Private ReadOnly _key As String
    Private ReadOnly _value As String

    Public Sub New(ByVal key As String, ByVal value As String)
        _key = key
        _value = value
    End Sub

    Public ReadOnly Property Key() As String
        Get
            Return _key
        End Get
    End Property

    Public ReadOnly Property Value() As String
        Get
            Return _value
        End Get
    End Property

End Class
