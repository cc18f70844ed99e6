'Stand-in for the LCD Studio host's SDK: the host's variable store as a plugin sees it.
Public Interface IDataService
    Sub RegisterVariable(ByVal group As Object, ByVal id As String, ByVal path As String)
    Sub SetValue(ByVal id As String, ByVal value As Object)
End Interface
