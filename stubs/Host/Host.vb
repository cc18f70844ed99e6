'Stand-in for the LCD Studio host program: loads a data plugin, hands it its settings, registers its
'variables, shows its settings panel, calls UpdateData on a timer and saves the settings on close.
'Every value that changes is printed as "id = value".
Public Class Host
    Inherits Form
    Implements IDataService

    Private ReadOnly values As New Dictionary(Of String, Object)

    Public Sub RegisterVariable(ByVal group As Object, ByVal id As String, ByVal path As String) Implements IDataService.RegisterVariable
        Console.WriteLine("registered {0} ({1}) in {2}", id, path, group)
    End Sub

    Public Sub SetValue(ByVal id As String, ByVal value As Object) Implements IDataService.SetValue
        If values.ContainsKey(id) AndAlso Object.Equals(values(id), value) Then Return
        values(id) = value
        Console.WriteLine("{0} = {1}", id, value)
    End Sub

    Shared Sub Main(ByVal args As String())
        Dim pluginType As Type = Reflection.Assembly.LoadFrom(args(0)).GetTypes().First( _
            Function(t) t.IsSubclassOf(GetType(AbstractDataPlugin)) AndAlso Not t.IsAbstract)
        Dim plugin As AbstractDataPlugin = Activator.CreateInstance(pluginType)

        'the settings saved by an earlier run, else new ones
        Dim file As String = pluginType.FullName & ".xml"
        Dim serializer As New Xml.Serialization.XmlSerializer(plugin.ConfigType)
        If IO.File.Exists(file) Then
            Using reader As IO.Stream = IO.File.OpenRead(file)
                plugin.Settings = serializer.Deserialize(reader)
            End Using
        Else
            plugin.Settings = Activator.CreateInstance(plugin.ConfigType)
        End If

        Dim window As New Host With {.Text = pluginType.FullName}
        plugin.RegisterData(window)
        window.Controls.Add(plugin.ConfigPanel)

        Dim timer As New Timer With {.Interval = plugin.UpdateInterval}
        AddHandler timer.Tick, Sub() plugin.UpdateData(window)
        timer.Start()
        Application.Run(window)

        If plugin.Serializable Then
            Using writer As IO.Stream = IO.File.Create(file)
                serializer.Serialize(writer, plugin.Settings)
            End Using
        End If
    End Sub
End Class
