' Builds a pivot cube either from a database query or from an offline cube file, and shows it in a
' grid and a chart that share that one cube. A schema file picked from the favorites dialog or
' given on the command line goes to subLoadDB. That routine fills a DataTable through OLE DB and
' turns each selected field into measures, date hierarchies, plain hierarchies or composite
' hierarchies. An offline cube file skips the database and is loaded straight into the cube.
' Report views are saved as XML that records the source, the placed hierarchies and the active
' measures; reopening one can first reload the matching cube and then lays out both views.
' objSelectedFields, OfflineCubeFilePath and IsOfflineCubeMode record which source is open, and
' export options and docking layouts are restored at load and saved at close.
Imports System.IO
Imports System.Data.OleDb
Imports System.Xml
Imports System.Security
Imports Microsoft.Win32

Imports RadarSoft.WinForms
Imports RadarSoft.Common
Imports RadarSoft.WinForms.GridChart
Imports RadarSoft.WinForms.Grid
Imports RadarSoft.WinForms.Desktop

Public Class frmMain

    ''' <summary>
    ''' Parsed schema of the database cube now open, which supplies DBPath, TableName, SQL and the
    ''' field list. Nothing means no database cube is open, either because none has been loaded or
    ''' because an offline cube or Close Cube cleared it. In that case OpenCustomReport reloads from
    ''' the view's database without asking.
    ''' </summary>
    Dim objSelectedFields As cSelectedFields
    ''' <summary>
    ''' Path of the report view now shown. It is set when a view with at least one hierarchy and one
    ''' measure opens, or when a view is saved by name. Each cube load, reset, Save As or failed
    ''' open clears it.
    ''' </summary>
    Dim CurrentViewFilePath As String = ""
    ''' <summary>
    ''' Path of the loaded offline cube. SaveCustomReport writes it as the view's DB when no
    ''' database cube is open, so that reopening the view can find the same file.
    ''' </summary>
    Dim OfflineCubeFilePath As String = ""
    ''' <summary>
    ''' True only after ShowOpenOfflineCubeFile has loaded a file. subLoadDB and Close Cube set it
    ''' back to False. OpenCustomReport reads it to skip the database match check, and
    ''' OpenOLAPViewFile hands it to the views dialog.
    ''' </summary>
    Dim IsOfflineCubeMode As Boolean = False

    ''' <summary>
    ''' Removes one trailing slash or backslash so callers can add their own separator without
    ''' doubling it. For example, 'C:\Data\' gives 'C:\Data', while 'C:\Data\\' keeps one backslash.
    ''' An empty string fails the test and comes back empty.
    ''' </summary>
    Public Function fncClearEndSlash(ByVal strPath As String) As String
        On Error Resume Next
2100:
        ' Both separator styles are tested, so a path written with forward slashes is trimmed the
        ' same way.
        If Microsoft.VisualBasic.Right(strPath, 1) = "/" Or Microsoft.VisualBasic.Right(strPath, 1) = "\" Then
2110:
            fncClearEndSlash = Microsoft.VisualBasic.Left(strPath, Len(strPath) - 1)
        Else
2130:
            fncClearEndSlash = strPath
        End If
        Err.Clear()
    End Function

    ''' <summary>
    ''' Each normal close saves the docking layouts first and then the export options, so both are
    ''' current for the next start.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        SaveUISettings()
        SaveSettingsToRegistry()
    End Sub

    ''' <summary>
    ''' Restores layouts and export options before any cube exists, then treats the whole command
    ''' line as one schema file path. Spaces may come encoded as '*_*', the form
    ''' EncodeParameterFriendly produces, so the text is decoded before subLoadDB reads it.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strCommandLine As String = ""
        ' Runs before On Error GoTo is set, but OpenUISettings has its own Resume Next, so a
        ' missing or unreadable layout file does not stop the load.
        Call OpenUISettings()
105:    Call ReadSettingsFromRegistry()

        'Handle some Error
        On Error GoTo L0

        'Catch the Command line
110:    strCommandLine = Command()
130:    If strCommandLine <> "" Then
131:        strCommandLine = DecodeParameterFriendly(strCommandLine)
140:        subLoadDB(strCommandLine)
170:    End If
        ' Keeps the normal path from falling through into the error label below.
        Exit Sub

