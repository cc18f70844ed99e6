''' <summary>
''' Checks that the type the plugin reports as ConfigType survives an XmlSerializer round trip, as
''' the Host saves and restores it, and that a new instance holds the defaults 300 and 1.
''' </summary>
Public Class SettingsTests

    <Fact>
    Public Sub ConfigTypeRoundTripsThroughXmlAndDefaultsWhenUnset()
        Dim type As Type = New RandomQuote.Plugin().ConfigType
        Dim serializer As New Xml.Serialization.XmlSerializer(type)
        Dim saved As New IO.StringWriter
        serializer.Serialize(saved, New RandomQuote.MySettings With {.RefreshTime = 45, .MinimumScore = -3})
        Dim restored As RandomQuote.MySettings = serializer.Deserialize(New IO.StringReader(saved.ToString()))
        Assert.Equal(45, restored.RefreshTime)
        Assert.Equal(-3, restored.MinimumScore)

        ' Builds the settings the same way the Host does when no saved file exists.
        Dim unset As RandomQuote.MySettings = Activator.CreateInstance(type)
        Assert.Equal(300, unset.RefreshTime)
        Assert.Equal(1, unset.MinimumScore)
    End Sub

End Class
