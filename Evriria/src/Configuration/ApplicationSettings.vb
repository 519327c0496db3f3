Imports System.Xml

Namespace Configuration

    ''' <summary>
    ''' The program's named settings. Each is asked for with its default, which it keeps until
    ''' a value is set or imported; Import and Export read and write the per-user settings file.
    ''' </summary>
    Public NotInheritable Class ApplicationSettings

        Private Shared _sharedInstance As New ApplicationSettings
        Private ReadOnly _settings As New Dictionary(Of String, ApplicationSetting)(StringComparer.OrdinalIgnoreCase)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property SharedInstance() As ApplicationSettings
            Get
                Return _sharedInstance
            End Get
        End Property

        ''' <summary>The setting of that name, made with the default the first time it is asked for.</summary>
        Public Shared ReadOnly Property SharedInstance(ByVal name As String, Optional ByVal defaultValue As String = "") As ApplicationSetting
            Get
                Return _sharedInstance.Item(name, defaultValue)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String, Optional ByVal defaultValue As String = "") As ApplicationSetting
            Get
                Dim setting As ApplicationSetting = Nothing
                If Not _settings.TryGetValue(name, setting) Then
                    setting = New ApplicationSetting(name, defaultValue)
                    _settings.Add(name, setting)
                End If
                Return setting
            End Get
        End Property

        ''' <summary>
        ''' Reads the settings saved in the file, when there is one. Only the settings of the
        ''' given section are read ("" for those saved with no section).
        ''' </summary>
        Public Sub Import(ByVal path As String, ByVal section As String)
            If Not IO.File.Exists(path) Then Return
            Dim document As New XmlDocument
            document.Load(path)
            For Each node As XmlElement In document.DocumentElement.SelectNodes("setting")
                If node.GetAttribute("section") = section Then Item(node.GetAttribute("name")).Value = node.GetAttribute("value")
            Next
        End Sub

        Public Sub Export(ByVal path As String)
            Using writer As New XmlTextWriter(path, System.Text.Encoding.UTF8)
                writer.Formatting = Formatting.Indented
                writer.WriteStartElement("settings")
                For Each setting As ApplicationSetting In _settings.Values
                    writer.WriteStartElement("setting")
                    writer.WriteAttributeString("name", setting.Name)
                    writer.WriteAttributeString("value", setting.Value)
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            End Using
        End Sub

    End Class

    Public Class ApplicationSetting
        Private ReadOnly _name As String
        Private _value As String

        Friend Sub New(ByVal name As String, ByVal value As String)
            _name = name
            _value = value
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property

        Public Property Value() As String
            Get
                Return _value
            End Get
            Set(ByVal value As String)
                _value = value
            End Set
        End Property
    End Class

End Namespace
