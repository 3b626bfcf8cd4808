Module modErrorHandling
    Public strErrorMessage As String
    ''' <summary>
    ''' Late-bound Outlook application shared by subGetOutlook, subOpenEmail and OutlookVersion.
    ''' Once found it stays set, so later calls reuse the same instance.
    ''' </summary>
    Dim oua
    ''' <summary>
    ''' Builds a plain-text report from the caller's details and shows it modally. Callers pass
    ''' Erl(), the last numbered line reached before the error, or 0 when none was.
    ''' </summary>
    Public Sub subGlobalErrorHandler(ByVal strErrorDescription As String, ByVal intErrorNumber As Long, ByVal intErrorLine As Integer, _
                                      ByVal strSubRoutine As String)
        On Error GoTo ErrorHandler

        ' The caller's error details arrive as arguments, so Err can be reset before this handler
        ' does its own work; only its Source is kept first.
        Dim strErrorSource As String = Err.Source
        Err.Clear()

        Dim strErrorMessage1 As String

        strErrorMessage1 = "At Line: " & intErrorLine & vbNewLine
        strErrorMessage1 = strErrorMessage1 & "In Function: " & strSubRoutine & vbNewLine
        strErrorMessage1 = strErrorMessage1 & "Source: " & strErrorSource & vbNewLine
        strErrorMessage1 = strErrorMessage1 & "Exception Number: " & intErrorNumber & vbNewLine
        strErrorMessage1 = strErrorMessage1 & "Exception Description: " & strErrorDescription & vbNewLine
        strErrorMessage1 = strErrorMessage1 & "OS:" & My.Computer.Info.OSVersion & " (" & My.Computer.Info.OSPlatform & ")" & vbNewLine & vbNewLine

        'Display error message using frmErrorReport

        With frmErrorReport
            .lblBuild.Text = "Build " & fncAppVersion()
            .txtReport.Text = strErrorMessage1
            .ShowDialog()
        End With

ExitHandler:
        Exit Sub

' A failure while building or showing the report ends here silently, so reporting never raises a
' second error.
ErrorHandler:
        ' Any additional file IO logging or extra processing would go here.

        Err.Clear()
        Resume ExitHandler
    End Sub
    ''' <summary>
    ''' Fills a mail item and saves it before showing it to the user; nothing is sent from here.
    ''' </summary>
    Public Sub subOpenEmail(ByVal strToSend As String)
        ' Displays the new message using Outlook.  Uses late binding.
        ' No reference is needed for Microsoft Outlook in your project.
        Dim oMsg

        On Error Resume Next

        subGetOutlook()

        If Not (oua Is Nothing) Then

            ' Create a new message (olMailItem=0)
11180:      oMsg = oua.CreateItem(0)
11190:      With oMsg
11200:          .To = "errors@reports-support.example"
11210:          .Subject = "Exception: OLAP Statistics and Reporting " & fncAppVersion()
11220:          .Body = strToSend
                On Error Resume Next
                .Save()
11230:          .Display()
            End With
11250:      oMsg = Nothing
11270:      If Err.Number Then
11280:          MsgBox("Failed to send error email using MS Outlook!", MsgBoxStyle.Critical, _
                       STRPRODUCTNAME)
                Err.Clear()
            End If
        End If
        oMsg = Nothing
    End Sub
    Public Function fncAppVersion() As String
        fncAppVersion = Application.ProductVersion
    End Function
    ''' <summary>
    ''' The OutlookVersion() function will return a string of the version of Outlook being used. 
    ''' </summary>
    ''' <returns>Outlook Version</returns>
    ''' <remarks></remarks>
    Public Function OutlookVersion() As String
        Dim strOutlookVersion As String = ""
        ' Returns "" until subGetOutlook has found an instance.
        If Not (oua Is Nothing) Then
            strOutlookVersion = oua.version
        End If
        Return strOutlookVersion
    End Function
    ''' <summary>
    ''' The subGetOutlook() procedure will attempt to start Outlook 2000 and create an instance of 
    ''' the application in the variable oua.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub subGetOutlook()

        ' Starts Outlook 2000 and creates an instance of the application in "oua".

        On Error Resume Next

980:    strErrorMessage = "Attempting to start MS Outlook 2000 or later"

990:    If oua Is Nothing Then
1000:       oua = GetObject(, "Outlook.Application")

1030:       If (oua Is Nothing) Then
                ' GetObject raises an error when Outlook is not running. Resume Next then leaves
                ' oua Nothing, and the chain below tries version-specific ProgIDs, newest first,
                ' then the version-independent one.
                oua = CreateObject("Outlook.Application.12", "")
1035:           If (oua Is Nothing) Then
1040:               oua = CreateObject("Outlook.Application.11", "")
1050:               If (oua Is Nothing) Then
1060:                   oua = CreateObject("Outlook.Application.10", "")
1070:                   If (oua Is Nothing) Then
1080:                       oua = CreateObject("Outlook.Application.9", "")
                            If (oua Is Nothing) Then
1090:                           oua = CreateObject("Outlook.Application", "")
                                If (oua Is Nothing) Then
                                    ' Shown only after every attempt failed. oua stays Nothing,
                                    ' and callers skip their Outlook work.
                                    MsgBox("Please start Outlook manually before you execute this application!")
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
1130:   If Not (oua Is Nothing) Then
1210:       If oua.ActiveExplorer Is Nothing Then
1220:           If oua.Explorers.Count = 0 Then
                    ' An instance of Outlook is running but there is no active 
                    ' Explorer.  Make one.
1230:               oua.Explorers.Add(oua.GetNamespace("MAPI").GetDefaultFolder(6))
                End If
1250:           oua.Explorers.Item(1).Activate()
            End If
1280:       Err.Clear()
        End If

    End Sub

End Module
