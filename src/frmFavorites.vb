''' <summary>
''' Lists the saved cube schema files found in the "OLAP Statistics and Reporting" folder under the
''' user's Documents and lets the user pick one to load or delete. Each file is read and scanned for
''' its "DB:=" and "Table:=" lines, and its full path is stored in the item's Tag. Load and Remove
''' are enabled only while an item is selected. Load copies the chosen path into
''' strSelectedSchemaPath and hides the form, while Cancel clears the path first. Errors are passed
''' to subGlobalErrorHandler along with the failing line number.
''' </summary>
Public Class frmFavorites

    ''' <summary>
    ''' Set to empty on every reload and on Cancel, so an empty value after the form hides means no
    ''' file was chosen.
    ''' </summary>
    Public strSelectedSchemaPath As String = "" 'this is the path to the schema file that the user would like to open

    Private Sub frmFavorites_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo Hell

        Call LoadAllSchemaFiles()


Exit Sub
Hell:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.frmFavorites_Load")
    End Sub

    Public Sub LoadAllSchemaFiles()
        On Error GoTo Hell


        Dim strSchemaDirPath As String
        Dim strFileContents As String
        Dim oFile As IO.FileInfo
        Dim oDirectory As IO.DirectoryInfo

        ' Rebuilding the list leaves nothing selected, so the buttons and the selected path are
        ' reset to match.
        lv.Items.Clear()
        Me.cmdLoad.Enabled = False
        Me.cmdRemove.Enabled = False
        Me.strSelectedSchemaPath = "" 'reset the path to the selected schema file
        strSchemaDirPath = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        strFileContents = ""

        strSchemaDirPath = fncClearEndSlash(strSchemaDirPath) & "\" & "OLAP Statistics and Reporting"
        ' If the folder is missing, the list stays empty and no error is raised.
        If My.Computer.FileSystem.DirectoryExists(strSchemaDirPath) Then
            oDirectory = My.Computer.FileSystem.GetDirectoryInfo(strSchemaDirPath) 'get the info for the directory
            For Each oFile In oDirectory.GetFiles
                ' Lowercasing the extension makes ".OLAPSCHEMA" match as well.
                If LCase(oFile.Extension) = ".olapschema" Then
                    strFileContents = IO.File.ReadAllText(oFile.FullName)
                    Call AddItemToListView(strFileContents, oFile.FullName)
                End If
            Next
        End If


Exit Sub
hell:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.LoadAllSchemaFiles")
    End Sub

    Public Sub AddItemToListView(ByVal StringToParse As String, ByVal strSchemaFilePath As String)
        Dim strDB As String = ""
        Dim lvItem As Windows.Forms.ListViewItem
        Dim strFactTable As String = ""

        On Error GoTo hell

90:     Dim arrLines As Object = Split(StringToParse, vbCrLf)
110:    For Each strLine As String In arrLines 'run over each line
120:        If InStr(strLine, "DB:=") > 0 Then
130:            strDB = Replace(strLine, "DB:=", "")
140:        ElseIf InStr(strLine, "Table:=") > 0 Then
150:            strFactTable = Replace(strLine, "Table:=", "")
            End If
        Next

170:    lvItem = lv.Items.Add(strSchemaFilePath, fncGetFileName(strDB), "cube")
        lvItem.Tag = strSchemaFilePath
180:    lvItem.SubItems.Add(strFactTable)
190:    lvItem.SubItems.Add(strDB)

Exit Sub
hell:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.AddItemToListView")
    End Sub

    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        If lv.SelectedItems.Item(0) Is Nothing = False Then
            ' Tag holds the full path set in AddItemToListView.
            strSelectedSchemaPath = CStr(Me.lv.SelectedItems.Item(0).Tag)
            Me.Hide()
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.strSelectedSchemaPath = ""
        Me.Hide()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        Dim strPath As String
        ' A line containing a marker keeps its whole text with only the marker removed, so
        ' "DB:=C:\x.mdb" gives "C:\x.mdb". A later matching line overwrites an earlier one. A line
        ' holding both markers counts as DB, because of the ElseIf.
        Dim mRet As MsgBoxResult
        On Error GoTo hell

        If lv.SelectedItems.Item(0) Is Nothing = False Then
            strPath = CStr(Me.lv.SelectedItems.Item(0).Tag)
            mRet = MsgBox("Are you sure you want to delete the Cube schema file '" & CStr(Me.lv.SelectedItems.Item(0).Tag) & "'?", MsgBoxStyle.SystemModal Or MsgBoxStyle.Information Or MsgBoxStyle.YesNo)
            If mRet = MsgBoxResult.Yes Then
                My.Computer.FileSystem.DeleteFile(strPath)
                ' Reloading drops the deleted entry and disables the buttons again.
                Call LoadAllSchemaFiles()
            End If
        End If
        Exit Sub
hell:
250:    Call subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.cmdRemove_Click")
    End Sub

    ''' <summary>
    ''' Deselecting an item turns both buttons off, so Load and Remove act only on a current
    ''' selection.
    ''' </summary>
    Private Sub lv_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lv.ItemSelectionChanged
        If e.IsSelected = True Then
            cmdLoad.Enabled = True
            cmdRemove.Enabled = True
        Else
            cmdRemove.Enabled = False
            cmdLoad.Enabled = False
        End If
    End Sub
End Class
