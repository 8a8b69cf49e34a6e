Module ModVariable

    ''' <summary>
    ''' Saved to AllUser.ini as "True" or "False".
    ''' </summary>
    Public bgAllUser As Boolean = False         ' All User の場合 True とする

    ''' <summary>
    ''' Must hold a known product code before the registry checks run.
    ''' </summary>
    Public szgProductType As String = ""

End Module
