''' <summary>
''' Shared state: Main's product code and the all-users flag for data folders.
''' </summary>
Module ModVariable

    Public szgProductType As String = ""
    Public bgAllUser As Boolean = True

End Module