' An error raised after the handler is set, including from the command-line load, is passed to the
' shared handler with the procedure name and the numeric label that Erl reports.
L0:
1210:   modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.Load")
    End Sub

    ''' <summary>
    ''' Maps a field's FunctionName text to the cube's aggregate function. The match is on the exact
    ''' display text, and subLoadDB only calls this after ruling out blank text and 'NONE'.
    ''' </summary>
    Public Function GetMeasureFunction(ByVal strFunctionDisplayName As String) As TFunction
        Dim fCaseHolder As TFunction

        Select Case strFunctionDisplayName
            Case "Average"
                fCaseHolder = TFunction.flAverage
            Case "Count"
                fCaseHolder = TFunction.flCount
            Case "Distinct Count"
                fCaseHolder = TFunction.flDistinctCount
            Case "Max"
                fCaseHolder = TFunction.flMax
            Case "Min"
                fCaseHolder = TFunction.flMin
            Case "Median"
                fCaseHolder = TFunction.flMedian
            Case "Sum"
                fCaseHolder = TFunction.flSum
        End Select

        ' When no case matched, fCaseHolder was never assigned and the function returns the enum's
        ' zero value.
        GetMeasureFunction = fCaseHolder
    End Function

    ''' <summary>
    ''' Replaces every space with '*_*' so a path can travel as a single command-line token, and
    ''' DecodeParameterFriendly reverses it. For example, 'C:\My Data\v.xml' becomes
    ''' 'C:\My*_*Data\v.xml'. A path that already contains '*_*' comes back with a space there after
    ''' decoding.
    ''' </summary>
    Public Function EncodeParameterFriendly(ByVal strDBPath As String) As String
        EncodeParameterFriendly = Replace(strDBPath, " ", "*_*")
    End Function

    ''' <summary>
    ''' Turns each '*_*' back into a space. The Load handler applies it to the raw command line
    ''' before using that text as a schema path.
    ''' </summary>
    Public Function DecodeParameterFriendly(ByVal strRawPath As String) As String
        DecodeParameterFriendly = Replace(strRawPath, "*_*", " ")
    End Function

    ''' <summary>
    ''' Rebuilds the cube from a schema file. It empties the grid, chart and cube, reads the file as
    ''' UTF-16 text and lets cSelectedFields parse it into a database path, SQL and field list. It
    ''' then fills a DataTable, using ACE for a path ending in '.accdb' in any case and Jet for any
    ''' other path. Composite fields are handled before anything else, because each one needs its
    ''' per-table hierarchies to exist before they can be grouped. The cube is activated only when
    ''' Fill returned a table, but grid and chart are always relinked to it. An empty schema file
    ''' leaves the cube cleared and inactive.
    ''' </summary>
    Public Sub subLoadDB(ByVal SchemaFilePath As String)
        ' DataAdapter.Fill opens a closed connection itself and closes it again afterwards. The
        ' Close at the end of a successful load therefore only repeats that step.
        Dim MyConnection As New OleDbConnection
        Dim MyDataAdapter As OleDbDataAdapter
        ' Only Tables(0) of this set is used. If Fill produces no table, no measures or
        ' hierarchies are added and the cube stays inactive.
        Dim ds As New DataSet
        ' Becomes the cube's DataSource and is also passed to every AddMeasure, AddHierarchy and
        ' AddBIHierarchy call, so all of them read one result set.
        Dim Mytable As New DataTable
        ' strCompositeTAG in PK_FK marks a field built from several tables. Such fields are handled
        ' in the first pass over dicList and skipped in the second. strCalculatedTAG marks a
        ' calculated field; one with no function becomes a Sum measure instead of a hierarchy.
        ' When defaultMeasureField is set, a measure named "Count" with the Count function is
        ' added before any other field.
        Dim objCubeMeasure As TCubeMeasure
        Dim oField As cSelectedField
        ' Both loops read dicList from 1 to Count, so its items are taken as 1-based.
        Dim h As Integer
        ' Receives the hierarchy just added for one table of a composite field, before it is
        ' stored in the first free slot of the five below.
        Dim objCubeHierarchy As TCubeHierarchy
        ' These five slots are reset to Nothing for each composite field, and each new hierarchy
        ' takes the first empty slot. The first empty slot then picks which
        ' MakeUpCompositeHierarchy call runs: with three tables, slot 4 is empty and three
        ' hierarchies are grouped. A sixth table name still gets a hierarchy but no slot, so it is
        ' left out of the composite.
        Dim objCubeHierarchy1 As TCubeHierarchy
        Dim objCubeHierarchy2 As TCubeHierarchy
        Dim objCubeHierarchy3 As TCubeHierarchy
        Dim objCubeHierarchy4 As TCubeHierarchy
        Dim objCubeHierarchy5 As TCubeHierarchy
        ' Takes the text of PK_FK before its first '|'. A composite PK_FK without '|' makes InStr
        ' return 0 and Left get a length of -1. Left raises an error on that, and the whole load
        ' ends in the handler.
        Dim strTableSimpleNameList As String
        ' Each table name is passed to AddHierarchy in two argument places, with the field's
        ' caption as the first argument. That caption is the name MakeUpCompositeHierarchy later
        ' uses for the group.
        Dim strTableName As String
        ' Database path returned by FromString. If no file exists there, a message is shown and
        ' End stops the whole program, so nothing after that check runs with a missing database.
        Dim strTempDBPath As String = ""

        'Handle some Error
        On Error GoTo L0
100:    IsOfflineCubeMode = False

        'Reset the Grid and the Chart
200:    Call ResetGrid()
210:    Call ResetChart()

220:    TolapCube1.Active = False
230:    TolapCube1.Measures.Clear()
240:    TolapCube1.Dimensions.Clear()

        'Reset the CurrentView variable
260:    objSelectedFields = Nothing
270:    CurrentViewFilePath = ""
        ' Clearing the offline path here, and IsOfflineCubeMode above, means a view saved after
        ' this load never names an earlier offline cube. This holds even when an empty schema file
        ' leaves objSelectedFields as Nothing.
        OfflineCubeFilePath = ""

        'Read the Schema file that matches all selected fields from the database
290:    Dim strSchemaText As String = My.Computer.FileSystem.ReadAllText(SchemaFilePath, System.Text.Encoding.Unicode)

        'IF the FILE is NOT empty then continue
300:    If strSchemaText <> "" Then
310:        objSelectedFields = New cSelectedFields
320:        strTempDBPath = objSelectedFields.FromString(strSchemaText)

            'Check if the Database still exists
330:        If My.Computer.FileSystem.FileExists(strTempDBPath) = False Then
340:            MsgBox("The database does not exist!")
350:            End
360:        End If

            ' The composite's table list is the part of PK_FK before '|', with the tag plus '('
            ' and every ')' removed and then split on commas. For example, strCompositeTAG &
            ' '(Orders,Customers)|x' gives 'Orders,Customers' and then two names. Each name gets
            ' its own hierarchy, and the two are then grouped under the field caption.
            Dim arrTableNames, oTableName As Object
370:        Dim strProvider As String = ""

            'Check if we have to connect to an Access 2007+ file or an Access 2000 based file
380:        If Microsoft.VisualBasic.Right(LCase(strTempDBPath), 6) = ".accdb" Then
390:            strProvider = "Provider=Microsoft.ACE.OLEDB.12.0"
400:        Else
410:            strProvider = "Provider=Microsoft.Jet.OLEDB.4.0"
420:        End If

            'Build the connection string
430:        MyConnection.ConnectionString = strProvider & ";Data Source=" & strTempDBPath

            'Build the Query based on all the field that are selected to be analysed
440:
450:        MyDataAdapter = New OleDbDataAdapter(objSelectedFields.SQL, MyConnection)

            'Load The data in the DataSet
460:        MyDataAdapter.Fill(ds)

            'Check if the DataSet has some data
470:        If ds.Tables.Count > 0 Then
480:            Mytable = ds.Tables(0)

                'Define the DataSource = myTable
490:            TolapCube1.DataSource = Mytable

                'Continue only if the Measure is not empty
500:            If objSelectedFields.defaultMeasureField <> "" Then
                    'Add the Default Measure
510:                With TolapCube1
520:                    objCubeMeasure = .AddMeasure(Mytable, objSelectedFields.defaultMeasureField, "Count")
                        'Set Default measure Format
530:                    objCubeMeasure.DefaultFormat = ""

                        'Set Default ALT to Count
540:                    objCubeMeasure.AggregateFunction = TFunction.flCount
550:                End With
                End If

570:            If objSelectedFields.dicList.Count > 0 Then

                    'Iterate through the dictionary
580:                For h = 1 To objSelectedFields.dicList.Count
590:                    oField = objSelectedFields.dicList(h)

                        'Check if the field is part of a COMPOSITE hierarchy
600:                    If InStr(oField.PK_FK, strCompositeTAG) > 0 Then
                            'This part will add a hierarchy for each table used for create the
                            'Composite hierarchy

                            'Release the objCubeHierarchy(s)
610:                        objCubeHierarchy1 = Nothing
620:                        objCubeHierarchy2 = Nothing
630:                        objCubeHierarchy3 = Nothing
640:                        objCubeHierarchy4 = Nothing
650:                        objCubeHierarchy5 = Nothing
660:

                            'Remove the fields used for the composite hierarchy from the table list
670:                        strTableSimpleNameList = Microsoft.VisualBasic.Left(oField.PK_FK, InStr(oField.PK_FK, "|") - 1)
680:                        strTableSimpleNameList = Replace(strTableSimpleNameList, strCompositeTAG & "(", "")
690:                        strTableSimpleNameList = Replace(strTableSimpleNameList, ")", "")

                            'Split the result
700:                        arrTableNames = Split(strTableSimpleNameList, ",")

                            'Add the hierarchies for the composite hierarchy
710:                        For Each oTableName In arrTableNames
720:                            strTableName = CStr(oTableName)

730:                            objCubeHierarchy = TolapCube1.AddHierarchy(oField.FieldCaption, Mytable, strTableName, "", strTableName)

                                'According how many objCubeHierarchy(s) have been defined, we know how many tables are being used
740:                            If objCubeHierarchy1 Is Nothing Then
750:                                objCubeHierarchy1 = objCubeHierarchy
760:                            ElseIf objCubeHierarchy2 Is Nothing Then
770:                                objCubeHierarchy2 = objCubeHierarchy
780:                            ElseIf objCubeHierarchy3 Is Nothing Then
790:                                objCubeHierarchy3 = objCubeHierarchy
800:                            ElseIf objCubeHierarchy4 Is Nothing Then
810:                                objCubeHierarchy4 = objCubeHierarchy
820:                            ElseIf objCubeHierarchy5 Is Nothing Then
830:                                objCubeHierarchy5 = objCubeHierarchy
840:                            End If
850:                        Next

                            'Create a Composite Hierarchy
                            'According to the amount of tables used, we can call the relevant Composite table builder
860:                        If objCubeHierarchy3 Is Nothing Then
870:                            TolapCube1.MakeUpCompositeHierarchy(oField.FieldCaption, oField.FieldCaption, New TCubeHierarchy() {objCubeHierarchy1, objCubeHierarchy2})
880:                        ElseIf objCubeHierarchy4 Is Nothing Then
890:                            TolapCube1.MakeUpCompositeHierarchy(oField.FieldCaption, oField.FieldCaption, New TCubeHierarchy() {objCubeHierarchy1, objCubeHierarchy2, objCubeHierarchy3})
900:                        ElseIf objCubeHierarchy5 Is Nothing Then
910:                            TolapCube1.MakeUpCompositeHierarchy(oField.FieldCaption, oField.FieldCaption, New TCubeHierarchy() {objCubeHierarchy1, objCubeHierarchy2, objCubeHierarchy3, objCubeHierarchy4})
920:                        Else
930:                            TolapCube1.MakeUpCompositeHierarchy(oField.FieldCaption, oField.FieldCaption, New TCubeHierarchy() {objCubeHierarchy1, objCubeHierarchy2, objCubeHierarchy3, objCubeHierarchy4, objCubeHierarchy5})
940:                        End If
                        End If
                    Next

                    'Iterate through the dictionary
960:                For h = 1 To objSelectedFields.dicList.Count
970:                    oField = objSelectedFields.dicList(h)

                        'Continue for non COMPOSITE fields
980:                    If InStr(oField.PK_FK, strCompositeTAG) = 0 Then
990:                        If oField.FieldName <> "" Then
                                'If the defined field is a measurable one then create a measure inside the cube
1000:                           If Not (Trim(oField.FunctionName) = "") And Not (UCase(oField.FunctionName) = "NONE") Then
                                    'Add the measure
1010:                               With TolapCube1
1020:                                   objCubeMeasure = .AddMeasure(Mytable, oField.FieldCaption, oField.FieldCaption)
                                        'default format is nothing
1030:                                   objCubeMeasure.DefaultFormat = ""

                                        'Set default ALT to GetMeasureFunction (custom function)
1040:                                   objCubeMeasure.AggregateFunction = GetMeasureFunction(oField.FunctionName)
1050:                               End With
1060:                           End If

1070:                           If LCase(oField.FieldType) = "date/time" Then
                                    'If it is a date then define all possible hierarchy
1080:                               AddDateHierarchy(oField.FieldCaption, oField.FieldCaption, Mytable)
1090:                           Else
                                    'A calculated field without a function is added as a measure, otherwise as a hierarchy
1100:                               If InStr(oField.PK_FK, strCalculatedTAG) > 0 And (Trim(oField.FunctionName) = "" Or UCase(oField.FunctionName) = "NONE") Then
1110:                                   objCubeMeasure = TolapCube1.AddMeasure(Mytable, oField.FieldCaption, oField.FieldCaption)
                                        'default format is nothing
1120:                                   objCubeMeasure.DefaultFormat = ""
                                        'Set default ALT to Sum
1130:                                   objCubeMeasure.AggregateFunction = TFunction.flSum
                                    Else
                                        TolapCube1.AddHierarchy("Available Fields", Mytable, oField.FieldCaption, "", oField.FieldCaption)
1140:                               End If
1150:
1160:                           End If
1170:                       End If
1180:                   End If
1190:               Next
1200:           End If

                'Make the Cube active
1210:           With TolapCube1
1220:               .Active = True
1230:
1240:           End With
            End If
        End If

        'Link Cube to Grid and Chart
1300:   TolapChart1.Cube = TolapCube1
1310:   TolapGrid1.Cube = TolapCube1

1320:   TolapGrid1.ShowToolbox = True
1330:   TolapChart1.ShowToolbox = True

        'Close the connection
1340:   MyConnection.Close()
        Exit Sub

' Any error during the load ends here, for example a failed Fill or an unreadable schema file. The
' cube is then left inactive, holding the measures and hierarchies added before the failure.
L0:
1380:   modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.LoadDB")
    End Sub

    ''' <summary>
    ''' Adds nine time hierarchies derived from one date/time column. Each is named '&lt;part&gt; -
    ''' &lt;caption&gt;', so a caption of OrderDate gives 'Year - OrderDate', 'Quarter - OrderDate'
    ''' and so on, and all of them share the caption as their first argument. subLoadDB passes the
    ''' caption as both the field name and the caption, so the DataTable column is looked up by
    ''' caption.
    ''' </summary>
    Private Sub AddDateHierarchy(ByVal strFieldName As String, ByVal strFieldCaption As String, ByRef Mytable As DataTable)
        With TolapCube1
            .AddBIHierarchy(strFieldCaption, Mytable, "Year - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeYear)
            .AddBIHierarchy(strFieldCaption, Mytable, "Quarter - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeQuarter)
            .AddBIHierarchy(strFieldCaption, Mytable, "Month - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeMonthLong)
            .AddBIHierarchy(strFieldCaption, Mytable, "Day of the Week - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeDayOfWeekLong)
            .AddBIHierarchy(strFieldCaption, Mytable, "Day of the Month - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeDayOfMonth)
            .AddBIHierarchy(strFieldCaption, Mytable, "Day of the Year - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeDayOfYear)
            .AddBIHierarchy(strFieldCaption, Mytable, "Week Of the year - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeWeekOfYear)
            .AddBIHierarchy(strFieldCaption, Mytable, "Month Number - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeMonthNumber)
            .AddBIHierarchy(strFieldCaption, Mytable, "Hour - " & strFieldCaption, strFieldName, TBIMembersType.ltTimeHour)
            ' The composite finds its five parts by the display names built above: Year, Quarter,
            ' Month, Day of the Month and Hour. A prefix renamed in one place must therefore be
            ' renamed in the other. Day of the Week, Day of the Year, Week Of the year and Month
            ' Number stay as separate hierarchies.
            .MakeUpCompositeHierarchy(strFieldCaption, strFieldCaption, New String() {"Year - " & strFieldCaption, "Quarter - " & strFieldCaption, "Month - " & strFieldCaption, "Day of the Month - " & strFieldCaption, "Hour - " & strFieldCaption})
        End With
    End Sub

    Private Sub TolapCube1_OnCalculateField(ByVal Sender As Object, ByVal e As RadarSoft.WinForms.Desktop.TCalculateFieldArgs) Handles TolapCube1.OnCalculateField
        'Handle some Error
        On Error GoTo L0
        Exit Sub

L0:
150:    modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.TolapCube1_OnCalculateField")
    End Sub

    ''' <summary>
    ''' Shows the favorites dialog and loads the chosen schema, the same as the toolbar open button.
    ''' </summary>
    Private Sub LoadFromFavoritesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadFromFavoritesToolStripMenuItem.Click
        OpenCubeSchemaFile()
    End Sub

    ''' <summary>
    ''' Empties the grid layout but leaves the cube as it is. Each hierarchy is pivoted out of both
    ''' the column and row areas, whichever one holds it, and each measure is hidden. Resume Next
    ''' lets the loops go on when a single pivot call fails, and also when the grid has no cube yet.
    ''' </summary>
    Private Sub ResetGrid()
        'Handle some Error
        On Error Resume Next
        Dim objDimension As TDimension
        Dim objHierarchy As THierarchy
        Dim objMeasure As TMeasure

100:    For Each objDimension In TolapGrid1.Dimensions
110:        For Each objHierarchy In objDimension.Hierarchies
120:
130:            TolapGrid1.PivotingOut(objHierarchy, TLayoutArea.laColumn)
140:            TolapGrid1.PivotingOut(objHierarchy, TLayoutArea.laRow)
150:        Next
160:    Next

170:    For Each objMeasure In TolapGrid1.Measures
180:        objMeasure.Visible = False
190:    Next

200:    Err.Clear()
    End Sub

    ''' <summary>
    ''' Does the same as ResetGrid for the chart, except that measures are pivoted out of both areas
    ''' instead of being hidden. This matches ShowReportChartDynamic, which places chart measures in
    ''' an area.
    ''' </summary>
    Private Sub ResetChart()
        'Handle some Error
        On Error Resume Next
        Dim objDimension As TDimension
        Dim objHierarchy As THierarchy
        Dim objMeasure As TMeasure

100:    For Each objDimension In TolapChart1.Dimensions
110:        For Each objHierarchy In objDimension.Hierarchies
120:            TolapChart1.PivotingOut(objHierarchy, TLayoutArea.laColumn)
130:            TolapChart1.PivotingOut(objHierarchy, TLayoutArea.laRow)
140:        Next
150:    Next

180:    For Each objMeasure In TolapChart1.Measures
190:        TolapChart1.PivotingOut(objMeasure, TLayoutArea.laColumn)
200:        TolapChart1.PivotingOut(objMeasure, TLayoutArea.laRow)
210:    Next

220:    Err.Clear()
    End Sub

    ''' <summary>
    ''' Lays out the chart from a list of view fields, matching hierarchies and measures by display
    ''' name and skipping names the cube lacks. With blnChartMode True, stored rows go to the end of
    ''' the row area and stored columns to the front of the column area. With False the two areas
    ''' are swapped, so grid columns become chart rows. Each column hierarchy is inserted at the
    ''' front, so the column area ends up in the reverse of list order. Measures go to columns for
    ''' stored rows in chart mode, and always to rows otherwise. BeginUpdate and EndUpdate wrap the
    ''' changes so the chart redraws once.
    ''' </summary>
    Public Sub ShowReportChartDynamic(ByVal colHierarchy As cViewFields, ByVal colMeasure As cViewFields, ByVal blnChartMode As Boolean)
        'Handle some Error
        On Error GoTo L0

100:    Call ResetChart()

110:    TolapChart1.BeginUpdate()

130:    For Each oViewField As cViewField In colHierarchy.dicList
137:        If Not oViewField Is Nothing Then
140:            Dim mh As THierarchy = TolapChart1.Dimensions.FindHierarchyByDisplayName(oViewField.DisplayName)
150:            If Not mh Is Nothing Then
                    'Toggle between COL or Axis layout
155:                If blnChartMode Then
                        'Grid to Chart
160:                    If oViewField.IsColumnField = False Then
                            'Row layout
170:                        TolapChart1.PivotingLast(mh, TLayoutArea.laRow)
190:                    Else
200:                        TolapChart1.PivotingFirst(mh, TLayoutArea.laColumn)
220:                    End If
                    Else
                        'Chart to Grid
230:                    If oViewField.IsColumnField = True Then
                            'Row Layout
240:                        TolapChart1.PivotingLast(mh, TLayoutArea.laRow)
250:                    Else
260:                        TolapChart1.PivotingFirst(mh, TLayoutArea.laColumn)
                        End If
330:                End If
                End If
            End If
340:    Next

370:    For Each oViewField As cViewField In colMeasure.dicList
380:        Dim mm As TMeasure = TolapChart1.Measures.FindByDisplayName(oViewField.DisplayName)
390:        If Not mm Is Nothing Then
                'Toggle between COL or Axis layout
                If blnChartMode Then
                    'Grid to Chart
400:                If oViewField.IsColumnField = False Then
410:                    TolapChart1.Pivoting(mm, TLayoutArea.laColumn)
430:                Else
440:                    TolapChart1.Pivoting(mm, TLayoutArea.laRow)
460:                End If
470:            Else
                    'Chart to Grid
480:                TolapChart1.Pivoting(mm, TLayoutArea.laRow)
490:            End If
500:
510:            mm.Grid.AxesLayout.MeasurePosition = oViewField.MeasurePosition

                'Set the measure as visible
570:            mm.Visible = True

580:        End If
590:    Next

620:    TolapChart1.EndUpdate()
        Exit Sub

L0:
640:    modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMain.ShowReportChartDynamic")
    End Sub

    ''' <summary>
    ''' Lays out the grid from a list of view fields. Each hierarchy found by display name is
    ''' pivoted to its saved IndexNumber in the row or column area. With blnChartMode False the
    ''' stored area is kept; with True rows and columns swap, the opposite of the chart routine.
    ''' Measures are not pivoted; they only get the saved measure position and are made visible.
    ''' That is enough because ResetGrid hides measures instead of removing them. CShort limits the
    ''' index to the 16-bit range.
    ''' </summary>
    Public Sub ShowReportGridDynamic(ByVal colHierarchy As cViewFields, ByVal colMeasure As cViewFields, ByVal blnChartMode As Boolean)
        'Handle some Error
        On Error GoTo L0

100:    Call ResetGrid()

110:    TolapGrid1.BeginUpdate()

130:    For Each oViewField As cViewField In colHierarchy.dicList

140:        Dim mh As THierarchy = TolapGrid1.Dimensions.FindHierarchyByDisplayName(oViewField.DisplayName)

150:        If Not mh Is Nothing Then
                'Toggle between COL or Axis layout
155:            If blnChartMode = False Then
                    'Chart to Grid
160:                If oViewField.IsColumnField = False Then
                        'Row layout
170:                    TolapGrid1.Pivoting(mh, TLayoutArea.laRow, CShort(oViewField.IndexNumber))
190:                Else
200:                    TolapGrid1.Pivoting(mh, TLayoutArea.laColumn, CShort(oViewField.IndexNumber))
220:                End If
230:            Else
                    'Grid to Chart
240:                If oViewField.IsColumnField = True Then
                        'Row Layout
250:                    TolapGrid1.Pivoting(mh, TLayoutArea.laRow, CShort(oViewField.IndexNumber))
260:                Else
270:                    TolapGrid1.Pivoting(mh, TLayoutArea.laColumn, CShort(oViewField.IndexNumber))
280:                End If
290:            End If
300:        End If
340:    Next

370:    For Each oViewField As cViewField In colMeasure.dicList
390:        Dim mm As TMeasure = TolapGrid1.Measures.FindByDisplayName(oViewField.DisplayName)
410:        If Not mm Is Nothing Then
400:            mm.Grid.AxesLayout.MeasurePosition = oViewField.MeasurePosition
                'Set the measure as visible
420:            mm.Visible = True
430:        End If
440:    Next

460:    TolapGrid1.EndUpdate()
        Exit Sub

L0:
480:    modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMain.ShowReportGridDynamic")
    End Sub

    ''' <summary>
    ''' Opens a saved view file and lays it out in both grid and chart. For a database view, a
    ''' missing cube is loaded without asking, and a cube for another database or table (compared
    ''' ignoring case) triggers a prompt. Cancelling that prompt ends the open, and the schema is
    ''' otherwise found with GetDBSchemaFile. A view naming an offline cube file reloads that file
    ''' each time, even if it is already open. The layout is applied, and the file becomes the
    ''' current view, only when the file lists at least one hierarchy and one measure.
    ''' </summary>
    Public Sub OpenCustomReport(ByVal strFullReportPath As String)
        ' Read from the Source element, which SaveCustomReport writes as CStr(CInt(flag)). True is
        ' stored as '-1' and False as '0'. CInt of that text converts back to the Boolean, and any
        ' nonzero number reads as True.
        Dim blnChartingMode As Boolean = False
        ' Filled in file order and walked in that order by ShowReportGridDynamic and
        ' ShowReportChartDynamic, each item keyed by its display name.
        Dim colHierarchies As New cViewFields
        Dim colMeasures As New cViewFields
        ' Empty when the file has no VIEWSCHEMA. A path ending in "offlinecube", in any case, is taken
        ' as an offline cube file and opened with ShowOpenOfflineCubeFile. In offline mode any
        ' other path is ignored and the current cube is used as it is.
        Dim strDBPath As String = ""
        ' Compared with objSelectedFields.TableName to decide whether the open cube matches the
        ' view. For a database view, an empty value makes the file count as an invalid view.
        Dim strTableName As String = ""
        Dim i As Integer

        ' VIEWSCHEMA's children are read by position, not by tag, so DB, Table and Source must
        ' stay in the order SaveCustomReport writes them.
        Dim xmlTemplate As System.Xml.XmlNode
        Dim xmlList As XmlNodeList
        Dim xmlDoc As New XmlDocument
        'Handle some Error
        On Error GoTo L0

30:     If My.Computer.FileSystem.FileExists(strFullReportPath) Then
            ' With no resolver, Load reads only the file itself and does not fetch external DTDs
            ' or entities that the file refers to.
            xmlDoc.XmlResolver = Nothing
40:         xmlDoc.Load(strFullReportPath)

50:         xmlList = xmlDoc.GetElementsByTagName("VIEWSCHEMA")
60:         If Not xmlList Is Nothing Then
70:             If xmlList.Count > 0 Then
80:                 xmlTemplate = xmlList.Item(0).ChildNodes.Item(0)
90:                 strDBPath = xmlTemplate.InnerText
100:
110:                xmlTemplate = xmlList.Item(0).ChildNodes.Item(1)
120:                strTableName = xmlTemplate.InnerText

140:                xmlTemplate = xmlList.Item(0).ChildNodes.Item(2)
150:                blnChartingMode = CInt(xmlTemplate.InnerText)
                End If
            End If

            'Process each DIMENSION
180:        xmlList = xmlDoc.GetElementsByTagName("DIMENSIONS")
190:        If Not xmlList Is Nothing Then
200:            If xmlList.Count > 0 Then
210:                i = xmlList.Item(0).ChildNodes.Count

                    ' Children are read by index from 0 to Count-1, and FromText parses each
                    ' DIMENSION's text into one cViewField.
                    Dim f As Integer
220:                For f = 0 To i - 1
230:                    xmlTemplate = xmlList.Item(0).ChildNodes.Item(f)

240:                    Dim oViewField As New cViewField
250:                    oViewField.FromText(xmlTemplate.InnerText)

260:                    If Trim(colHierarchies.dicList.Contains(oViewField.DisplayName)) <> "" Then
270:                        colHierarchies.dicList.Add(oViewField, oViewField.DisplayName)
280:                    End If
290:                Next
300:            End If
310:        End If

            'Process each MEASURE
320:        xmlList = xmlDoc.GetElementsByTagName("MEASURES")
330:        If Not xmlList Is Nothing Then
340:            If xmlList.Count > 0 Then
350:                i = xmlList.Item(0).ChildNodes.Count

                    ' Measures are read the same way as dimensions. Later the grid only sets their
                    ' position and visibility, while the chart also pivots them.
                    Dim f As Integer
360:                For f = 0 To i - 1
370:                    xmlTemplate = xmlList.Item(0).ChildNodes.Item(f)

380:                    Dim oViewField As New cViewField
390:                    oViewField.FromText(xmlTemplate.InnerText)

400:                    If Trim(colMeasures.dicList.Contains(oViewField.DisplayName)) <> "" Then
420:                        colMeasures.dicList.Add(oViewField, oViewField.DisplayName)
430:                    End If
                    Next
                End If
            End If

450:        xmlDoc = Nothing
460:        Dim blnReloadDB As Boolean = False

480:        If IsOfflineCubeMode = False And Not Microsoft.VisualBasic.Right(LCase(strDBPath), 11) = "offlinecube" Then
490:            If objSelectedFields Is Nothing Then
500:                blnReloadDB = True
510:            Else
520:                If UCase(strDBPath) = UCase(objSelectedFields.DBPath) And UCase(strTableName) = UCase(objSelectedFields.TableName) Then
530:                    blnReloadDB = False
540:                Else
                        ' Only OK leads to a reload. Cancel jumps to Terminating and keeps the
                        ' current cube and layout unchanged.
                        Dim strAnswer As MsgBoxResult
550:                    strAnswer = MsgBox("The report view you selected is not related to the current cube data!" & vbCrLf & "Do you want to close the current cube and load the relevant cube from the database?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, STRPRODUCTNAME)

560:                    If strAnswer = MsgBoxResult.Ok Then
570:                        blnReloadDB = True
580:                    Else
590:                        GoTo Terminating
                        End If
620:                End If
630:            End If

640:            If Not (strDBPath = "") And Not strTableName = "" Then
650:                If blnReloadDB = True Then
660:                    Dim strSchemaPath As String = GetDBSchemaFile(strDBPath, strTableName)
670:                    If strSchemaPath <> "" Then
690:                        subLoadDB(strSchemaPath)
700:                    Else
710:                        CurrentViewFilePath = ""
720:                        MsgBox("The OLAP Schema file for this view does not exist!", MsgBoxStyle.Critical, STRPRODUCTNAME)
730:                        Exit Sub
                        End If
750:                End If
760:            Else
770:                CurrentViewFilePath = ""
780:                MsgBox("Invalid OLAP View file!", MsgBoxStyle.Critical, STRPRODUCTNAME)
790:                Exit Sub
                End If
810:        Else
820:            If Not strDBPath = "" Then
                    'Table from offline cube file
830:                If Microsoft.VisualBasic.Right(LCase(strDBPath), 11) = "offlinecube" Then
840:                    If Not ShowOpenOfflineCubeFile(strDBPath) Then
850:                        MsgBox("This OLAP report can't be opened because the offline cube from which the report was created, is not available!" & vbCrLf & vbCrLf & "Offline Cube: " & strDBPath, MsgBoxStyle.Critical, STRPRODUCTNAME)
860:                        GoTo Terminating
                        End If
                    End If
                End If
890:        End If

900:        If colHierarchies.dicList.Count > 0 And colMeasures.dicList.Count > 0 Then
910:            CurrentViewFilePath = strFullReportPath

920:            ShowReportGridDynamic(colHierarchies, colMeasures, blnChartingMode)

930:            ShowReportChartDynamic(colHierarchies, colMeasures, blnChartingMode)
940:        End If

950:    End If

' Shared exit for a cancelled reload, an unavailable offline cube and a report file that does not
' exist. In the last case nothing else has been done.
Terminating:
960:    colHierarchies = Nothing
970:    colMeasures = Nothing
        Exit Sub

' Malformed XML ends here. So does a VIEWSCHEMA with fewer than three children, because the
' missing child comes back as Nothing and reading its InnerText raises an error.
L0:
990:    modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMain.OpenCustomReport")
    End Sub

    ''' <summary>
    ''' Captures the layout of the selected tab and writes it as a view file. Hierarchies are kept
    ''' only when their State is neither hsNotInitialized nor hsInitialized, together with their
    ''' area and their place in it. Every active measure is kept with its measure position and list
    ''' index, and IsColumnField is True when the measure is hidden. Nothing is written unless at
    ''' least one hierarchy and one measure were captured.
    ''' </summary>
    Private Sub SaveOLAPViewFile(ByVal blnSaveAsInFile As Boolean)
        ' Saved as the view's Source flag. When the view is opened again, True makes the chart
        ' keep the stored areas and the grid swap them.
        Dim blnChartMode As Boolean = False
        Dim colHierarchies As New cViewFields
        Dim colMeasures As New cViewFields
        ' These stay Nothing when the selected tab's text is neither 'Chart' nor 'Grid'. The For
        ' Each over Nothing then raises an error and the save ends in the handler.
        Dim grdDimensions As TDimensions = Nothing
        Dim grdMeasures As TMeasures = Nothing
        ' Name typed in frmReportName. The path is GetOSAViewsFolder's result followed directly by
        ' this name and '.olapreport', with no separator added. For example, 'Sales' gives '<views
        ' folder>Sales.olapreport', and an existing file with that name is deleted first.
        Dim strReportFileName As String = ""
        Dim strFullReportPath As String = ""

        'Handle some Error
        On Error GoTo L0

        'Chart is active
10:     If tcOLAP.SelectedTab.Text = "Chart" Then
20:         grdDimensions = TolapChart1.Dimensions
30:         grdMeasures = TolapChart1.Measures
35:         blnChartMode = True
            'Grid is active
40:     ElseIf tcOLAP.SelectedTab.Text = "Grid" Then
50:         grdDimensions = TolapGrid1.Dimensions
60:         grdMeasures = TolapGrid1.Measures
65:         blnChartMode = False
70:     End If

100:    For Each objDimension As TDimension In grdDimensions
110:        For Each obj_Hierarchy As THierarchy In objDimension.Hierarchies
120:            If Not obj_Hierarchy.State = THierarchyState.hsNotInitialized And Not obj_Hierarchy.State = THierarchyState.hsInitialized Then
121:                Dim objHierarchy As New cViewField

122:                With objHierarchy
123:                    .DisplayName = obj_Hierarchy.DisplayName
124:                    If objDimension.Grid.AxesLayout.ColumnAxis.Contains(obj_Hierarchy) Then
125:                        .IsColumnField = True
126:                        .IndexNumber = objDimension.Grid.AxesLayout.ColumnAxis.IndexOf(obj_Hierarchy)
127:                    ElseIf objDimension.Grid.AxesLayout.RowAxis.Contains(obj_Hierarchy) Then
128:                        .IsColumnField = False
129:                        .IndexNumber = objDimension.Grid.AxesLayout.RowAxis.IndexOf(obj_Hierarchy)
                        End If
                    End With
                    'Add the hierarchy if it is not in the collection yet
130:                If Not colHierarchies.dicList.Contains(objHierarchy.DisplayName) Then
140:                    colHierarchies.dicList.Add(objHierarchy, objHierarchy.DisplayName)
150:                End If

170:            End If
180:        Next
190:    Next

200:    For Each obj_Measure As TMeasure In grdMeasures
210:        If obj_Measure.IsActive Then
212:            Dim oMeasure As New cViewField

213:            With oMeasure
214:                .DisplayName = obj_Measure.DisplayName
215:                .MeasurePosition = CInt(obj_Measure.Grid.AxesLayout.MeasurePosition)

216:                If obj_Measure.Visible = False Then
217:                    .IsColumnField = True
218:                Else
219:                    .IsColumnField = False
220:                End If

221:                If blnChartMode Then
222:                    .IndexNumber = TolapChart1.Measures.IndexOf(obj_Measure)
                    Else
224:                    .IndexNumber = TolapGrid1.Measures.IndexOf(obj_Measure)
                    End If
                End With

                'Add the measure if it is not in the collection yet
230:            If Not colMeasures.dicList.Contains(oMeasure.DisplayName) Then
240:                colMeasures.dicList.Add(oMeasure, oMeasure.DisplayName)
250:            End If

260:        End If
270:    Next

290:    If colHierarchies.dicList.Count > 0 And colMeasures.dicList.Count > 0 Then

            'Ask for the file path
291:        If blnSaveAsInFile Then
292:            strFullReportPath = ShowSaveReportViewToFile()
293:            CurrentViewFilePath = ""
294:        Else
                'Ask for the report name
301:            frmReportName.ShowDialog()
311:            strReportFileName = frmReportName.strReportName
312:            frmReportName.Dispose()

320:            If strReportFileName <> "" Then strFullReportPath = GetOSAViewsFolder() & strReportFileName & ".olapreport"

                'Check if a previous file exist with the same name and delete it
330:            If My.Computer.FileSystem.FileExists(strFullReportPath) Then
331:                My.Computer.FileSystem.DeleteFile(strFullReportPath)
332:            End If

                'Set Current View to this view
333:            CurrentViewFilePath = strFullReportPath
            End If

            ' An empty path skips the write, whether it comes from a cancelled Save As dialog or a
            ' blank report name. In the named case CurrentViewFilePath has already been set to
            ' that empty path.
            If strFullReportPath <> "" Then
338:            SaveCustomReport(strFullReportPath, colHierarchies, colMeasures, blnChartMode)
            End If
340:    End If

350:    colHierarchies = Nothing
360:    colMeasures = Nothing

        Exit Sub

' Failures from the name dialog, the file dialog or the delete of an earlier file end in the
' shared handler.
L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SaveOLAPViewFile")
    End Sub

    ''' <summary>
    ''' Writes a view as XML: an xml declaration, an OSAVIEW root, then VIEWSCHEMA with DB, Table
    ''' and Source, then DIMENSIONS and MEASURES. Each child of the last two holds one field's
    ''' ToText string. Each section is built on a detached element and cloned into the root. DB is
    ''' the database path while a database cube is open, the offline cube path in offline mode, and
    ''' empty otherwise. Table is empty unless a database cube is open, and an empty field list
    ''' leaves its section out.
    ''' </summary>
    Public Sub SaveCustomReport(ByVal strFullReportPath As String, ByRef colHierarchy As cViewFields, ByRef colMeasure As cViewFields, ByVal blnChartMode As Boolean)
        Dim strDB As String
        Dim xmlTemplate As System.Xml.XmlNode
        Dim doc As XmlDocument
        doc = New XmlDocument

        Dim xmlElem As System.Xml.XmlElement

        ' This test runs before On Error is set, so an empty path gives no file and no message.
        If strFullReportPath = "" Then
            Exit Sub
        End If

        'Handle some error
        On Error GoTo L0

360:    doc.AppendChild(doc.CreateProcessingInstruction("xml", "version=" & Chr(34) & "1.0" & Chr(34)))

440:    xmlElem = doc.CreateElement("OSAVIEW")

480:    xmlElem.SetAttribute("xmlns", "http://www.peldenor.com/xml")
490:    xmlElem.SetAttribute("xmlns:xsi", "http://www.w3.org/2001/XMLSchema-instance")
500:    xmlElem.SetAttribute("xsi:schemaLocation", "http://www.peldenor.com/xml/SCOREPORTS.xsd")

510:    doc.AppendChild(xmlElem)

530:    xmlElem = doc.CreateElement("VIEWSCHEMA")
540:    Dim strSelectedTable As String = ""
560:    strDB = ""

570:    If Not objSelectedFields Is Nothing Then
580:        strSelectedTable = objSelectedFields.TableName
590:        strDB = objSelectedFields.DBPath
600:    Else
610:        If IsOfflineCubeMode = True Then
620:            strDB = OfflineCubeFilePath
            End If
        End If

640:    xmlTemplate = xmlElem.AppendChild(doc.CreateElement("DB"))
650:    xmlTemplate.InnerText = strDB

670:    xmlTemplate = xmlElem.AppendChild(doc.CreateElement("Table"))
680:    xmlTemplate.InnerText = strSelectedTable

700:    xmlTemplate = xmlElem.AppendChild(doc.CreateElement("Source"))
710:    xmlTemplate.InnerText = CStr(CInt(blnChartMode))

720:    doc.DocumentElement.AppendChild(xmlElem.CloneNode(True))

730:    If colHierarchy.dicList.Count > 0 Then
740:        xmlElem = doc.CreateElement("DIMENSIONS")

750:        For Each viewField As cViewField In colHierarchy.dicList
770:            If viewField IsNot Nothing Then
780:                xmlTemplate = xmlElem.AppendChild(doc.CreateElement("DIMENSION"))
790:                xmlTemplate.InnerText = viewField.ToText
800:            End If
810:        Next

820:        doc.DocumentElement.AppendChild(xmlElem.CloneNode(True))
        End If

850:    If colMeasure.dicList.Count > 0 Then
860:        xmlElem = doc.CreateElement("MEASURES")

870:        For Each viewField As cViewField In colMeasure.dicList
890:            If viewField IsNot Nothing Then
900:                xmlTemplate = xmlElem.AppendChild(doc.CreateElement("MEASURE"))
910:                xmlTemplate.InnerText = viewField.ToText
920:            End If
930:        Next

940:        doc.DocumentElement.AppendChild(xmlElem.CloneNode(True))
950:    End If

960:    doc.Save(strFullReportPath)

970:    Exit Sub

' Save failures, such as a folder that does not exist, are reported through the shared handler.
' The caller gets no result telling it the write failed.
L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SaveCustomReport")
    End Sub

    ''' <summary>
    ''' The Exit menu runs SubEnd rather than closing the form.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        SubEnd()
    End Sub

    ''' <summary>
    ''' Shuts down by saving the layout and settings, dropping the child forms, clearing state and
    ''' layout, emptying the structure trees, detaching the data, and disposing the grid, chart,
    ''' cube and form. Assigning Nothing to a default form instance disposes it, and the next use
    ''' creates a fresh one. On Error Resume Next lets each step run even if an earlier one fails.
    ''' </summary>
    Private Sub SubEnd()
        'Handle some Error
        On Error Resume Next

        'Disposing the form raises no FormClosing, so save the layout and settings here
        SaveUISettings()
        SaveSettingsToRegistry()

        'Close all child forms
        If Not frmErrorReport Is Nothing Then
            frmErrorReport = Nothing
        End If

        If Not frmFavorites Is Nothing Then
            frmFavorites = Nothing
        End If

        If Not frmReportName Is Nothing Then
            frmReportName = Nothing
        End If

        If Not frmViews Is Nothing Then
            frmViews = Nothing
        End If

        CurrentViewFilePath = ""
        OfflineCubeFilePath = ""

        Call ResetGrid()

        Call ResetChart()

        'Remove the Dimensions from the Chart and grid
        TolapChart1.CubeStructureTree.Nodes.Clear()

        TolapGrid1.CubeStructureTree.Nodes.Clear()

        TolapCube1.DataSource = Nothing

        TolapGrid1.Dispose()
        TolapChart1.Dispose()
        TolapCube1.Dispose()

        Me.Dispose()
        MyBase.Finalize()

        objSelectedFields = Nothing

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Fits the tab control below the toolbar and across the form on every resize, except while
    ''' minimized. For example, a 1000 by 700 form with a toolbar at 24 that is 25 high gives a tab
    ''' control at top 49, 994 wide and 700-24-25-32 = 619 high.
    ''' </summary>
    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If WindowState <> FormWindowState.Minimized Then
            'Handle some Error
            On Error Resume Next

            tcOLAP.Top = tsOLAP.Top + tsOLAP.Height

            tcOLAP.Left = 0

            tcOLAP.Width = Me.Width - 6

            tcOLAP.Height = Me.Height - tsOLAP.Top - tsOLAP.Height - 32

            Err.Clear()
        End If
    End Sub

    Private Sub tsOpenSchema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpenSchema.Click
        OpenCubeSchemaFile()
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button both open views through OpenOLAPViewFile.
    ''' </summary>
    Private Sub OpenOLAPViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenOLAPViewToolStripMenuItem.Click
        OpenOLAPViewFile()
    End Sub

    Private Sub tsOpenView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsOpenView.Click
        OpenOLAPViewFile()
    End Sub

    ''' <summary>
    ''' Save by name: asks for a report name and stores the view in the views folder, replacing any
    ''' view of that name.
    ''' </summary>
    Private Sub SaveOLAPViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveOLAPViewToolStripMenuItem.Click
        SaveOLAPViewFile(False)
    End Sub

    ''' <summary>
    ''' Save As: asks for any file path and leaves no view marked as current.
    ''' </summary>
    Private Sub SaveOLAPViewAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveOLAPViewAsToolStripMenuItem.Click
        SaveOLAPViewFile(True)
    End Sub

    ''' <summary>
    ''' Empties the grid and chart but keeps the cube and its source loaded.
    ''' </summary>
    Private Sub EmptyChartGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmptyChartGridToolStripMenuItem.Click
        EmptyGridChartReset()
    End Sub

    Private Sub tsSaveView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSaveView.Click
        SaveOLAPViewFile(False)
    End Sub

    ''' <summary>
    ''' The menu item and the toolbar button both copy the selected tab's layout to the other tab.
    ''' </summary>
    Private Sub SynchronizeChartGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynchronizeChartGridToolStripMenuItem.Click
        SynchronizeView()
    End Sub

    Private Sub tsSyncChartGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsSyncChartGrid.Click
        SynchronizeView()
    End Sub

    ''' <summary>
    ''' Closes the cube without disposing it. The source state is cleared, both views are emptied,
    ''' and the cube loses its DataTable and becomes inactive. Grid and chart keep their link to the
    ''' cube, so a later database or offline load reuses the same object.
    ''' </summary>
    Private Sub CloseCubeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseCubeToolStripMenuItem.Click
        'Reset the CurrentView variable
        On Error Resume Next
        objSelectedFields = Nothing
        IsOfflineCubeMode = False
        CurrentViewFilePath = ""
        OfflineCubeFilePath = ""
        ResetGrid()
        ResetChart()
        TolapCube1.DataSource = Nothing
        TolapCube1.Active = False

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Shows the favorites dialog modally and reads the chosen path from it, then sets the default
    ''' instance to Nothing so the next call starts with no earlier selection. An empty path, as
    ''' when nothing was chosen, loads nothing.
    ''' </summary>
    Private Sub OpenCubeSchemaFile()
        'Handle some Error
        On Error GoTo L0

        'Open favorites
10:     frmFavorites.ShowDialog()

20:     Dim strCubeSchemaFilePath As String = frmFavorites.strSelectedSchemaPath

        'Free favorite memory
30:     frmFavorites = Nothing

40:     If strCubeSchemaFilePath <> "" Then
50:         subLoadDB(strCubeSchemaFilePath)
60:     End If
        Exit Sub

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "frmMain.OpenCubeSchemaFile")
    End Sub

    ''' <summary>
    ''' Tells the views dialog whether an offline cube is open before showing it. After the dialog
    ''' closes it reads the chosen path and hands it to OpenCustomReport, which lays out both grid
    ''' and chart.
    ''' </summary>
    Private Sub OpenOLAPViewFile()
        'Handle some Error
        On Error GoTo L0

        Dim strOLAPViewFilePath As String = ""

100:    frmViews.IsOfflineCubeMode = IsOfflineCubeMode
110:    frmViews.ShowDialog()

130:    strOLAPViewFilePath = frmViews.ViewFieldPath

140:    frmViews = Nothing
150:    If strOLAPViewFilePath <> "" Then
            'The function will open the view and display it into the grid and chart
160:        OpenCustomReport(strOLAPViewFilePath)
170:    End If
        Exit Sub

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.OpenOLAPViewFile")
    End Sub

    ''' <summary>
    ''' Copies the layout of the selected tab onto the other one and switches to it. Hierarchies and
    ''' measures are captured with the same rules as SaveOLAPViewFile. From the chart it rebuilds
    ''' the grid and selects tab index 0; from the grid it rebuilds the chart and selects tab index
    ''' 1. Nothing changes unless at least one placed hierarchy and one active measure were found.
    ''' </summary>
    Private Sub SynchronizeView()
        Dim colHierarchies As New cViewFields
        Dim colMeasures As New cViewFields
        Dim grdDimensions As TDimensions = Nothing
        Dim grdMeasures As TMeasures = Nothing
        ' Passed on as blnChartMode. True, meaning the chart is the source, makes
        ' ShowReportGridDynamic swap rows and columns, and False makes ShowReportChartDynamic swap
        ' them. In both directions the areas are therefore swapped.
        Dim blnChartMode As Boolean = False

        'Handle some Error
        On Error GoTo L0
        'Chart is active
10:     If tcOLAP.SelectedTab.Text = "Chart" Then
20:         grdDimensions = TolapChart1.Dimensions
30:         grdMeasures = TolapChart1.Measures
35:         blnChartMode = True
            'Grid is active
40:     ElseIf tcOLAP.SelectedTab.Text = "Grid" Then
50:         grdDimensions = TolapGrid1.Dimensions
60:         grdMeasures = TolapGrid1.Measures
65:         blnChartMode = False
70:     End If

100:    For Each objDimension As TDimension In grdDimensions
110:        For Each obj_Hierarchy As THierarchy In objDimension.Hierarchies
120:            If Not obj_Hierarchy.State = THierarchyState.hsNotInitialized And Not obj_Hierarchy.State = THierarchyState.hsInitialized Then
121:                Dim objHierarchy As New cViewField

122:                With objHierarchy
123:                    .DisplayName = obj_Hierarchy.DisplayName
124:                    If objDimension.Grid.AxesLayout.ColumnAxis.Contains(obj_Hierarchy) Then
125:                        .IsColumnField = True
126:                        .IndexNumber = objDimension.Grid.AxesLayout.ColumnAxis.IndexOf(obj_Hierarchy)
127:                    ElseIf objDimension.Grid.AxesLayout.RowAxis.Contains(obj_Hierarchy) Then
128:                        .IsColumnField = False
129:                        .IndexNumber = objDimension.Grid.AxesLayout.RowAxis.IndexOf(obj_Hierarchy)
                        End If
                    End With

                    'Add the hierarchy if it is not in the collection yet
130:                If Not colHierarchies.dicList.Contains(objHierarchy.DisplayName) Then
140:                    colHierarchies.dicList.Add(objHierarchy, objHierarchy.DisplayName)
150:                End If

170:            End If
180:        Next
190:    Next

200:    For Each obj_Measure As TMeasure In grdMeasures
210:        If obj_Measure.IsActive Then
212:            Dim oMeasure As New cViewField

213:            With oMeasure
214:                .DisplayName = obj_Measure.DisplayName
215:                .MeasurePosition = CInt(obj_Measure.Grid.AxesLayout.MeasurePosition)

216:                If obj_Measure.Visible = False Then
217:                    .IsColumnField = True
218:                Else
219:                    .IsColumnField = False
220:                End If

221:                If blnChartMode Then
222:                    .IndexNumber = TolapChart1.Measures.IndexOf(obj_Measure)
223:                Else
224:                    .IndexNumber = TolapGrid1.Measures.IndexOf(obj_Measure)
225:                End If

226:            End With

                'Add the measure if it is not in the collection yet
230:            If Not colMeasures.dicList.Contains(oMeasure.DisplayName) Then
240:                colMeasures.dicList.Add(oMeasure, oMeasure.DisplayName)
250:            End If

260:        End If
270:    Next

400:    If colHierarchies.dicList.Count > 0 And colMeasures.dicList.Count > 0 Then
            'Copy the Charting layout to the grid and the contrary
401:        If blnChartMode Then
                'Chart in this case
402:            ShowReportGridDynamic(colHierarchies, colMeasures, blnChartMode)
403:            tcOLAP.SelectedIndex = 0
            Else
                'Grid in this case
410:            ShowReportChartDynamic(colHierarchies, colMeasures, blnChartMode)
411:            tcOLAP.SelectedIndex = 1
            End If
420:    End If

430:    colHierarchies = Nothing

440:    colMeasures = Nothing

        Exit Sub

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.SynchronizeView")
    End Sub

    ''' <summary>
    ''' Empties both views and forgets the current view path, but keeps the cube and its data
    ''' loaded.
    ''' </summary>
    Private Sub EmptyGridChartReset()
        'Handle some Error
        On Error Resume Next

        CurrentViewFilePath = ""

        Call ResetGrid()

        Call ResetChart()

        Err.Clear()

    End Sub

    ''' <summary>
    ''' Writes the grid and chart layouts as XML files in the settings folder. fncClearEndSlash
    ''' keeps the joined path to a single backslash whether or not the folder ends in one, and a
    ''' failed write is ignored.
    ''' </summary>
    Private Sub SaveUISettings()
        'Handle some Error
        On Error Resume Next

        Dim strGridFilePath As String = fncClearEndSlash(GetOSASettingsFolder()) & "\" & CONT_GRID_UI_SETTINGS_FILE
        Dim strChartFilePath As String = fncClearEndSlash(GetOSASettingsFolder()) & "\" & CONT_CHART_UI_SETTINGS_FILE

        TolapGrid1.SaveAsXml(strGridFilePath)
        TolapChart1.SaveAsXml(strChartFilePath)

        Err.Clear()

    End Sub

    ''' <summary>
    ''' Reads back what SaveUISettings wrote. A layout is loaded only when its file exists, so on
    ''' the first run the controls keep their designer layout.
    ''' </summary>
    Private Sub OpenUISettings()
        'Handle some Error
        On Error Resume Next

        Dim strGridFilePath As String = fncClearEndSlash(GetOSASettingsFolder()) & "\" & CONT_GRID_UI_SETTINGS_FILE
        Dim strChartFilePath As String = fncClearEndSlash(GetOSASettingsFolder()) & "\" & CONT_CHART_UI_SETTINGS_FILE

        If My.Computer.FileSystem.FileExists(strGridFilePath) Then
            TolapGrid1.LoadDockFrom(strGridFilePath)
        End If
        If My.Computer.FileSystem.FileExists(strChartFilePath) Then
            TolapChart1.LoadDockFrom(strChartFilePath)
        End If

        Err.Clear()

    End Sub

    ''' <summary>
    ''' The grid, chart, cube, dialogs and tabs used throughout exist only after InitializeComponent
    ''' has run.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Opens Help.pdf from the executable's folder with the shell's default program, or shows a
    ''' message when the file is absent.
    ''' </summary>
    Private Sub HelpDocumentationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpDocumentationToolStripMenuItem.Click
        Dim strHelpFilePath As String = fncClearEndSlash(Application.StartupPath) & "\Help.pdf"
        If My.Computer.FileSystem.FileExists(strHelpFilePath) Then
            System.Diagnostics.Process.Start(strHelpFilePath)
        Else
            MsgBox("Help is not available in this beta version!")
        End If
    End Sub

    Private Sub tsResetChartGrid_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsResetChartGrid.Click
        EmptyGridChartReset()
    End Sub

    ''' <summary>
    ''' Opens the video tour page in the default browser through the shell.
    ''' </summary>
    Private Sub VideoTourToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VideoTourToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.peldenor.com/OLAPStatisticsAccess/videos/")
    End Sub

    Private Sub ContactUsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContactUsToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.peldenor.net/contact/")
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        frmAbout.ShowDialog()
    End Sub

    ''' <summary>
    ''' Called with no path, so ShowOpenOfflineCubeFile shows its own file dialog.
    ''' </summary>
    Private Sub LoadOfflineCubeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadOfflineCubeToolStripMenuItem.Click
        ShowOpenOfflineCubeFile()
    End Sub

    Private Sub LoadReportViewFromFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadReportViewFromFileToolStripMenuItem.Click
        ShowOpenReportViewFromFile()
    End Sub

    ''' <summary>
    ''' Uses the default argument, so the cube is saved compressed.
    ''' </summary>
    Private Sub GenerateOfflineCubeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GenerateOfflineCubeToolStripMenuItem.Click
        ShowSaveOfflineCubeToFile()
    End Sub

    ''' <summary>
    ''' Passes True, so SaveUncompressed writes the file.
    ''' </summary>
    Private Sub SaveCubeUncompressedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveCubeUncompressedToolStripMenuItem.Click
        ShowSaveOfflineCubeToFile(True)
    End Sub

    ''' <summary>
    ''' Saves the active cube to a file the user picks. It returns "" without a dialog when the cube
    ''' is inactive or the dialog is cancelled, and otherwise the chosen file name, which the callers
    ''' ignore. Both modes use the .offlinecube extension and differ only in filter caption and save
    ''' call, so the file name does not show which format it holds.
    ''' </summary>
    Private Function ShowSaveOfflineCubeToFile(Optional ByVal blnUnCompressed As Boolean = False) As String
        'Handle Some Errors
        On Error GoTo L0
        ' Returning before the dialog means an inactive cube is never written and the user sees no
        ' dialog.
        If TolapCube1.Active = False Then Return ""
10:     Dim strFilePath As String = ""

20:     With SaveFileDialog1
            If blnUnCompressed = True Then
30:             .Filter = "Offline Uncompressed Cube file (*.offlinecube)|*.offlinecube"
            Else
                .Filter = "Offline Compressed Cube file (*.offlinecube)|*.offlinecube"
            End If

40:         .FilterIndex = 0
50:
60:         .OverwritePrompt = True
70:         If .ShowDialog() = DialogResult.OK Then
80:             strFilePath = .FileName
            End If
        End With
100:    ShowSaveOfflineCubeToFile = strFilePath

120:    If strFilePath <> "" Then
            If blnUnCompressed = False Then
130:            TolapCube1.SaveCompressed(strFilePath)
            Else
                TolapCube1.SaveUncompressed(strFilePath)
            End If
140:    End If
        Exit Function

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowSaveOfflineCubeToFile")

    End Function

    ''' <summary>
    ''' Loads an offline cube file into the shared cube and switches to offline mode. It returns
    ''' True only when a given or chosen file exists and loads. On success it clears the database
    ''' schema and the current view, empties both views, loads while the cube is inactive,
    ''' reactivates it, and then relinks and refreshes grid and chart. A missing file returns False
    ''' with nothing changed. An error in Load also returns False, after the state has already been
    ''' cleared.
    ''' </summary>
    Private Function ShowOpenOfflineCubeFile(Optional ByVal strCubeFilePath As String = "") As Boolean
        'Handle Some Errors
        On Error GoTo L0
10:     Dim strFilePath As String = ""

        ' An explicit path, as OpenCustomReport passes, skips the dialog, and the file's existence
        ' is still checked below.
        If strCubeFilePath = "" Then
20:         With OpenFileDialog1
30:             .Filter = "Offline Cube file (*.offlinecube)|*.offlinecube"
40:             .FilterIndex = 0
50:             .Multiselect = False
60:
70:             If .ShowDialog() = DialogResult.OK Then
80:                 strFilePath = .FileName
                End If
            End With
        Else
81:         strFilePath = strCubeFilePath
        End If

90:     ShowOpenOfflineCubeFile = False
100:    If strFilePath <> "" Then
110:        If My.Computer.FileSystem.FileExists(strFilePath) = True Then
130:            objSelectedFields = Nothing
140:            CurrentViewFilePath = ""
141:            OfflineCubeFilePath = strFilePath

150:            ResetGrid()
160:            ResetChart()

250:            TolapCube1.Active = False
240:            TolapCube1.Load(strFilePath)
241:            TolapCube1.Active = True

260:            TolapGrid1.Cube = TolapCube1
270:            TolapGrid1.Refresh()

280:            TolapChart1.Cube = TolapCube1
290:            TolapChart1.Refresh()

300:            IsOfflineCubeMode = True

310:            ShowOpenOfflineCubeFile = True
            End If
        End If

        Exit Function

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowOpenOfflineCubeFile")

    End Function

    ''' <summary>
    ''' Lets the user pick a .olapreport file from anywhere and opens it with OpenCustomReport,
    ''' which checks again that the file exists.
    ''' </summary>
    Private Sub ShowOpenReportViewFromFile()
        'Handle some Error
        On Error GoTo L0
10:     Dim strSelectedFilePath As String = ""

20:     With OpenFileDialog1
30:         .Filter = "OLAP Report View (*.olapreport)|*.olapreport"
40:         .FilterIndex = 0
50:         .Multiselect = False
60:
70:         If .ShowDialog() = DialogResult.OK Then
80:             strSelectedFilePath = .FileName
            End If
        End With

100:    If strSelectedFilePath <> "" Then
110:        If My.Computer.FileSystem.FileExists(strSelectedFilePath) = True Then
120:            OpenCustomReport(strSelectedFilePath)
130:        End If
140:    End If

        Exit Sub

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowOpenReportViewFromFile")
    End Sub

    ''' <summary>
    ''' Returns the path chosen in the save dialog, or "" on cancel. The dialog itself asks before
    ''' overwriting, so this path needs no delete step.
    ''' </summary>
    Private Function ShowSaveReportViewToFile() As String
        'Handle Some Errors
        On Error GoTo L0
10:     Dim strFilePath As String = ""

20:     With SaveFileDialog1
30:         .Filter = "OLAP Report View (*.olapreport)|*.olapreport"
40:         .FilterIndex = 0
50:
60:         .OverwritePrompt = True
70:         If .ShowDialog() = DialogResult.OK Then
80:             strFilePath = .FileName
            End If
        End With

100:    ShowSaveReportViewToFile = strFilePath

        Exit Function

L0:     modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fMain.ShowSaveReportViewToFile")

    End Function

    ''' <summary>
    ''' Each option is a named value under a per-user key, with one key for the grid and one for the
    ''' chart. Both keys must keep the same value names that ReadSettingsFromRegistry asks for.
    ''' </summary>
    Private Sub WriteGridSettings(ByVal strFieldName As String, ByVal strValue As String)
        WriteToRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\OLAPStatisticsReporting\GridSettings", strFieldName, strValue)
    End Sub
    Private Sub WriteChartSettings(ByVal strFieldName As String, ByVal strValue As String)
        WriteToRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\OLAPStatisticsReporting\ChartSettings", strFieldName, strValue)
    End Sub
    ''' <summary>
    ''' Return Object, which ReadSettingsFromRegistry converts with CType, CBool, CStr or CInt as
    ''' each option needs.
    ''' </summary>
    Private Function ReadGridSettings(ByVal strRegField As String) As Object
        ReadGridSettings = ReadFromRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\OLAPStatisticsReporting\GridSettings", strRegField)
    End Function
    Private Function ReadChartSettings(ByVal strRegField As String) As Object
        ReadChartSettings = ReadFromRegistry(RegistryHive.CurrentUser, "Software\PeldeNor\OLAPStatisticsReporting\ChartSettings", strRegField)
    End Function

    ''' <summary>
    ''' Writes "family,size,style,unit", with style and unit as numbers. For example, Arial 9 point
    ''' Bold in GraphicsUnit.Point gives "Arial,9,1,3", and 8.25 points is written "8.25" whatever the
    ''' system's decimal separator. The size comes from SizeInPoints, while the unit is the font's
    ''' own unit.
    ''' </summary>
    Private Function FontToString(ByVal oFont As Font) As String
        FontToString = oFont.FontFamily.Name & "," & oFont.SizeInPoints.ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & CInt(oFont.Style) & "," & oFont.Unit
    End Function

    ''' <summary>
    ''' Rebuilds a font from FontToString's text by splitting on commas into family, size, style and
    ''' unit. Val always reads a period as the decimal point, so '8.25' gives 8.25 on any system. A
    ''' family name containing a comma shifts the parts, and text with fewer than four parts raises
    ''' an index error. The caller's Resume Next then leaves that font unchanged.
    ''' </summary>
    Private Function GetFontFromString(ByVal strFontString As String) As Font
        ' Split returns one element for an empty string, so an empty setting fails on the size
        ' part.
        Dim arrFontParts As Object = Split(strFontString, ",")
        GetFontFromString = New System.Drawing.Font(CStr(arrFontParts(0)), CSng(Val(arrFontParts(1))), CType(CInt(arrFontParts(2)), FontStyle), CType(CInt(arrFontParts(3)), GraphicsUnit))
    End Function

    ''' <summary>
    ''' Writes every export option of the grid, then the same set for the chart, all as strings.
    ''' Enums are written through CStr as their numbers, booleans as 'True' or 'False', colors as
    ''' signed ARGB integers, and fonts through FontToString. For example, opaque white is stored as
    ''' -1. Resume Next lets each remaining value be written when one fails.
    ''' </summary>
    Private Sub SaveSettingsToRegistry()
        'Handle Some Errors
        On Error Resume Next

        'Grid Settings to registry
        With TolapGrid1
            ' CStr of an enum gives its underlying number, which is the form
            ' ReadSettingsFromRegistry converts back.
            WriteGridSettings("Skin", CStr(.OLAPExport.Skin))
            WriteGridSettings("Author", .OLAPExport.Options.Author)
            WriteGridSettings("Title", .OLAPExport.Options.Title)
            WriteGridSettings("PageOrientation", CStr(.OLAPExport.Options.PageOrientation))
            WriteGridSettings("PageBreakeMode", CStr(.OLAPExport.Options.PageBreakeMode))
            WriteGridSettings("PrintColCaptions", CStr(.OLAPExport.Options.PrintColCaptions))
            WriteGridSettings("PrintRowCaptions", CStr(.OLAPExport.Options.PrintRowCaptions))
            WriteGridSettings("Unit", CStr(.OLAPExport.Options.Unit))
            WriteGridSettings("CellCaptionView.AlignLine", CStr(.OLAPExport.Options.CellCaptionView.AlignLine))
            WriteGridSettings("CellCaptionView.AlignText", CStr(.OLAPExport.Options.CellCaptionView.AlignText))
            ' ToArgb packs alpha, red, green and blue into one signed integer, and FromArgb in
            ' ReadSettingsFromRegistry rebuilds the same values as an unnamed color.
            WriteGridSettings("CellCaptionView.Background", CStr(.OLAPExport.Options.CellCaptionView.Background.ToArgb))
            WriteGridSettings("CellCaptionView.BorderColor", CStr(.OLAPExport.Options.CellCaptionView.BorderColor.ToArgb))
            ' Registry value names ignore case, so 'CellCaptionView.font' here and in
            ' ReadSettingsFromRegistry refers to the same value as any other capitalization.
            WriteGridSettings("CellCaptionView.font", FontToString(.OLAPExport.Options.CellCaptionView.Font))
            WriteGridSettings("CellCaptionView.ForeColor", CStr(.OLAPExport.Options.CellCaptionView.ForeColor.ToArgb))
            WriteGridSettings("CellDataTotalView.AlignLine", CStr(.OLAPExport.Options.CellDataTotalView.AlignLine))
            WriteGridSettings("CellDataTotalView.AlignText", CStr(.OLAPExport.Options.CellDataTotalView.AlignText))
            WriteGridSettings("CellDataTotalView.Background", CStr(.OLAPExport.Options.CellDataTotalView.Background.ToArgb))
            WriteGridSettings("CellDataTotalView.BorderColor", CStr(.OLAPExport.Options.CellDataTotalView.BorderColor.ToArgb))
            WriteGridSettings("CellDataTotalView.Font", FontToString(.OLAPExport.Options.CellDataTotalView.Font))
            WriteGridSettings("CellDataTotalView.ForeColor", CStr(.OLAPExport.Options.CellDataTotalView.ForeColor.ToArgb))
            WriteGridSettings("CellDataView.AlignLine", CStr(.OLAPExport.Options.CellDataView.AlignLine))
            WriteGridSettings("CellDataView.AlignText", CStr(.OLAPExport.Options.CellDataView.AlignText))
            WriteGridSettings("CellDataView.Background", CStr(.OLAPExport.Options.CellDataView.Background.ToArgb))
            WriteGridSettings("CellDataView.BorderColor", CStr(.OLAPExport.Options.CellDataView.BorderColor.ToArgb))
            WriteGridSettings("CellDataView.Font", FontToString(.OLAPExport.Options.CellDataView.Font))
            WriteGridSettings("CellDataView.ForeColor", CStr(.OLAPExport.Options.CellDataView.ForeColor.ToArgb))
            WriteGridSettings("CellGroupView.AlignLine", CStr(.OLAPExport.Options.CellGroupView.AlignLine))
            WriteGridSettings("CellGroupView.AlignText", CStr(.OLAPExport.Options.CellGroupView.AlignText))
            WriteGridSettings("CellGroupView.Background", CStr(.OLAPExport.Options.CellGroupView.Background.ToArgb))
            WriteGridSettings("CellGroupView.BorderColor", CStr(.OLAPExport.Options.CellGroupView.BorderColor.ToArgb))
            WriteGridSettings("CellGroupView.Font", FontToString(.OLAPExport.Options.CellGroupView.Font))
            WriteGridSettings("CellGroupView.ForeColor", CStr(.OLAPExport.Options.CellGroupView.ForeColor.ToArgb))
            WriteGridSettings("CellMemberTotalView.AlignLine", CStr(.OLAPExport.Options.CellMemberTotalView.AlignLine))
            WriteGridSettings("CellMemberTotalView.AlignText", CStr(.OLAPExport.Options.CellMemberTotalView.AlignText))
            WriteGridSettings("CellMemberTotalView.Background", CStr(.OLAPExport.Options.CellMemberTotalView.Background.ToArgb))
            WriteGridSettings("CellMemberTotalView.BorderColor", CStr(.OLAPExport.Options.CellMemberTotalView.BorderColor.ToArgb))
            WriteGridSettings("CellMemberTotalView.Font", FontToString(.OLAPExport.Options.CellMemberTotalView.Font))
            WriteGridSettings("CellMemberTotalView.ForeColor", CStr(.OLAPExport.Options.CellMemberTotalView.ForeColor.ToArgb))
            WriteGridSettings("CellMemberView.AlignLine", CStr(.OLAPExport.Options.CellMemberView.AlignLine))
            WriteGridSettings("CellMemberView.AlignText", CStr(.OLAPExport.Options.CellMemberView.AlignText))
            WriteGridSettings("CellMemberView.Background", CStr(.OLAPExport.Options.CellMemberView.Background.ToArgb))
            WriteGridSettings("CellMemberView.BorderColor", CStr(.OLAPExport.Options.CellMemberView.BorderColor.ToArgb))
            WriteGridSettings("CellMemberView.Font", FontToString(.OLAPExport.Options.CellMemberView.Font))
            WriteGridSettings("CellMemberView.ForeColor", CStr(.OLAPExport.Options.CellMemberView.ForeColor.ToArgb))
        End With

        'Chart Settings to registry
        With TolapChart1
            ' The chart uses the same value names as the grid under its own key, so each control
            ' keeps its own export options.
            WriteChartSettings("Skin", CStr(.OLAPExport.Skin))
            WriteChartSettings("Author", .OLAPExport.Options.Author)
            WriteChartSettings("Title", .OLAPExport.Options.Title)
            WriteChartSettings("PageOrientation", CStr(.OLAPExport.Options.PageOrientation))
            WriteChartSettings("PageBreakeMode", CStr(.OLAPExport.Options.PageBreakeMode))
            WriteChartSettings("PrintColCaptions", CStr(.OLAPExport.Options.PrintColCaptions))
            WriteChartSettings("PrintRowCaptions", CStr(.OLAPExport.Options.PrintRowCaptions))
            WriteChartSettings("Unit", CStr(.OLAPExport.Options.Unit))
            WriteChartSettings("CellCaptionView.AlignLine", CStr(.OLAPExport.Options.CellCaptionView.AlignLine))
            WriteChartSettings("CellCaptionView.AlignText", CStr(.OLAPExport.Options.CellCaptionView.AlignText))
            WriteChartSettings("CellCaptionView.Background", CStr(.OLAPExport.Options.CellCaptionView.Background.ToArgb))
            WriteChartSettings("CellCaptionView.BorderColor", CStr(.OLAPExport.Options.CellCaptionView.BorderColor.ToArgb))
            WriteChartSettings("CellCaptionView.font", FontToString(.OLAPExport.Options.CellCaptionView.Font))
            WriteChartSettings("CellCaptionView.ForeColor", CStr(.OLAPExport.Options.CellCaptionView.ForeColor.ToArgb))
            WriteChartSettings("CellDataTotalView.AlignLine", CStr(.OLAPExport.Options.CellDataTotalView.AlignLine))
            WriteChartSettings("CellDataTotalView.AlignText", CStr(.OLAPExport.Options.CellDataTotalView.AlignText))
            WriteChartSettings("CellDataTotalView.Background", CStr(.OLAPExport.Options.CellDataTotalView.Background.ToArgb))
            WriteChartSettings("CellDataTotalView.BorderColor", CStr(.OLAPExport.Options.CellDataTotalView.BorderColor.ToArgb))
            WriteChartSettings("CellDataTotalView.Font", FontToString(.OLAPExport.Options.CellDataTotalView.Font))
            WriteChartSettings("CellDataTotalView.ForeColor", CStr(.OLAPExport.Options.CellDataTotalView.ForeColor.ToArgb))
            WriteChartSettings("CellDataView.AlignLine", CStr(.OLAPExport.Options.CellDataView.AlignLine))
            WriteChartSettings("CellDataView.AlignText", CStr(.OLAPExport.Options.CellDataView.AlignText))
            WriteChartSettings("CellDataView.Background", CStr(.OLAPExport.Options.CellDataView.Background.ToArgb))
            WriteChartSettings("CellDataView.BorderColor", CStr(.OLAPExport.Options.CellDataView.BorderColor.ToArgb))
            WriteChartSettings("CellDataView.Font", FontToString(.OLAPExport.Options.CellDataView.Font))
            WriteChartSettings("CellDataView.ForeColor", CStr(.OLAPExport.Options.CellDataView.ForeColor.ToArgb))
            WriteChartSettings("CellGroupView.AlignLine", CStr(.OLAPExport.Options.CellGroupView.AlignLine))
            WriteChartSettings("CellGroupView.AlignText", CStr(.OLAPExport.Options.CellGroupView.AlignText))
            WriteChartSettings("CellGroupView.Background", CStr(.OLAPExport.Options.CellGroupView.Background.ToArgb))
            WriteChartSettings("CellGroupView.BorderColor", CStr(.OLAPExport.Options.CellGroupView.BorderColor.ToArgb))
            WriteChartSettings("CellGroupView.Font", FontToString(.OLAPExport.Options.CellGroupView.Font))
            WriteChartSettings("CellGroupView.ForeColor", CStr(.OLAPExport.Options.CellGroupView.ForeColor.ToArgb))
            WriteChartSettings("CellMemberTotalView.AlignLine", CStr(.OLAPExport.Options.CellMemberTotalView.AlignLine))
            WriteChartSettings("CellMemberTotalView.AlignText", CStr(.OLAPExport.Options.CellMemberTotalView.AlignText))
            WriteChartSettings("CellMemberTotalView.Background", CStr(.OLAPExport.Options.CellMemberTotalView.Background.ToArgb))
            WriteChartSettings("CellMemberTotalView.BorderColor", CStr(.OLAPExport.Options.CellMemberTotalView.BorderColor.ToArgb))
            WriteChartSettings("CellMemberTotalView.Font", FontToString(.OLAPExport.Options.CellMemberTotalView.Font))
            WriteChartSettings("CellMemberTotalView.ForeColor", CStr(.OLAPExport.Options.CellMemberTotalView.ForeColor.ToArgb))
            WriteChartSettings("CellMemberView.AlignLine", CStr(.OLAPExport.Options.CellMemberView.AlignLine))
            WriteChartSettings("CellMemberView.AlignText", CStr(.OLAPExport.Options.CellMemberView.AlignText))
            WriteChartSettings("CellMemberView.Background", CStr(.OLAPExport.Options.CellMemberView.Background.ToArgb))
            WriteChartSettings("CellMemberView.BorderColor", CStr(.OLAPExport.Options.CellMemberView.BorderColor.ToArgb))
            WriteChartSettings("CellMemberView.Font", FontToString(.OLAPExport.Options.CellMemberView.Font))
            WriteChartSettings("CellMemberView.ForeColor", CStr(.OLAPExport.Options.CellMemberView.ForeColor.ToArgb))
        End With

        Err.Clear()
    End Sub

    ''' <summary>
    ''' Applies the stored export options to grid and chart at load. Each value is converted back
    ''' with the matching conversion: CType to the enum, CBool, CInt then FromArgb, or
    ''' GetFontFromString. Resume Next skips any single value that is missing or cannot be
    ''' converted, and that option keeps whatever the control had. Only the grid key is tested for
    ''' presence, so a chart key missing on its own is not rewritten first.
    ''' </summary>
    Private Sub ReadSettingsFromRegistry()
        'Handle Some Errors
        On Error Resume Next

        'Read settings from Registry
        'Populate the registry if default settings are not present
        If KeyExists(RegistryHive.CurrentUser, "Software\PeldeNor\OLAPStatisticsReporting\GridSettings") = False Then
            ' When the grid key is missing, the controls' current values are written first, so a
            ' new user starts from the designer values and the reads below find them.
            SaveSettingsToRegistry()
        End If

        With TolapGrid1
            .OLAPExport.Skin = CType(ReadGridSettings("Skin"), TSkinType)
            .OLAPExport.Options.Author = CStr(ReadGridSettings("Author"))
            .OLAPExport.Options.Title = CStr(ReadGridSettings("Title"))
            .OLAPExport.Options.PageOrientation = CType(ReadGridSettings("PageOrientation"), TPageOrientation)
            .OLAPExport.Options.PageBreakeMode = CType(ReadGridSettings("PageBreakeMode"), TPageBreakMode)
            ' CBool reads back the 'True' or 'False' text that CStr wrote.
            .OLAPExport.Options.PrintColCaptions = CBool(ReadGridSettings("PrintColCaptions"))
            .OLAPExport.Options.PrintRowCaptions = CBool(ReadGridSettings("PrintRowCaptions"))
            .OLAPExport.Options.Unit = CType(ReadGridSettings("Unit"), TMeasureUnits)
            .OLAPExport.Options.CellCaptionView.AlignLine = CType(ReadGridSettings("CellCaptionView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellCaptionView.AlignText = CType(ReadGridSettings("CellCaptionView.AlignText"), System.Drawing.StringAlignment)
            ' CInt turns the signed ARGB text back into the integer FromArgb needs, so '-1' gives
            ' opaque white.
            .OLAPExport.Options.CellCaptionView.Background = Color.FromArgb(CInt(ReadGridSettings("CellCaptionView.Background")))
            .OLAPExport.Options.CellCaptionView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellCaptionView.BorderColor")))
            .OLAPExport.Options.CellCaptionView.Font = GetFontFromString(CStr(ReadGridSettings("CellCaptionView.font")))
            .OLAPExport.Options.CellCaptionView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellCaptionView.ForeColor")))
            .OLAPExport.Options.CellDataTotalView.AlignLine = CType(ReadGridSettings("CellDataTotalView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataTotalView.AlignText = CType(ReadGridSettings("CellDataTotalView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataTotalView.Background = Color.FromArgb(CInt(ReadGridSettings("CellDataTotalView.Background")))
            .OLAPExport.Options.CellDataTotalView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellDataTotalView.BorderColor")))
            .OLAPExport.Options.CellDataTotalView.Font = GetFontFromString(CStr(ReadGridSettings("CellDataTotalView.Font")))
            .OLAPExport.Options.CellDataTotalView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellDataTotalView.ForeColor")))
            .OLAPExport.Options.CellDataView.AlignLine = CType(ReadGridSettings("CellDataView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataView.AlignText = CType(ReadGridSettings("CellDataView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataView.Background = Color.FromArgb(CInt(ReadGridSettings("CellDataView.Background")))
            .OLAPExport.Options.CellDataView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellDataView.BorderColor")))
            .OLAPExport.Options.CellDataView.Font = GetFontFromString(CStr(ReadGridSettings("CellDataView.Font")))
            .OLAPExport.Options.CellDataView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellDataView.ForeColor")))
            .OLAPExport.Options.CellGroupView.AlignLine = CType(ReadGridSettings("CellGroupView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellGroupView.AlignText = CType(ReadGridSettings("CellGroupView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellGroupView.Background = Color.FromArgb(CInt(ReadGridSettings("CellGroupView.Background")))
            .OLAPExport.Options.CellGroupView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellGroupView.BorderColor")))
            .OLAPExport.Options.CellGroupView.Font = GetFontFromString(CStr(ReadGridSettings("CellGroupView.Font")))
            .OLAPExport.Options.CellGroupView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellGroupView.ForeColor")))
            .OLAPExport.Options.CellMemberTotalView.AlignLine = CType(ReadGridSettings("CellMemberTotalView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberTotalView.AlignText = CType(ReadGridSettings("CellMemberTotalView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberTotalView.Background = Color.FromArgb(CInt(ReadGridSettings("CellMemberTotalView.Background")))
            .OLAPExport.Options.CellMemberTotalView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellMemberTotalView.BorderColor")))
            .OLAPExport.Options.CellMemberTotalView.Font = GetFontFromString(CStr(ReadGridSettings("CellMemberTotalView.Font")))
            .OLAPExport.Options.CellMemberTotalView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellMemberTotalView.ForeColor")))
            .OLAPExport.Options.CellMemberView.AlignLine = CType(ReadGridSettings("CellMemberView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberView.AlignText = CType(ReadGridSettings("CellMemberView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberView.Background = Color.FromArgb(CInt(ReadGridSettings("CellMemberView.Background")))
            .OLAPExport.Options.CellMemberView.BorderColor = Color.FromArgb(CInt(ReadGridSettings("CellMemberView.BorderColor")))
            .OLAPExport.Options.CellMemberView.Font = GetFontFromString(CStr(ReadGridSettings("CellMemberView.Font")))
            .OLAPExport.Options.CellMemberView.ForeColor = Color.FromArgb(CInt(ReadGridSettings("CellMemberView.ForeColor")))
        End With

        ' Same reads from the chart key. A bad color or font string here leaves only that one
        ' chart option unchanged.
        With TolapChart1
            .OLAPExport.Skin = CType(ReadChartSettings("Skin"), TSkinType)
            .OLAPExport.Options.Author = CStr(ReadChartSettings("Author"))
            .OLAPExport.Options.Title = CStr(ReadChartSettings("Title"))
            .OLAPExport.Options.PageOrientation = CType(ReadChartSettings("PageOrientation"), TPageOrientation)
            .OLAPExport.Options.PageBreakeMode = CType(ReadChartSettings("PageBreakeMode"), TPageBreakMode)
            .OLAPExport.Options.PrintColCaptions = CBool(ReadChartSettings("PrintColCaptions"))
            .OLAPExport.Options.PrintRowCaptions = CBool(ReadChartSettings("PrintRowCaptions"))
            .OLAPExport.Options.Unit = CType(ReadChartSettings("Unit"), TMeasureUnits)
            .OLAPExport.Options.CellCaptionView.AlignLine = CType(ReadChartSettings("CellCaptionView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellCaptionView.AlignText = CType(ReadChartSettings("CellCaptionView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellCaptionView.Background = Color.FromArgb(CInt(ReadChartSettings("CellCaptionView.Background")))
            .OLAPExport.Options.CellCaptionView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellCaptionView.BorderColor")))
            .OLAPExport.Options.CellCaptionView.Font = GetFontFromString(CStr(ReadChartSettings("CellCaptionView.font")))
            .OLAPExport.Options.CellCaptionView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellCaptionView.ForeColor")))
            .OLAPExport.Options.CellDataTotalView.AlignLine = CType(ReadChartSettings("CellDataTotalView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataTotalView.AlignText = CType(ReadChartSettings("CellDataTotalView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataTotalView.Background = Color.FromArgb(CInt(ReadChartSettings("CellDataTotalView.Background")))
            .OLAPExport.Options.CellDataTotalView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellDataTotalView.BorderColor")))
            .OLAPExport.Options.CellDataTotalView.Font = GetFontFromString(CStr(ReadChartSettings("CellDataTotalView.Font")))
            .OLAPExport.Options.CellDataTotalView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellDataTotalView.ForeColor")))
            .OLAPExport.Options.CellDataView.AlignLine = CType(ReadChartSettings("CellDataView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataView.AlignText = CType(ReadChartSettings("CellDataView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellDataView.Background = Color.FromArgb(CInt(ReadChartSettings("CellDataView.Background")))
            .OLAPExport.Options.CellDataView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellDataView.BorderColor")))
            .OLAPExport.Options.CellDataView.Font = GetFontFromString(CStr(ReadChartSettings("CellDataView.Font")))
            .OLAPExport.Options.CellDataView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellDataView.ForeColor")))
            .OLAPExport.Options.CellGroupView.AlignLine = CType(ReadChartSettings("CellGroupView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellGroupView.AlignText = CType(ReadChartSettings("CellGroupView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellGroupView.Background = Color.FromArgb(CInt(ReadChartSettings("CellGroupView.Background")))
            .OLAPExport.Options.CellGroupView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellGroupView.BorderColor")))
            .OLAPExport.Options.CellGroupView.Font = GetFontFromString(CStr(ReadChartSettings("CellGroupView.Font")))
            .OLAPExport.Options.CellGroupView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellGroupView.ForeColor")))
            .OLAPExport.Options.CellMemberTotalView.AlignLine = CType(ReadChartSettings("CellMemberTotalView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberTotalView.AlignText = CType(ReadChartSettings("CellMemberTotalView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberTotalView.Background = Color.FromArgb(CInt(ReadChartSettings("CellMemberTotalView.Background")))
            .OLAPExport.Options.CellMemberTotalView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellMemberTotalView.BorderColor")))
            .OLAPExport.Options.CellMemberTotalView.Font = GetFontFromString(CStr(ReadChartSettings("CellMemberTotalView.Font")))
            .OLAPExport.Options.CellMemberTotalView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellMemberTotalView.ForeColor")))
            .OLAPExport.Options.CellMemberView.AlignLine = CType(ReadChartSettings("CellMemberView.AlignLine"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberView.AlignText = CType(ReadChartSettings("CellMemberView.AlignText"), System.Drawing.StringAlignment)
            .OLAPExport.Options.CellMemberView.Background = Color.FromArgb(CInt(ReadChartSettings("CellMemberView.Background")))
            .OLAPExport.Options.CellMemberView.BorderColor = Color.FromArgb(CInt(ReadChartSettings("CellMemberView.BorderColor")))
            .OLAPExport.Options.CellMemberView.Font = GetFontFromString(CStr(ReadChartSettings("CellMemberView.Font")))
            .OLAPExport.Options.CellMemberView.ForeColor = Color.FromArgb(CInt(ReadChartSettings("CellMemberView.ForeColor")))
        End With

        Err.Clear()

    End Sub

End Class
