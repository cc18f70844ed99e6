Public Class MySettings
    Private _RefreshTime As Integer 'refresh interval (sec)

    Private _MinimumScore As Integer = 1

    Public Property RefreshTime() As Integer
        Get
            'use the default when no value is set
            If (_RefreshTime = Nothing) Then
                Return 300
            Else
                Return _RefreshTime
            End If
        End Get
        Set(ByVal value As Integer)
            'make sure the value is positive
            If value < 1 Then
                value = 1
            End If

            _RefreshTime = value
        End Set
    End Property

    ''' <summary>
    ''' Not clamped. At 0 or below every parsed quote qualifies, and the fetch URL drops its "1"
    ''' suffix.
    ''' </summary>
    Public Property MinimumScore() As Integer
        Get
            Return _MinimumScore
        End Get
        Set(ByVal value As Integer)
            _MinimumScore = value
        End Set
    End Property

End Class

Public Class Plugin
    Inherits LcdStudio.CoreInterfaces.AbstractDataPlugin

    'LCD studio creates an instance of the data plugin and uses the interface to:
    'set the settings/settings class/settings panel
    'register variables
    'put variables and objects in designer plugins

    'to store data permanently you need to serialize the setting to the config instance 

    'Properties you need to implement:
    'Serializable - make sure you return True
    'ConfigType - return the type of the class for the settings. The class can be different from the settings panel. You could for example have settings for a password but not display the password in the configuration panel. Initialy, it is safer to use the same class.
    'ConfigPanel - You just return a new instance of a control, usualy a control defined in the designer.

    'Methods you need to implement:
    'RegisterData - Change LCD Studio, Setting variable and Screens
    'UpdateData - usualy just need to update the LCD Studio Settings Variables and Screens

    Public Structure QuoteStruc
        Dim ID As Integer 'quote ID
        Dim Score As Integer 'score
        Dim Text As String 'quote 
    End Structure

    ''' <summary>
    ''' Starting negative makes the first UpdateData call fetch at once instead of waiting a full
    ''' interval.
    ''' </summary>
    Private secondcount As Integer = -99

#Region "setup"
    Public Overrides ReadOnly Property Serializable() As Boolean
        Get
            Return True ' This data plugin is serializable
        End Get
    End Property

    Public Overrides ReadOnly Property ConfigType() As System.Type
        Get
            'return the type of class used to add configuration 
            'The class can be different from the setting panel 
            'used for specific purposes (e.g. when you want to show/set
            'some properites in the panel but you want to set
            'other properites somewhere else such as a license key)

            Return GetType(MySettings)
        End Get
    End Property

    ''' <summary>
    ''' The panel gets the plugin's own settings object, so its edits change the live settings in
    ''' place.
    ''' </summary>
    Public Overrides ReadOnly Property ConfigPanel() As System.Windows.Forms.Control
        Get
            'return a new instance of the user control used as
            'the param settings panel
            Return New UserControl1(_settings)
        End Get
    End Property
