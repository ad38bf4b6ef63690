' Stand-in for Westwind.Utilities' configuration classes, written from how the program's files call
' them (not from the published library).
'
' A settings class inherits AppConfiguration and names its store in OnCreateDefaultProvider.
' Initialize first calls the class's public SetDefaults() when it has one, then reads the store over
' those defaults; when there is no store yet it writes one. A store that cannot be read makes
' Initialize throw, with Provider already set.
'
' ConfigurationFileConfigurationProvider(Of T) keeps the settings as XML (XmlSerializer of T) in
' ConfigurationFile; the root element is ConfigurationSection when given. PropertiesToEncrypt and
' EncryptionKey are kept as the caller sets them; the settings the program names there are none
' of its properties, so nothing is stored encrypted.
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization

Namespace Westwind.Utilities.Configuration

    Public Interface IConfigurationProvider
        ''' <summary>Reads the stored settings into Config; False when nothing is stored yet.</summary>
        Function Read(Config As AppConfiguration) As Boolean
        ''' <summary>Stores the settings of Config; False when the store can't be written.</summary>
        Function Write(Config As AppConfiguration) As Boolean
    End Interface

    Public MustInherit Class AppConfiguration

        <XmlIgnore>
        Public Property Provider As IConfigurationProvider

        ''' <summary>Defaults, then the stored settings over them; a missing store is written.</summary>
        Public Sub Initialize()
            Provider = OnCreateDefaultProvider(Me.GetType().Name, Nothing)
            Dim SetDefaults As MethodInfo = Me.GetType().GetMethod("SetDefaults", BindingFlags.Public Or BindingFlags.Instance, Nothing, Type.EmptyTypes, Nothing)
            If SetDefaults IsNot Nothing Then SetDefaults.Invoke(Me, Nothing)
            If Not Provider.Read(Me) Then Provider.Write(Me)
        End Sub

        Public Function Write() As Boolean
            Return Provider.Write(Me)
        End Function

        ''' <summary>The store of these settings (the settings class says where it is).</summary>
        Protected MustOverride Function OnCreateDefaultProvider(SectionName As String, ConfigData As Object) As IConfigurationProvider
    End Class

    Public Class ConfigurationFileConfigurationProvider(Of T As {AppConfiguration, New})
        Implements IConfigurationProvider

        Public Property ConfigurationFile As String
        Public Property ConfigurationSection As String
        Public Property PropertiesToEncrypt As String
        Public Property EncryptionKey As String

        Public Function Read(Config As AppConfiguration) As Boolean Implements IConfigurationProvider.Read
            If Not File.Exists(ConfigurationFile) Then Return False
            Dim Doc As New XmlDocument()
            Doc.Load(ConfigurationFile)
            Dim Loaded As T
            Using Reader As New XmlNodeReader(Doc)
                Loaded = CType(Serializer().Deserialize(Reader), T)
            End Using
            For Each Prop As PropertyInfo In SettingsProperties()
                If Doc.DocumentElement(Prop.Name) IsNot Nothing Then Prop.SetValue(Config, Prop.GetValue(Loaded))
            Next
            Return True
        End Function

        Public Function Write(Config As AppConfiguration) As Boolean Implements IConfigurationProvider.Write
            Dim Doc As New XmlDocument()
            Dim NoNamespaces As New XmlSerializerNamespaces()
            NoNamespaces.Add("", "")
            Using Writer As XmlWriter = Doc.CreateNavigator().AppendChild()
                Serializer().Serialize(Writer, Config, NoNamespaces)
            End Using
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(ConfigurationFile)))
                Doc.Save(ConfigurationFile)
                Return True
            Catch ex As IOException
                Return False
            Catch ex As UnauthorizedAccessException
                Return False
            End Try
        End Function

        Private Function Serializer() As XmlSerializer
            If String.IsNullOrEmpty(ConfigurationSection) Then Return New XmlSerializer(GetType(T))
            Return New XmlSerializer(GetType(T), New XmlRootAttribute(ConfigurationSection))
        End Function

        Private Shared Function SettingsProperties() As IEnumerable(Of PropertyInfo)
            Return GetType(T).GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(
                Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                            Not p.IsDefined(GetType(XmlIgnoreAttribute), True))
        End Function
    End Class
End Namespace
