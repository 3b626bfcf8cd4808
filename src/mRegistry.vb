Module mRegistry
    ''' <summary>
    ''' Permanently save a value to the registry.
    ''' </summary>
    ''' <param name="ParentKeyHive" type="RegistryHive">
    ''' <para>
    '''The name of the Registry hive you want to write a value to.
    ''' </para>
    ''' </param>
    ''' <param name="SubKeyName" type="string">
    ''' <para>
    ''' The subkey in the Hive you want to write the value to.
    ''' </para>
    ''' </param>
    ''' <param name="ValueName" type="string">
    ''' <para>
    ''' The name of the value to write to the registry.
    ''' </para>
    ''' </param>
    ''' <param name="Value" type="object">
    ''' <para>
    ''' The value to write to the registry.
    ''' </para>
    ''' </param>
    Public Function WriteToRegistry(ByVal ParentKeyHive As Microsoft.Win32.RegistryHive, _
        ByVal SubKeyName As String, ByVal ValueName As String, ByVal Value As Object) _
        As Boolean

        Dim Hive As Microsoft.Win32.RegistryKey = Nothing
        Dim Key As Microsoft.Win32.RegistryKey

        ' Any exception, such as lacking write rights on the chosen hive, makes the function
        ' return False.
        Try
            ' Select the ParentKeyHive
            Select Case ParentKeyHive
                Case Microsoft.Win32.RegistryHive.ClassesRoot
                    Hive = Microsoft.Win32.Registry.ClassesRoot
                Case Microsoft.Win32.RegistryHive.CurrentConfig
                    Hive = Microsoft.Win32.Registry.CurrentConfig
                Case Microsoft.Win32.RegistryHive.CurrentUser
                    Hive = Microsoft.Win32.Registry.CurrentUser
                Case Microsoft.Win32.RegistryHive.DynData
                    Hive = Microsoft.Win32.Registry.DynData
                Case Microsoft.Win32.RegistryHive.LocalMachine
                    Hive = Microsoft.Win32.Registry.LocalMachine
                Case Microsoft.Win32.RegistryHive.PerformanceData
                    Hive = Microsoft.Win32.Registry.PerformanceData
                Case Microsoft.Win32.RegistryHive.Users
                    Hive = Microsoft.Win32.Registry.Users
            End Select

            ' A hive value not listed above leaves Hive Nothing, and then nothing is written.
            If Not (Hive Is Nothing) Then
                ' Open the requested Subkey
                Key = Hive.OpenSubKey(SubKeyName, True)
                ' The key is opened writable. When it does not exist, CreateSubKey makes it,
                ' including missing parent keys, so the write can go ahead.
                If (Key Is Nothing) Then
                    ' If it doesn't exist then create it a start over.
                    Key = Hive.CreateSubKey(SubKeyName)
                End If
                ' Write the requested value.
                Key.SetValue(ValueName, Value)
                Key.Close()
                ' return True for success
                WriteToRegistry = True
            End If

        Catch e As Exception
            ' return False if unsuccessful
            Return False
        End Try

        Return True

    End Function
    ''' <summary>Get A value out of the registry</summary>
    ''' <param name="Hive" type="Microsoft.Win32.RegistryHive">
    ''' <para>
    ''' The Registry Hive Object containing the Key you want to read
    ''' </para>
    ''' </param>
    ''' <param name="Key" type="string">
    ''' <para>
    ''' The key you want to read
    ''' </para>
    ''' </param>
    ''' <param name="ValueName" type="string">
    ''' <para>
    ''' The Value name to find
    ''' </para>
    ''' </param>
    ''' <param name="ErrInfo" type="string">
    ''' <para>
    ''' Any useful error infomation.
    ''' </para>
    ''' </param>
    ''' <returns>
    ''' A string containing the value or empty string if unsuccessful
    ''' </returns>
    Public Function ReadFromRegistry(ByVal Hive As Microsoft.Win32.RegistryHive, _
            ByVal Key As String, ByVal ValueName As String, _
            Optional ByRef ErrInfo As String = "") As String

        Dim HiveKey As Microsoft.Win32.RegistryKey = Nothing
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing
        Dim strVal As String = ""

        ' Select the requested Hive
        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                HiveKey = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                HiveKey = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser
                HiveKey = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData
                HiveKey = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine
                HiveKey = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData
                HiveKey = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users
                HiveKey = Microsoft.Win32.Registry.Users
        End Select

        ' The hive Select sits outside Try, but an unlisted hive leaves HiveKey Nothing, and that
        ' failure lands in the Catch below as ErrInfo.
        Try

            ' Attempt to open the Hive
            RegKey = HiveKey.OpenSubKey(Key)

            ' A missing key or value leaves strVal as "". GetValue returns Object, so a DWORD of 5
            ' comes back as "5", while a value that cannot become a string fails into the Catch.
            If Not (RegKey Is Nothing) Then
                ' If the hive isn't nothing then
                ' we succeeded in opening it.
                ' try to get the requested value
                strVal = RegKey.GetValue(ValueName)
                RegKey.Close()
            End If

        Catch e As Exception
            ' serious error, return it to the user.
            ErrInfo = e.Message
        Finally
            ' Always Return something!
            If (ErrInfo = "") And (strVal = "") Then
                ' Every empty result carries a message in ErrInfo, so a stored empty string reads
                ' the same as a missing one.
                ErrInfo = "No value found for requested registry key"
            End If
        End Try

        ' return the found key value.
        Return strVal

    End Function

    ''' <summary>
    ''' Checks only that the key opens for reading; no value inside it is looked at.
    ''' </summary>
    Public Function KeyExists(ByVal Hive As Microsoft.Win32.RegistryHive, _
                          ByVal Key As String) As Boolean
        ' Returns whether a RegistryKey exists

        Dim HiveKey As Microsoft.Win32.RegistryKey = Nothing
        Dim RegKey As Microsoft.Win32.RegistryKey = Nothing

        ' Select the requested Hive
        Select Case Hive
            Case Microsoft.Win32.RegistryHive.ClassesRoot
                HiveKey = Microsoft.Win32.Registry.ClassesRoot
            Case Microsoft.Win32.RegistryHive.CurrentConfig
                HiveKey = Microsoft.Win32.Registry.CurrentConfig
            Case Microsoft.Win32.RegistryHive.CurrentUser
                HiveKey = Microsoft.Win32.Registry.CurrentUser
            Case Microsoft.Win32.RegistryHive.DynData
                HiveKey = Microsoft.Win32.Registry.DynData
            Case Microsoft.Win32.RegistryHive.LocalMachine
                HiveKey = Microsoft.Win32.Registry.LocalMachine
            Case Microsoft.Win32.RegistryHive.PerformanceData
                HiveKey = Microsoft.Win32.Registry.PerformanceData
            Case Microsoft.Win32.RegistryHive.Users
                HiveKey = Microsoft.Win32.Registry.Users
        End Select

        ' There is no Try here. An unlisted hive leaves HiveKey Nothing and the call throws to the
        ' caller, as does a permission failure from OpenSubKey.
        RegKey = HiveKey.OpenSubKey(Key)
        If (Not (RegKey Is Nothing)) Then
            ' Yup, key exists
            RegKey.Close()
            Return True
        End If

        Return False
    End Function

End Module
