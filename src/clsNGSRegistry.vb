' Wraps Microsoft.Win32 registry access behind integer root codes and builds file-type
' associations on top of it. Each public helper resolves the root through GetRegKey, opens or
' creates the subkey, does one operation and closes the subkey. Most failures are caught and come
' back as False, an empty string or a one-element array instead of an exception. CreateValue calls
' DoesRegKeyExist and CreateRegKey before it writes. RegFileType and UnregFileType build the
' extension and ProgID keys with these helpers, then call SHChangeNotify so the shell reloads
' associations.
Imports Microsoft.Win32
Imports System.Runtime.InteropServices

Module clsNGSRegistry

    Public Const coRegPathRun As String = "Software\Microsoft\Windows\CurrentVersion\Run"
    ''' <summary>
    ''' Event id passed to SHChangeNotify, telling the shell that file associations changed so it
    ''' refreshes them and their icons.
    ''' </summary>
    Public Const SHCNE_ASSOCCHANGED As Integer = &H8000000

    ' Refresh all icons in the system's ShellEx
    Public Const SHCNF_FLUSH As Short = &H1000S

    ''' <summary>
    ''' Code 0 is classes root, 1 current config, 2 current user, 3 DynData, 5 performance data and
    ''' 6 users. Code 4 and every other value, negatives included, fall through to local machine.
    ''' The file-type routines below always pass 0.
    ''' </summary>
    Private Function GetRegKey(ByVal lngRoot As Integer) As RegistryKey
        Select Case lngRoot
            Case 0
                GetRegKey = Registry.ClassesRoot
            Case 1
                GetRegKey = Registry.CurrentConfig
            Case 2
                GetRegKey = Registry.CurrentUser
            Case 3
                GetRegKey = Registry.DynData
            Case 5
                GetRegKey = Registry.PerformanceData
            Case 6
                GetRegKey = Registry.Users
            Case Else
                GetRegKey = Registry.LocalMachine
        End Select
    End Function

    Public Function DoesRegKeyExist(ByVal lngRootKey As Integer, ByVal strKey As String) As Boolean
        Dim TestKey As RegistryKey
        Dim TestVal As Boolean
        TestKey = GetRegKey(lngRootKey)

        Try
            ' Opened read-only just to test presence; a missing key yields Nothing, and an access
            ' or argument error is caught and set to Nothing, so both report False.
            TestKey = TestKey.OpenSubKey(strKey, False)
        Catch
            TestKey = Nothing
        End Try

        If TestKey Is Nothing Then
            TestVal = False
        Else
            TestVal = True
        End If
        If TestKey IsNot Nothing Then
            TestKey.Close()
            TestKey = Nothing
        End If
        DoesRegKeyExist = TestVal
    End Function

    Public Function CreateRegKey(ByVal lngrootkey As Integer, ByVal strKey As String) As Boolean
        Dim TestKey As RegistryKey

        'Create a Key
        TestKey = GetRegKey(lngrootkey)

        Try
            ' CreateSubKey opens the key when it already exists and creates any missing
            ' intermediate keys, so a deep path such as "Name\Shell\Open\Command" needs one call.
            TestKey = TestKey.CreateSubKey(strKey)
        Catch
            TestKey = Nothing
        End Try

        If TestKey Is Nothing Then
            CreateRegKey = False
        Else
            CreateRegKey = True
            TestKey.Close()
            TestKey = Nothing
        End If
    End Function

    Public Function CreateValue(ByVal lngrootkey As Integer, ByVal strKey As String, _
                                ByVal strValName As String, ByVal objVal As String) As Boolean

        Dim testkey As RegistryKey

        ' When creation fails, Exit Function leaves the result at its default False.
        If DoesRegKeyExist(lngrootkey, strKey) = False Then
            If CreateRegKey(lngrootkey, strKey) = False Then
                Exit Function
            End If
        End If


        'Get key and create value
        testkey = GetRegKey(lngrootkey)

        Try
            ' Reopened writable because the handles used by DoesRegKeyExist and CreateRegKey are
            ' already closed. SetValue with a String writes a string value, and an empty name sets
            ' the key's default value.
            testkey = testkey.OpenSubKey(strKey, True) ' writable
        Catch
            testkey = Nothing
        End Try

        If testkey IsNot Nothing Then
            testkey.SetValue(strValName, objVal)
            testkey.Flush()
            CreateValue = True
            testkey.Close()
            testkey = Nothing
        Else
            CreateValue = False
        End If
    End Function

    Public Function DeleteRegKey(ByVal lngrootkey As Integer, ByVal strKey As String, _
                                 Optional ByVal bRecursive As Boolean = False) As Boolean
        Dim testkey As RegistryKey

        If Not DoesRegKeyExist(lngrootkey, strKey) Then
            Return False
        End If

        'Get key and delete
        testkey = GetRegKey(lngrootkey)
        ' SubKeyCount decides the call, since DeleteSubKey throws on a key that still has
        ' children. Errors here are not caught and reach the caller.
        Dim SubKey As RegistryKey = testkey.OpenSubKey(strKey)
        Dim HasSubKeys As Boolean = SubKey.SubKeyCount > 0
        SubKey.Close()
        If HasSubKeys Then
            testkey.DeleteSubKeyTree(strKey)
        Else
            testkey.DeleteSubKey(strKey)
        End If

        'Close it down.
        testkey.Close()
        testkey = Nothing

        DeleteRegKey = True

    End Function

    Public Function DeleteValue(ByVal lngrootkey As Integer, _
                                ByVal strKey As String, ByVal strValName As String) As Boolean
        Dim testkey As RegistryKey

        ' An empty name would address the key's default value; it is refused with False.
        If strValName = "" Then Return False

        'Get key and delete
        testkey = GetRegKey(lngrootkey)

        Try
            testkey = testkey.OpenSubKey(strKey, True) ' writable
            If Not testkey Is Nothing Then
                ' Passing False turns a missing value into a no-op. The function returns True
                ' whether or not the key or value existed, and any error is swallowed.
                testkey.DeleteValue(strValName, False)
                testkey.Flush()

                'close it down
                testkey.Close()
                testkey = Nothing
            End If
        Catch
        End Try
        Return True

    End Function

    Public Function QueryRegValue(ByVal lngrootkey As Integer, ByVal strKey As String, ByVal strValName As String, Optional ByVal objDefault As String = "") As String
        Dim TestKey As RegistryKey
        TestKey = GetRegKey(lngrootkey)

        Try
            TestKey = TestKey.OpenSubKey(strKey)

            If TestKey Is Nothing Then
                Return ""
            End If
            ' objDefault is returned only when the value is absent inside an existing key; a
            ' missing key returns "" instead. A DWORD value is converted by CType, so 1 becomes
            ' "1".
            QueryRegValue = CType(TestKey.GetValue(strValName, objDefault), String)
            TestKey.Close()
            TestKey = Nothing
        Catch
            QueryRegValue = ""
        End Try
    End Function

    Public Function QueryRegNames(ByVal lngrootkey As Integer, ByVal strKey As String) As String()
        ' arrnames(0) is a one-element array holding Nothing. A missing key or an error therefore
        ' returns length 1, not an empty array, so the length is not a count in that case.
        Dim arrnames(0) As String
        Dim TestKey As RegistryKey
        TestKey = GetRegKey(lngrootkey)
        Try
            TestKey = TestKey.OpenSubKey(strKey)
            If TestKey Is Nothing Then
                Return arrnames
            End If
            QueryRegNames = TestKey.GetValueNames()
            TestKey.Close()
        Catch
            QueryRegNames = arrnames
        End Try
    End Function

    ''' <summary>
    ''' Same shape as QueryRegNames but lists subkey names, with the same one-element result on
    ''' failure.
    ''' </summary>
    Public Function QueryRegKeys(ByVal lngrootkey As Integer, ByVal strKey As String) As String()
        Dim arrnames(0) As String
        Dim TestKey As RegistryKey
        TestKey = GetRegKey(lngrootkey)
        Try
            TestKey = TestKey.OpenSubKey(strKey)
            If TestKey Is Nothing Then
                Return arrnames
            End If
            QueryRegKeys = TestKey.GetSubKeyNames()
            TestKey.Close()
        Catch
            QueryRegKeys = arrnames
        End Try
    End Function

    Public Function FindRegValue(ByVal lngrootkey As Integer, ByVal strKey As String, ByVal strVal As String) As String
        Dim sName As String
        Dim sString As String
        Dim TestKey As RegistryKey
        Dim arrNames() As String


        TestKey = GetRegKey(lngrootkey)

        FindRegValue = ""
        ' if there's an error, return an empty string
        Try
            'open the new key
            TestKey = TestKey.OpenSubKey(strKey)

            If TestKey Is Nothing Then
                Return ""
            End If
            arrNames = TestKey.GetValueNames()
            For Each sName In arrNames
                sString = ""
                'look at this string, didn't match last one, so look again
                If LCase(TestKey.GetValue(sName, sString).ToString).Contains(LCase(strVal)) Then
                    'there is a match!
                    FindRegValue = sName
                    Exit For
                End If
            Next sName

            TestKey.Close()
            TestKey = Nothing
        Catch
        End Try

    End Function

    Public Declare Sub SHChangeNotify Lib "shell32.dll" Alias "SHChangeNotify" (ByVal wEventId As Integer, ByVal uFlags As Integer, ByRef dwItem1 As Integer, ByRef dwItem2 As Integer)

    Public Sub RegFileType(ByRef Extension As String, ByRef Title As String, ByRef FullFileName As String)
        'Registers a file type
        If Extension = "" Then
            'no extension, so nothing can be registered
            Exit Sub
        End If

        ' Extension and Title are ByRef, so the caller's variables come back changed: "txt"
        ' becomes ".txt" and "Notes" becomes "Notes.setting". Calling again with the same Title
        ' variable appends the suffix twice.
        If Left(Extension, 1) <> "." Then
            Extension = "." & Extension
        End If

        Title = Title & ".setting"
        'Added the .Setting part because system freezes if two applications have the same Extension and Title combination

        CreateValue(0, Extension, "", Title)
        ' The open command is the program path followed by the opened file in quotes, as in
        ' C:\App\app.exe "%1".
        CreateValue(0, Title & "\Shell\Open\Command", "", FullFileName & " ""%1""")
        ' The ",0" suffix selects the first icon resource in the executable.
        CreateValue(0, Title & "\DefaultIcon", "", FullFileName & ",0")

        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_FLUSH, 0&, 0&)

    End Sub

    ''' <summary>
    ''' Uses the same naming rules as RegFileType, so it must receive the same unmodified Extension
    ''' and Title. The extension's default value is cleared only when it still points at this ProgID.
    ''' </summary>
    Public Sub UnregFileType(ByRef Extension As String, ByRef Title As String)

        If Extension = "" Then Exit Sub
        If Left(Extension, 1) <> "." Then
            Extension = "." & Extension
        End If

        Title = Title & ".setting"

        ' Clearing writes an empty string rather than deleting, so the extension key itself stays
        ' in place.
        If QueryRegValue(0, Extension, "") = Title Then
            CreateValue(0, Extension, "", "") 'clear the default key
        End If
        ' DeleteRegKey removes the ProgID together with its Shell and DefaultIcon subkeys through
        ' DeleteSubKeyTree. When the key is absent it returns False without raising an error.
        DeleteRegKey(0, Title) 'delete the key


        SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_FLUSH, 0&, 0&)

    End Sub
End Module