#End Region

    Public Overrides Sub RegisterData(ByVal ds As LcdStudio.CoreInterfaces.IDataService)
        'You are supposed to use this function to add
        'variables and data into LCDStudio core

        'this is where you register the variables
        'your name  - Variable name - Value 
        'you need to specify a unique identifer. the easiest way is [name of your plugin].variablename
        'the group is used for organizing the variables. 
        '    It is a special group defined by the PluginGroup class
        '    You can use a string for your own groups

        'register the variable, the first parameter "Group" is defined in the abstract class
        ds.RegisterVariable(Group, "RandomQuote.QuoteID", "RandomQuote\QuoteID")
        ds.RegisterVariable(Group, "RandomQuote.QuoteScore", "RandomQuote\QuoteScore")
        ds.RegisterVariable(Group, "RandomQuote.QuoteText", "RandomQuote\QuoteText")

        'register settings variables
        ds.RegisterVariable(Group, "RandomQuote.Settings.RefreshTime", "RandomQuote\Settings\RefreshTime")
        ds.RegisterVariable(Group, "RandomQuote.Settings.MinimumScore", "RandomQuote\Settings\MinimumScore")

        'sets the update interval in miliseconds
        UpdateInterval = 1000
    End Sub

    Public Overrides Sub UpdateData(ByVal ds As LcdStudio.CoreInterfaces.IDataService)
        Dim settings As MySettings = _settings
        'called every UpdateInterval

        'set the displayed value of the setting variables.
        'we create them in RegisterData and
        'update them here
        ds.SetValue("RandomQuote.Settings.RefreshTime", settings.RefreshTime)
        ' The settings are pushed on every call, so edits in the panel show within about a second.
        ds.SetValue("RandomQuote.Settings.MinimumScore", settings.MinimumScore)

        'if enough time has passed get random quote.
        secondcount += 1

        ' UpdateData runs every 1000 ms, so this counts seconds. With RefreshTime 300, a fetch
        ' happens on every 300th call.
        If secondcount >= settings.RefreshTime Or secondcount < 0 Then
            'reset counter
            secondcount = 0

            'store local copy
            Dim bestquote As QuoteStruc
            ' Structures start zeroed, so bestquote begins with ID 0, Score 0 and Text Nothing.
            Dim qs As QuoteStruc

            'create url with required score
            Dim content As String = ReadURL("http://www.bash.org/?random" & IIf(settings.MinimumScore > 0, "1", ""))

            'find quotes
            Dim StartPos As Integer = 0
            Dim EndPos As Integer = 0
            Dim ValueLength As Integer = 0

            Dim SearchString As String
            Dim sQuoteArray() As QuoteStruc
            Dim sQuoteCount As Integer = 0

            'find the start of a quote
            StartPos = content.IndexOf("<p class=""quote"">")

            ' If ReadURL failed it returned "", so the loop is skipped and the fallback below
            ' shows bestquote's zero values.
            Do While StartPos <> -1
                'adjust string
                content = content.Substring(StartPos)

                'parse the meta
                SearchString = content.Substring(0, content.IndexOf("</p>"))

                'read ID
                qs.ID = CInt(SearchString.Substring(SearchString.IndexOf("<b>#") + "<b>#".Length, _
                                    SearchString.IndexOf("</b>", SearchString.IndexOf("<b>#")) - _
                                    SearchString.IndexOf("<b>#") - "<b>#".Length))

                'read score
                'note: this excludes negative scores
                qs.Score = CInt(SearchString.Substring(SearchString.IndexOf("+</a>(") + "+</a>(".Length, _
                                    SearchString.IndexOf(")<a href=", SearchString.IndexOf("+</a>(")) - _
                                    SearchString.IndexOf("+</a>(") - "+</a>(".Length))

                'read quote text
                content = content.Substring(content.IndexOf("</p>") + "</p>".Length)
                ' This assumes the text paragraph starts right after the meta paragraph's </p>.
                ' Only its opening tag length is skipped.
                SearchString = content.Substring("<p class=""qt"">".Length, content.IndexOf("</p>") - "<p class=""qt"">".Length)

                qs.Text = System.Web.HttpUtility.HtmlDecode(SearchString)
                ' This runs after decoding, so a <br /> that was entity-encoded in the markup is
                ' removed as well.
                qs.Text = qs.Text.Replace("<br />", "")

                'first make sure it meets the minimum score
                If qs.Score >= settings.MinimumScore Then
                    'add it to the list of possibilities
                    sQuoteCount += 1

                    ' The array is 1-based and index 0 is never filled. It grows by one slot per
                    ' qualifying quote.
                    ReDim Preserve sQuoteArray(sQuoteCount)
                    sQuoteArray(sQuoteCount) = qs
                End If

                'find the highest scoring quote
                If qs.Score > bestquote.Score Then
                    'that is higher than the one in memory
                    bestquote = qs
                End If

                'find the start of a quote
                StartPos = content.IndexOf("<p class=""quote"">")

            Loop

            'pick a random one
            If sQuoteCount > 0 Then
                ' Int(n * Rnd() + 1) gives 1..n, which matches the 1-based array. For example, n =
                ' 3 and Rnd 0.7 give Int(3.1) = 3.
                Dim i As Integer = Microsoft.VisualBasic.Int((sQuoteCount * Rnd()) + 1)
                ds.SetValue("RandomQuote.QuoteID", sQuoteArray(i).ID)
                ds.SetValue("RandomQuote.QuoteScore", sQuoteArray(i).Score)
                ds.SetValue("RandomQuote.QuoteText", sQuoteArray(i).Text)
            Else
                ' Reached when no quote met MinimumScore. The strict > above keeps the earliest of
                ' equally scored quotes. If no quote scored above 0, the zero defaults are shown.
                ds.SetValue("RandomQuote.QuoteID", bestquote.ID)
                ds.SetValue("RandomQuote.QuoteScore", bestquote.Score)
                ds.SetValue("RandomQuote.QuoteText", bestquote.Text)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Any failure in the request or read returns "" instead of throwing, so UpdateData always
    ''' finishes.
    ''' </summary>
    Function ReadURL(ByVal strLocation As String) As String
        Try
            'this is all .Net code
            Dim strPage As String
            Dim myUri As New Uri(strLocation)
            Dim myWebRequest As System.Net.WebRequest
            myWebRequest = System.Net.WebRequest.Create(myUri)

            Dim myWebResponse As System.Net.WebResponse
            myWebResponse = myWebRequest.GetResponse()
            Using myWebResponse
                Dim ReceiveStream As System.IO.Stream
                ReceiveStream = myWebResponse.GetResponseStream()

                Dim sr As New System.IO.StreamReader(ReceiveStream)

                strPage = sr.ReadToEnd
                ' The reader is closed before the stream and the response it reads from.
                sr.Close()
                ReceiveStream.Close()
                myWebResponse.Close()

                Return strPage
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Class
