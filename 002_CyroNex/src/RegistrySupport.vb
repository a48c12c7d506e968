' Thin wrappers around Microsoft.Win32 registry calls that catch every exception and turn it into
' a fallback result instead of letting it propagate. Callers open a key under LocalMachine or
' CurrentUser, pass it to the read, write, delete and sub-key helpers, then release it with
' CloseRegKey. Failures come back as Nothing for keys and strings, False for writes and deletes,
' and 15 for integer reads, so callers must check these values.
Imports Microsoft.Win32

Module RegistrySupport

    Public Function OpenLocalMachineRegKey(ByVal RegPath As String, ByVal Writable As Boolean) As RegistryKey
        Dim RegKey As RegistryKey
        Try
            ' OpenSubKey returns Nothing for a path that does not exist, and a denied or malformed
            ' path is caught, so both cases reach the caller as Nothing.
            RegKey = Registry.LocalMachine.OpenSubKey(RegPath, Writable)
        Catch ex As Exception
            RegKey = Nothing
        End Try
        Return RegKey
    End Function

    Public Function OpenCurrentUserReg(ByVal RegPath As String, ByVal Writable As Boolean) As RegistryKey
        Dim RegKey As RegistryKey
        Try
            RegKey = Registry.CurrentUser.OpenSubKey(RegPath, Writable)
        Catch ex As Exception
            RegKey = Nothing
        End Try
        Return RegKey
    End Function

    Public Function GetKeyValue(ByRef Reg As RegistryKey, ByVal KeyName As String) As String
        Dim KeyValue As String
        Try
            ' A missing value makes GetValue return Nothing, and calling ToString on that throws,
            ' so missing values also end up as Nothing.
            KeyValue = Reg.GetValue(KeyName).ToString()
        Catch ex As Exception
            KeyValue = Nothing
        End Try
        Return KeyValue
    End Function

    Public Function GetIntKeyValue(ByRef Reg As RegistryKey, ByVal KeyName As String) As Integer
        Dim KeyValue As Integer
        Try
            ' A missing value gives Nothing, which CInt turns into 0. Only a Nothing key or an
            ' unconvertible value such as "abc" falls through to 15.
            KeyValue = CInt(Reg.GetValue(KeyName))
        Catch ex As Exception
            KeyValue = 15
        End Try
        Return KeyValue
    End Function

    Public Function SetKeyValue(ByRef Reg As RegistryKey, ByVal ValueName As String, ByVal ValueValue As Object, ByVal ValueType As RegistryValueKind) As Boolean
        Dim Success As Boolean
        Try
            Reg.SetValue(ValueName, ValueValue, ValueType)
            Success = True
        Catch ex As Exception
            Success = False
        End Try
        Return Success
    End Function

    Public Function DeleteKeyValue(ByRef Reg As RegistryKey, ByVal ValueName As String) As Boolean
        Dim Success As Boolean
        Try
            Reg.DeleteValue(ValueName)
            Success = True
        Catch ex As Exception
            Success = False
        End Try
        Return Success
    End Function

    Public Function OpenSubKey(ByRef ParentReg As RegistryKey, ByVal ChildRegKeyName As String, Optional ByVal Writable As Boolean = False) As RegistryKey
        Dim RegKey As RegistryKey
        Try
            RegKey = ParentReg.OpenSubKey(ChildRegKeyName, Writable)
        Catch ex As Exception
            RegKey = Nothing
        End Try
        Return RegKey
    End Function

    Public Function CreateSubKey(ByRef ParentReg As RegistryKey, ByVal ChildRegKeyName As String) As RegistryKey
        Dim RegKey As RegistryKey
        Try
            RegKey = ParentReg.CreateSubKey(ChildRegKeyName)
        Catch ex As Exception
            RegKey = Nothing
        End Try
        Return RegKey
    End Function

    Public Function DeleteSubKeyTree(ByRef ParentReg As RegistryKey, ByVal SubKeyName As String) As Boolean
        Dim Success As Boolean
        Try
            ' A Nothing parent returns False directly rather than going through the exception
            ' handler.
            If ParentReg Is Nothing Then
                Return False
            End If
            ' This removes the key together with all of its descendants. A missing sub-key throws
            ' and yields False.
            ParentReg.DeleteSubKeyTree(SubKeyName)
            Success = True
        Catch ex As Exception
            Success = False
        End Try
        Return Success
    End Function

    Public Sub CloseRegKey(ByVal RegKey As RegistryKey)
        Try
            If RegKey IsNot Nothing Then
                RegKey.Close()
            End If
        Catch ex As Exception
            RegKey = Nothing
        End Try
    End Sub

End Module
