Imports System.IO
Imports Microsoft.Win32

Module RegistrySupport

#Region "Registry Support function"

    ''' <summary>
    ''' Opens a specific key in the system local machine
    ''' </summary>
    ''' <param name="RegPath">Path of the Reg Key</param>
    ''' <param name="Writable">Permission of modifiy the reg key</param>
    ''' <returns>Returns RegistryKey object</returns>
    Public Function OpenLocalMachineRegKey(ByVal RegPath As String, ByVal Writable As Boolean) As Microsoft.Win32.RegistryKey
        Try
            ' Nothing is returned both for a missing key and for an access failure, so callers
            ' cannot tell them apart.
            Return Microsoft.Win32.Registry.LocalMachine.OpenSubKey(RegPath, Writable)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Opens a specific key in the current user registry
    ''' </summary>
    ''' <param name="RegPath">Path of the Reg Key</param>
    ''' <param name="Writable">Permission of modifiy the reg key</param>
    ''' <returns>Returns RegistryKey object</returns>
    Public Function OpenCurrentUserReg(ByVal RegPath As String, ByVal Writable As Boolean) As Microsoft.Win32.RegistryKey
        Try
            ' Nothing covers both a missing key and an access failure. A writable open can fail
            ' where a read-only open would succeed.
            Return Microsoft.Win32.Registry.CurrentUser.OpenSubKey(RegPath, Writable)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Get Value of the reg key 
    ''' </summary>
    ''' <param name="Reg">RegistryKey object</param>
    ''' <param name="KeyName">Name of the key</param>
    ''' <returns>Returns the value in the reg key</returns>
    Public Function GetKeyValue(ByRef Reg As Microsoft.Win32.RegistryKey, ByVal KeyName As String) As String
        Try
            ' A missing value makes ToString throw, which yields Nothing. Non-string values are
            ' converted, so a DWORD 1 becomes "1".
            Return Reg.GetValue(KeyName).ToString()
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Function GetIntKeyValue(ByRef Reg As Microsoft.Win32.RegistryKey, ByVal KeyName As String) As Integer
        Try
            ' A missing value yields 0, because converting Nothing to Integer gives 0. 15 is
            ' returned only when the conversion throws, for example on a non-numeric string.
            Return CType(Reg.GetValue(KeyName), Integer)
        Catch ex As Exception
            Return 15
        End Try
    End Function

    ''' <summary>
    ''' Sets reg key values
    ''' </summary>
    ''' <param name="Reg">RegistryKey object</param>
    ''' <param name="ValueName"> KeyName</param>
    ''' <param name="ValueValue">KeyValue</param>
    ''' <param name="ValueType">KeyType</param>
    ''' <returns>  If succeful Returns true ; else false </returns>
    Public Function SetKeyValue(ByRef Reg As Microsoft.Win32.RegistryKey, ByVal ValueName As String, ByVal ValueValue As Object, ByVal ValueType As Microsoft.Win32.RegistryValueKind) As Boolean
        Try
            ' This returns False when the key was opened read-only or the value does not fit the
            ' given kind.
            Reg.SetValue(ValueName, ValueValue, ValueType)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function DeleteKeyValue(ByRef Reg As Microsoft.Win32.RegistryKey, ByVal ValueName As String) As Boolean
        Try
            ' A missing value name throws, so False is returned.
            Reg.DeleteValue(ValueName)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function OpenSubKey(ByRef ParentReg As Microsoft.Win32.RegistryKey, ByVal ChildRegKeyName As String, Optional ByVal Writable As Boolean = False) As Microsoft.Win32.RegistryKey
        Try
            ' The key opens read-only unless Writable is passed.
            Return ParentReg.OpenSubKey(ChildRegKeyName, Writable)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function CreateSubKey(ByRef ParentReg As Microsoft.Win32.RegistryKey, ByVal ChildRegKeyName As String) As Microsoft.Win32.RegistryKey
        Try
            ' This opens the subkey if it exists and creates it otherwise. The parent must be
            ' writable.
            Return ParentReg.CreateSubKey(ChildRegKeyName)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Delete a sub key by its becking name
    ''' </summary>
    ''' <param name="ParentReg">Parent reg that the child is its 
    ''' </param>
    ''' <param name="SubKeyName">Sub key name</param>
    Public Function DeleteSubKeyTree(ByRef ParentReg As Microsoft.Win32.RegistryKey, ByVal SubKeyName As String) As Boolean
        Try
            ' A missing subkey throws inside DeleteSubKeyTree and is reported as False.
            If (ParentReg Is Nothing) Then
                Return False
            Else
                ParentReg.DeleteSubKeyTree(SubKeyName)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RegKey is passed ByVal, so setting it to Nothing in the Catch does not clear the caller's
    ''' variable.
    ''' </summary>
    Public Sub CloseRegKey(ByVal RegKey As Microsoft.Win32.RegistryKey)
        Try
            If RegKey IsNot Nothing Then
                RegKey.Close()
            End If
        Catch ex As Exception
            RegKey = Nothing
        End Try
    End Sub
#End Region

End Module
