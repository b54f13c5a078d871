''' <summary>
''' Loads the product's INI file into shared settings. initializeConnectionObject must run before
''' getLocalData, which looks up "section:key", such as LOCAL:DBNAME.
''' </summary>
Public Module modApplicationPropertyInit_dotNet
    Dim settings As IConfiguration

    Public Sub InitApplicationPrep(prdname As String)
        Environment.CurrentDirectory = AppContext.BaseDirectory
    End Sub

    Public Sub initializeConnectionObject(prdname As String)
        settings = New ConfigurationBuilder().AddIniFile(prdname & ".ini").Build()
    End Sub

    Public Function getLocalData(key As String, section As String) As String
        Return settings(section & ":" & key)
    End Function
End Module
