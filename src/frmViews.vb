''' <summary>
''' Lists saved view files ending in "olapreport" from the views folder and lets the user pick one
''' to load or delete. On load, LoadUserViewFiles scans the folder, asks CheckXMLViewFile for each
''' file's database path and table name, and adds a row showing the file name and its
''' "database.table" source, or "Offline Cube" when IsOfflineCubeMode is set. Selecting a row
''' enables Load and Remove. Load puts the row's full path into ViewFieldPath and hides the form,
''' and Cancel clears it, so the caller reads ViewFieldPath once the form is hidden.
''' IsOfflineCubeMode is read during the scan, so it must be set before the form's Load event.
''' </summary>
Public Class frmViews
    ''' <summary>
    ''' Full path of the chosen view file, or empty when the user cancels.
    ''' </summary>
    Public ViewFieldPath As String = ""
    ''' <summary>
    ''' When True, every matching file is listed, even if its schema could not be read.
    ''' </summary>
    Public IsOfflineCubeMode As Boolean = False

    ''' <summary>
    ''' Clearing the items leaves nothing selected, so the buttons and ViewFieldPath are reset to
    ''' match.
    ''' </summary>
    Private Sub LoadUserViewFiles()
        On Error GoTo L0
        Dim viewdir As String
        Dim strDBPath As String = ""
        Dim strTableName As String = ""
        Dim strDBTable As String = ""
        Dim totalOlapFiles As Integer
        Dim strFileInDir As String

        Dim lvi As System.Windows.Forms.ListViewItem

        lv.Items.Clear()
        cmdLoad.Enabled = False
        cmdRemove.Enabled = False
        ViewFieldPath = ""

160:    viewdir = modGlobal.GetOSAViewsFolder

170:    totalOlapFiles = 0

180:    For Each strFileInDir In My.Computer.FileSystem.GetFiles(viewdir)
190:        If LCase(Microsoft.VisualBasic.Right(strFileInDir, 10)) = "olapreport" Then
200:            totalOlapFiles = totalOlapFiles + 1
                ' CheckXMLViewFile assigns these only when it finds a VIEWSCHEMA element, so they
                ' are cleared on each pass to keep one file's values from carrying over to the
                ' next.
                strDBPath = ""
                strTableName = ""
                CheckXMLViewFile(strFileInDir, strDBPath, strTableName)

                If IsOfflineCubeMode = False Then
                    ' The name is lower-cased before the extension is stripped, so "Sales.MDB"
                    ' with table "Orders" shows as "sales.Orders".
                    strDBTable = GetDBNameWithoutExtension(fncGetFileName(strDBPath)) & "." & strTableName
                Else
                    strDBTable = "Offline Cube"
                End If

                ' In online mode, a file missing either schema value is left out of the list.
                If IsOfflineCubeMode = True Or (strDBPath <> "" And strTableName <> "") Then
171:                lvi = lv.Items.Add(strFileInDir, fncGetFileNameWithoutExtension(fncGetFileName(strFileInDir)), "view")
                    ' The Tag holds the full path that Load and Remove use, while the item text
                    ' shows only the short name.
                    lvi.Tag = strFileInDir
181:                lvi.SubItems.Add(strDBTable)
                End If
230:
            End If
240:
        Next
        Exit Sub
L0:
        ' Erl reports the last numbered label reached.
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fViews.LoadUserViewFiles")
    End Sub
    ''' <summary>
    ''' Replace removes ".mdb" or ".accdb" wherever it occurs, not only at the end, and the result
    ''' is always lower case.
    ''' </summary>
    Private Function GetDBNameWithoutExtension(ByVal strDBName As String) As String
        Dim strDBNewName As String = ""
        strDBNewName = Replace(LCase(strDBName), ".mdb", "")
        strDBNewName = Replace(strDBNewName, ".accdb", "")
        GetDBNameWithoutExtension = strDBNewName
    End Function
    ''' <summary>
    ''' Takes the first two child nodes of the first VIEWSCHEMA element by position, not by name,
    ''' and leaves both arguments untouched if the file or the element is missing.
    ''' </summary>
    Private Sub CheckXMLViewFile(ByVal strViewPath As String, ByRef DBPath As String, ByRef TableName As String)
        Dim xDoc As New System.Xml.XmlDocument
        Dim xNode As System.Xml.XmlNode
        On Error GoTo L0
30:     If My.Computer.FileSystem.FileExists(strViewPath) Then

            ' With no resolver, loading cannot fetch external DTDs or entities.
            xDoc.XmlResolver = Nothing
40:         xDoc.Load(strViewPath)
            Dim nlDatasetInfo As System.Xml.XmlNodeList
50:         nlDatasetInfo = xDoc.GetElementsByTagName("VIEWSCHEMA")
60:         If nlDatasetInfo Is Nothing = False Then
70:             If nlDatasetInfo.Count > 0 Then
                    xNode = nlDatasetInfo.Item(0).ChildNodes.Item(0)
                    DBPath = xNode.InnerText
100:                xNode = nlDatasetInfo.Item(0).ChildNodes.Item(1)
                    TableName = xNode.InnerText
                End If
            End If
            xDoc = Nothing
        End If
        Exit Sub
L0:
        modErrorHandling.subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fViews.CheckXMLViewFile")
    End Sub
    Private Sub cmdLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLoad.Click
        Me.Visible = False
        If lv.SelectedItems.Item(0) Is Nothing = False Then
            ViewFieldPath = lv.SelectedItems.Item(0).Tag
            Me.Hide()
        End If

    End Sub

    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        On Error GoTo L0
        Dim strFile As String
        Dim response As MsgBoxResult
        If lv.SelectedItems.Item(0) Is Nothing = False Then
            strFile = lv.SelectedItems.Item(0).Tag
            ' SystemModal keeps the confirmation above other windows until it is answered.
            response = MsgBox("Are you sure you want to delete the view file '" & lv.SelectedItems.Item(0).Tag & "'?", MsgBoxStyle.YesNo Or MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
            If response = vbYes Then
                My.Computer.FileSystem.DeleteFile(strFile)
                ' A full rescan keeps the list in step with the folder and disables the buttons
                ' again.
                Call LoadUserViewFiles()
            End If
        End If
        Exit Sub
L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl(), "fViews.cmdRemove_Click")
    End Sub

    ''' <summary>
    ''' An empty ViewFieldPath tells the caller that no view was chosen.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ViewFieldPath = ""
        Me.Hide()
    End Sub

    Private Sub frmViews_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call LoadUserViewFiles()
    End Sub


    ''' <summary>
    ''' Deselecting any item disables both buttons until another item is selected.
    ''' </summary>
    Private Sub lv_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lv.ItemSelectionChanged
        If e.IsSelected Then
            cmdLoad.Enabled = True
            cmdRemove.Enabled = True
        Else
            cmdRemove.Enabled = False
            cmdLoad.Enabled = False

        End If
    End Sub
End Class
