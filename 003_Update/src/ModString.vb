''' <summary>
''' Builds the comma-separated request line from product, major version, from-version, to-version
''' and user number in that order, without escaping commas inside fields.
''' </summary>
Module ModString

    Public Function GetSendString(ByVal szProductName As String, ByVal szMajorVersion As String, ByVal szVersionFrom As String _
                                                     , ByVal szVersionTo As String, ByVal szUserNo As String)


        'サーバーに送る文字列を作成
        GetSendString = szProductName + "," + _
                        szMajorVersion + "," + szVersionFrom + "," + szVersionTo + "," + szUserNo

    End Function

End Module
