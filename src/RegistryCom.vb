''' <summary>
''' Reads, writes and deletes string values under
''' HKEY_CURRENT_USER\Software\&lt;company&gt;\&lt;app&gt;\&lt;subkey&gt;, with the company and app
''' parts fixed by the constructor. Each call builds the path again and opens and disposes its own
''' key, so no handle is kept between calls. Writing and value deletion create the key when it is
''' absent. Reading opens the key read-only and falls back to the caller's default. Errors pass
''' unchanged to the caller.
''' </summary>
Public Class RegistryCom

    Private _CompanyKey As String               'Registry会社KEY設定用
    Private _AppKey As String                   'Registryアプリキー設定用

    Public Sub New(ByVal pCompanyKey As String, ByVal pAppKey As String)

        _CompanyKey = pCompanyKey
        _AppKey = pAppKey

    End Sub

    '-----------------------------------------------------------------------------
    ' レジストリ処理
    '-----------------------------------------------------------------------------
    '************************************************************************
    '機能    : レジストリへ書き込む
    '
    '返り値  : N/A
    '************************************************************************
    Public Sub SaveCurrentUserRegistry(ByVal pSubKey As String, ByVal pValueName As String, ByVal pValue As String)
        Try
            Using regkeyHKCU As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" + _CompanyKey + "\" + _AppKey + "\" + pSubKey)
                '文字列を書き込む
                regkeyHKCU.SetValue(pValueName, pValue)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub
    '************************************************************************
    '機能    : レジストリから読み込む
    '
    '返り値  : String 読込結果
    '************************************************************************
    Public Function GetCurrentUserRegistry(ByVal pSubKey As String, ByVal pValueName As String, ByVal pValueDefault As String) As String
        Dim ret As String = pValueDefault
        Try
            Using regkeyHKCU As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\" + _CompanyKey + "\" + _AppKey + "\" + pSubKey, False)

                ' A missing key comes back as Nothing rather than as an error, so the caller's
                ' default is returned.
                If regkeyHKCU Is Nothing = False Then
                    ' GetValue returns the default when the value name is absent, and ToString
                    ' turns other registry kinds, such as DWORD, into text.
                    Dim obj As Object = regkeyHKCU.GetValue(pValueName, pValueDefault)
                    ret = If(obj Is Nothing = False, obj.ToString, pValueDefault)
                End If

            End Using
        Catch ex As Exception
            Throw
        End Try
        Return ret
    End Function
    Public Sub DeleteCurrentUserRegistry(ByVal pSubKey As String, ByVal pValueName As String)
        Try
            ' CreateSubKey makes the key when it is missing, so deleting a value does not fail on
            ' an absent key. The False argument to DeleteValue also ignores an absent value name.
            Using regkeyHKCU As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\" + _CompanyKey + "\" + _AppKey + "\" + pSubKey)
                '値を削除する
                regkeyHKCU.DeleteValue(pValueName, False)
            End Using
        Catch ex As Exception
            Throw
        End Try
    End Sub
    Public Sub RemoveCurrentUserRegistryKey(ByVal pSubKey As String)
        Dim folder As String = "Software\" + _CompanyKey + "\" + _AppKey + "\" + pSubKey
        Try
            ' Removes the key together with all its values and child keys. False suppresses the
            ' error when the key does not exist.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(folder, False)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
End Class
