' The settings kept in TS_Manager.xml: named flags (Language_German, "Section " plus a section
' title) read and written through the default property, and whole numbers per name (selections
' per package file, ScrollbarPosition) through ItemIntData. XmlSerialize writes the file,
' XmlDeserialize reads it back.
Imports System.Xml.Serialization

Public Class ClsSettings

    ''' <summary>
    ''' One named value; flags are kept as -1 (True) and 0 (False).
    ''' </summary>
    Public Class SettingsItem
        <XmlAttribute> Public Property Key As String
        <XmlAttribute> Public Property Value As Integer
    End Class

    Public Property Flags As New List(Of SettingsItem)
    Public Property IntData As New List(Of SettingsItem)

    Default Public Property Item(key As String) As Boolean
        Get
            Dim found As SettingsItem = Flags.Find(Function(x) x.Key = key)
            Return found IsNot Nothing AndAlso found.Value <> 0
        End Get
        Set(value As Boolean)
            SetValue(Flags, key, CInt(value))
        End Set
    End Property

    ''' <summary>
    ''' Integer.MinValue when nothing is stored under key.
    ''' </summary>
    Public Property ItemIntData(key As String) As Integer
        Get
            Dim found As SettingsItem = IntData.Find(Function(x) x.Key = key)
            Return If(found Is Nothing, Integer.MinValue, found.Value)
        End Get
        Set(value As Integer)
            SetValue(IntData, key, value)
        End Set
    End Property

    Private Shared Sub SetValue(items As List(Of SettingsItem), key As String, value As Integer)
        Dim found As SettingsItem = items.Find(Function(x) x.Key = key)
        If found Is Nothing Then
            items.Add(New SettingsItem With {.Key = key, .Value = value})
        Else
            found.Value = value
        End If
    End Sub

    Public Sub XmlSerialize(fileName As String)
        Directory.CreateDirectory(Path.GetDirectoryName(fileName))
        Using writer As New StreamWriter(fileName)
            Dim serializer As New XmlSerializer(GetType(ClsSettings))
            serializer.Serialize(writer, Me)
        End Using
    End Sub

    Public Shared Function XmlDeserialize(fileName As String) As ClsSettings
        Using reader As New StreamReader(fileName)
            Dim serializer As New XmlSerializer(GetType(ClsSettings))
            Return CType(serializer.Deserialize(reader), ClsSettings)
        End Using
    End Function

End Class
