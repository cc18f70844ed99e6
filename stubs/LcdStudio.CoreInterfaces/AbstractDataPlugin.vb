'Stand-in for the LCD Studio host's SDK: the base class of a data plugin, with only the members
'that the plugin overrides or calls.
Public MustInherit Class AbstractDataPlugin

    'the settings object of type ConfigType that the host creates or restores and hands in
    Protected _settings As Object

    Public Property Settings() As Object
        Get
            Return _settings
        End Get
        Set(ByVal value As Object)
            _settings = value
        End Set
    End Property

    'the group the plugin's variables are registered in
    Public ReadOnly Property Group() As String
        Get
            Return Me.GetType().Namespace
        End Get
    End Property

    'how often the host calls UpdateData (ms)
    Public Property UpdateInterval() As Integer

    Public MustOverride ReadOnly Property Serializable() As Boolean
    Public MustOverride ReadOnly Property ConfigType() As System.Type
    Public MustOverride ReadOnly Property ConfigPanel() As System.Windows.Forms.Control
    Public MustOverride Sub RegisterData(ByVal ds As IDataService)
    Public MustOverride Sub UpdateData(ByVal ds As IDataService)

End Class
