Module modGlobal
    Public Const COLUMN_SEPARATOR As String = ";"
    Public Const ROW_SEPARATOR As String = vbNewLine
    Public Const STRPRODUCTNAME As String = "OLAP Statistics and Reporting"
    ''' <summary>
    ''' Used to flag a column as using numeric values 
    ''' </summary>
    ''' <remarks></remarks>
    Public strCalculatedTAG As String = "CALCULATED"

    ''' <summary>
    ''' Used to flag column as being composed of more than one column in the db
    ''' </summary>
    ''' <remarks></remarks>
    Public strCompositeTAG As String = "COMPOSITE"
    Public Const CONT_GRID_UI_SETTINGS_FILE As String = "GridUISettings.uinterface"
    Public Const CONT_CHART_UI_SETTINGS_FILE As String = "ChartUISettings.uinterface"

    ''' <summary>
    ''' Removes exactly one trailing slash of either kind, so "C:\Data\" gives "C:\Data".
    ''' </summary>
    Public Function fncClearEndSlash(ByVal strPath As String) As String
        On Error Resume Next
        'Function used to check if the last character in the path is a \ and return it without the slash as everywhere else I assume there is none
2100:   If (Right(strPath, 1) = "/" Or Right(strPath, 1) = "\") Then
2110:       fncClearEndSlash = Left(strPath, Len(strPath) - 1)
        Else
2130:       fncClearEndSlash = strPath
        End If
        Err.Clear()
    End Function

    Function fncGetFileName(ByVal strLocation As String) As String
        'fnGetFileName(FullPath) returns file name only from a full file path

        'Next lines is error catching...
        On Error Resume Next


        'Check if the string cannot identify more than one directory
        Dim i
        ' Scanning from the end makes the last separator win: "C:\a\b.txt" gives "b.txt", and a
        ' path ending in a slash gives "". A name with no separator comes back whole.
        fncGetFileName = strLocation
        For i = Len(strLocation) To 1 Step -1
            If (Mid(strLocation, i, 1) = "\") Or (Mid(strLocation, i, 1) = "/") Then
                'We've found a back or front slash. The file name is from this back slash to the end of the string.
                fncGetFileName = Mid(strLocation, i + 1)
                Exit For

            End If
        Next


        Err.Clear()
    End Function
    Function fncGetFileNameWithoutExtension(ByVal strLocation As String) As String
        'fnGetFileName(ExtensionPath) returns file name only from a full file path

        'Next lines is error catching...
        On Error Resume Next

        ' Cuts at the last dot after the last separator and keeps any folder part, so
        ' "C:\a\report.v2.xml" gives "C:\a\report.v2". With no dot in the file name the input
        ' comes back unchanged.
        Dim intPos As Integer = InStrRev(strLocation, ".")
        If intPos > InStrRev(strLocation, "\") And intPos > InStrRev(strLocation, "/") Then
            Dim strWithoutExt As String = Left(strLocation, intPos - 1)
            fncGetFileNameWithoutExtension = strWithoutExt

        Else
            fncGetFileNameWithoutExtension = strLocation
        End If


        Err.Clear()
    End Function
    ''' <summary>
    ''' Function returns the app views folder. Create if it doesn't exist
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetOSAViewsFolder() As String
        ' Creates the app folder first, then Views\ beneath it. The returned path ends with a
        ' backslash. After a reported error the function returns Nothing.
        Dim strMyDocFolderPath As String = ""
        On Error GoTo ErrorHandler
        'check if the folder exists otherwise create one
300:    strMyDocFolderPath = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.MyDocuments) & "\OLAP Statistics and Reporting\"
310:    If Not My.Computer.FileSystem.DirectoryExists(strMyDocFolderPath) Then
            My.Computer.FileSystem.CreateDirectory(strMyDocFolderPath)
        End If
        'check for the views folder. create
320:    strMyDocFolderPath = strMyDocFolderPath & "Views\"
330:    If Not My.Computer.FileSystem.DirectoryExists(strMyDocFolderPath) Then
            My.Computer.FileSystem.CreateDirectory(strMyDocFolderPath)
        End If
340:    Return strMyDocFolderPath
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mGlobal.GetOSAViewsFolder")
    End Function
    ''' <summary>
    ''' Function is to get the schema file name for a database
    ''' </summary>
    ''' <param name="strDBPath">Database Path</param>
    ''' <param name="strTableName"> Table name for the database</param>
    ''' <returns>String that holds the schema file</returns>
    ''' <remarks></remarks>
    Function GetDBSchemaFile(ByVal strDBPath As String, ByVal strTableName As String) As String
        ' The schema file sits directly in the app folder, not in Settings\. Its name is the
        ' encoded database path, an underscore and the table name as given, so "C:\Data\Sales.mdb"
        ' with "Orders" looks for "c__data_sales.mdb_Orders.olapschema". Returns "" when the file
        ' is absent, and nothing is created here.
        On Error GoTo ErrorHandler
