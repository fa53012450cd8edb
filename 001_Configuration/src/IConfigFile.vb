''' <summary>
'''     Config file interface
''' </summary>
Public Interface IConfigFile

    ''' <summary>
    '''     Full config file path
    ''' </summary>    
    ReadOnly Property FilePath() As String


    ''' <summary>
    '''     Retrieve true if file exist
    ''' </summary>
    ReadOnly Property FileExist() As Boolean

    ''' <summary>
    ''' Each reader looks up one value by section and key, and its [default] argument has the same
    ''' type as its result.
    ''' </summary>
    Function GetString(ByVal section As String, ByVal key As String, ByVal [default] As String) As String
    Function GetInteger(ByVal section As String, ByVal key As String, ByVal [default] As Integer) As Integer
    Function GetBoolean(ByVal section As String, ByVal key As String, ByVal [default] As Boolean) As Boolean

    ''' <summary>
    ''' The writers mirror the three readers type for type and report their outcome as a Boolean.
    ''' </summary>
    Function WriteString(ByVal section As String, ByVal key As String, ByVal value As String) As Boolean
    Function WriteInteger(ByVal section As String, ByVal key As String, ByVal value As Integer) As Boolean
    Function WriteBoolean(ByVal section As String, ByVal key As String, ByVal value As Boolean) As Boolean

    ''' <summary>
    ''' Deletion works at three scopes: one section, one key within a section, or the whole file.
    ''' </summary>
    Function DeleteSection(ByVal section As String) As Boolean
    Function DeleteKey(ByVal section As String, ByVal key As String) As Boolean
    Function DeleteAll() As Boolean

    ''' <summary>
    ''' Every listing, from section names up to the whole content, comes back as a ConfigList.
    ''' </summary>
    Function GetSectionNames() As ConfigList
    Function GetKeyNames(ByVal section As String) As ConfigList
    Function GetSection(ByVal section As String) As ConfigList
    Function GetAll() As ConfigList

    ''' <summary>
    ''' WriteAll takes the same ConfigList type that GetAll returns, so a full read can be written
    ''' back, with clearFile passed alongside.
    ''' </summary>
    Function WriteAll(ByVal configList As ConfigList, ByVal clearFile As Boolean) As Boolean
End Interface