100:    Dim strSettingsFolderPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments

120:    strSettingsFolderPath = fncClearEndSlash(strSettingsFolderPath) & "\OLAP Statistics and Reporting\" & EncodeFolderPath(strDBPath) & "_" & strTableName & ".olapschema"

130:    If My.Computer.FileSystem.FileExists(strSettingsFolderPath) Then
140:        GetDBSchemaFile = strSettingsFolderPath
150:        Exit Function

        End If
170:    Return ""
ErrorHandler:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.GetDBSchemaFile")
    End Function
    ''' <summary>
    ''' Turns a full path into one file-name-safe token. Backslashes and colons become underscores
    ''' and the result is lowercased, so "C:\Data\Sales.mdb" gives "c__data_sales.mdb". Forward
    ''' slashes are left as they are.
    ''' </summary>
    Function EncodeFolderPath(ByVal strPath As String) As String
        Dim strTmp As String = Replace(strPath, "\", "_")
        strTmp = Replace(strTmp, ":", "_")
        EncodeFolderPath = LCase(strTmp)
    End Function
    ''' <summary>
    ''' Function returns the app settings folder. Create if it doesn't exist
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetOSASettingsFolder() As String
        ' Same layout as the views folder, with Settings\ as a sibling of Views\. The path ends
        ' with a backslash, and Nothing comes back after a reported error.
        Dim strMyDocFolderSettingsPath As String = ""
        On Error GoTo ErrorHandler
        'check if the folder exists otherwise create one
300:    strMyDocFolderSettingsPath = fncClearEndSlash(My.Computer.FileSystem.SpecialDirectories.MyDocuments) & "\OLAP Statistics and Reporting\"
310:    If Not My.Computer.FileSystem.DirectoryExists(strMyDocFolderSettingsPath) Then
            My.Computer.FileSystem.CreateDirectory(strMyDocFolderSettingsPath)
        End If
        'check for the settings folder. create
320:    strMyDocFolderSettingsPath = strMyDocFolderSettingsPath & "Settings\"
330:    If Not My.Computer.FileSystem.DirectoryExists(strMyDocFolderSettingsPath) Then
            My.Computer.FileSystem.CreateDirectory(strMyDocFolderSettingsPath)
        End If
340:    Return strMyDocFolderSettingsPath
ErrorHandler:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "mGlobal.GetOSASettingsFolder")
    End Function

    ''' <summary>
    ''' function that checks if we are still in beta testing mode. this is to be used with the max expiration date like 90 days for example.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function IsBetaTestingDays() As Boolean
        Dim datBetaStart As DateTime
        Dim datBetaEnd As DateTime
        On Error Resume Next
        datBetaStart = DateSerial(2010, 3, 15)
        datBetaEnd = DateSerial(2010, 5, 30)
        ' Only the end date is compared. DateSerial yields midnight, so this turns False from the
        ' first moment of the end day.
        If Now <= datBetaEnd Then
            IsBetaTestingDays = True
        Else
            IsBetaTestingDays = False
        End If
        Err.Clear()
    End Function
    Sub DownloadNewVersion()
        Dim ans As MsgBoxResult
        On Error Resume Next
        ans = MsgBox("This is a beta release and has already expired!" & vbNewLine & "Do you want to download a newer version from reports-support.example?" & vbNewLine, MsgBoxStyle.Information + MsgBoxStyle.YesNo, STRPRODUCTNAME)
        If ans = MsgBoxResult.Yes Then
            System.Diagnostics.Process.Start("http://www.reports-support.example/OLAPStatisticsAccess")
        End If
    End Sub

End Module
