''' <summary>
''' Parses a delimited description of selected fields into cSelectedField records and builds an SQL
''' SELECT statement from them, while cViewField converts a view field's display settings to and
''' from one semicolon-separated line. FromString fills dicList, then calls GetTablesDictionary and
''' GetPK_FK to collect distinct table names and join expressions, and finally combines the select
''' list with Tables and Joins into SQL. The collections are instance fields that are only ever
''' added to, so a second FromString call on the same instance keeps the entries from the first.
''' cViewFields and cSelectedField only hold public fields.
''' </summary>
Public Class cSelectedFields
    ''' <summary>
    ''' Keyed by FieldCaption, so when a later row repeats a caption it is dropped and the first
    ''' occurrence wins.
    ''' </summary>
    Public dicList As New Collection
    ''' <summary>
    ''' Distinct table names in first-seen order, which Tables turns into the FROM list.
    ''' </summary>
    Public dicTables As New Collection
    ''' <summary>
    ''' Distinct raw join expressions taken from PK_FK, which Joins turns into the WHERE condition.
    ''' </summary>
    Public dicPK_FK As New Collection
    Private dicCompositeFields As New Dictionary(Of String, cSelectedField)

    ''' <summary>
    ''' Holds the caption of the last field with a nonzero IndexField; otherwise it holds the
    ''' caption of the first ordinary field.
    ''' </summary>
    Public defaultMeasureField As String

    ''' <summary>
    ''' Set only when at least one field row was parsed; otherwise it keeps its previous value.
    ''' </summary>
    Public SQL As String = ""
    Public DBPath As String = ""
    Public TableName As String = ""

    ''' <summary>
    ''' Returns DBPath. A row containing "DB:=" or "Table:=" sets DBPath or TableName with that tag
    ''' removed, and a blank row is skipped. Any other row must split into at least eight columns;
    ''' with fewer columns the error jumps to L0, which leaves dicList partly filled and SQL
    ''' unbuilt.
    ''' </summary>
    Public Function FromString(ByVal StringToParse As String) As String
        On Error GoTo L0

        Dim arrFields As Object
        Dim arr As Object
        Dim newSelectedField As cSelectedField

        Dim i As Integer


90:     arrFields = Split(StringToParse, ROW_SEPARATOR)

        Dim sqlJoin_FK As String
        Dim sqlFields As String
        Dim field As String
        Dim arrPK_FK As Object
        Dim arrCompositeFields
        Dim oneCompositeItem As Object

110:    For Each f As Object In arrFields

120:        If InStr(f, "DB:=") > 0 Then
130:            DBPath = Replace(f, "DB:=", "")
140:
            ElseIf InStr(f, "Table:=") > 0 Then
150:            TableName = Replace(f, "Table:=", "")
            ElseIf f <> "" Then
160:            arr = Split(f, COLUMN_SEPARATOR)

170:            newSelectedField = New cSelectedField

180:            With newSelectedField
190:                .FieldName = arr(0)
200:                .FieldCaption = arr(1)
210:                .FieldTable = arr(2)
220:                .FieldType = arr(3)
230:                .PK_FK = arr(4)
                    ' A non-numeric sixth column is tolerated and stored as 0, so it does not
                    ' abort the parse.
                    On Error Resume Next
240:                .IndexField = CInt(arr(5))
250:                If Err.Number <> 0 Then
260:                    .IndexField = 0
270:                    Err.Clear()
                    End If
                    ' Restores the handler so that errors in the later columns still reach L0.
                    On Error GoTo L0


290:                .FunctionName = arr(6)
300:                .AllRelatedTables = arr(7)

                End With

310:            If dicList.Contains(newSelectedField.FieldCaption) = False Then
320:                dicList.Add(newSelectedField, newSelectedField.FieldCaption)
                End If

            End If

        Next

        On Error GoTo L0

340:    GetTablesDictionary()
350:    GetPK_FK()

        ' Entries follow dicList order: calculated expressions and ordinary columns come first,
        ' then composite items. For example, table Orders, name Qty and caption Quantity give
        ' "[Orders].[Qty] as [Quantity]".
        sqlFields = ""
        field = ""
        ' Collects the distinct comma-separated expressions found after the "|" of composite
        ' fields.
        Dim coll As New Collection

380:    If dicList.Count > 0 Then


390:        For i = 1 To dicList.Count
400:            newSelectedField = dicList(i)


410:            If newSelectedField.IndexField <> 0 Then
420:                defaultMeasureField = newSelectedField.FieldCaption
                End If


440:            If InStr(newSelectedField.PK_FK, strCalculatedTAG) > 0 Then

450:                arrPK_FK = Split(newSelectedField.PK_FK, "|")
460:

470:                field = Replace(arrPK_FK(0), strCalculatedTAG, "")

480:                If sqlFields = "" Then
490:                    sqlFields = field
                    Else
510:                    sqlFields = sqlFields & "," & field
                    End If

530:                ' If added as Composite - field contains the list of Tables - we need to process it separately

                ElseIf InStr(newSelectedField.PK_FK, strCompositeTAG) > 0 Then
540:                arrPK_FK = Split(newSelectedField.PK_FK, "|")

550:                arrCompositeFields = Split(arrPK_FK(1), ",")
560:                For Each oneCompositeItem In arrCompositeFields
570:                    If coll.Contains(CStr(oneCompositeItem)) = False Then
580:                        coll.Add(CStr(oneCompositeItem), CStr(oneCompositeItem))
                        End If
                    Next


                Else
600:                If defaultMeasureField = "" Then
610:                    defaultMeasureField = newSelectedField.FieldCaption
                    End If

                    '' Set fields for the query from the list of selected
620:                If sqlFields = "" Then
630:
640:                    sqlFields = "[" & newSelectedField.FieldTable & "].[" & newSelectedField.FieldName & "] as [" & newSelectedField.FieldCaption & "]"
                    Else
660:                    sqlFields = sqlFields & ",[" & newSelectedField.FieldTable & "].[" & newSelectedField.FieldName & "] as [" & newSelectedField.FieldCaption & "]"
                    End If
                End If


            Next

            '' Building fields for JOIN statement in the SELECT query
            sqlJoin_FK = Joins()
690:        If sqlJoin_FK <> "" Then
                ' The join conditions serve as the WHERE filter over the tables listed in FROM.
                sqlJoin_FK = " WHERE " & sqlJoin_FK
            End If

700:        If coll.Count > 0 Then
                Dim compField As String
710:            For i = 1 To coll.Count
720:                compField = CStr(coll(i))
730:                If compField <> "" Then

740:                    If InStr(sqlFields, compField) = 0 Then
                            ' An item that already occurs anywhere in sqlFields, even as a
                            ' substring of a longer column, is not added again.
                            If sqlFields = "" Then
                                sqlFields = compField
                            Else
                                sqlFields = sqlFields & "," & compField
                            End If
                        End If
                    End If
                Next
            End If


            ' Building SELECT part of the string query
760:        SQL = "SELECT " & sqlFields & " FROM " & Tables() & sqlJoin_FK
        End If
780:    coll = Nothing
790:    newSelectedField = Nothing
800:    FromString = DBPath
        ' Skips the handler on success; after an error the function returns Nothing instead of
        ' DBPath.
        Exit Function

L0:
850:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.SetString")
    End Function


    ''' <summary>
    ''' Splits each field's AllRelatedTables on commas and records each name once, keyed by the name
    ''' itself, so GetTablesDictionary relies on dicList already being filled.
    ''' </summary>
    Public Sub GetTablesDictionary()
        On Error GoTo L0
        Dim i As Integer
        Dim field As cSelectedField

        Dim listOfTables As Object
        Dim table As Object

100:
110:    If dicList.Count > 0 Then
120:        For i = 1 To dicList.Count
130:            field = dicList(i)

140:            listOfTables = Split(field.AllRelatedTables, ",")

                ' Adding tables to the collection 
150:            For Each table In listOfTables
160:
170:                If dicTables.Contains(CStr(table)) = False Then
180:
190:                    dicTables.Add(CStr(table), CStr(table))
200:
                    End If
                Next
            Next
        End If

        Exit Sub

L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.GetTablesDictionary")
    End Sub


    ''' <summary>
    ''' Skips calculated and composite entries. Any other PK_FK is split on "|", and its first part,
    ''' plus the second part when there are exactly two, is stored once in dicPK_FK.
    ''' </summary>
    Public Sub GetPK_FK()
        On Error GoTo L0
        Dim i As Integer
        Dim field As cSelectedField

100:
110:    If dicList.Count > 0 Then
120:        For i = 1 To dicList.Count
130:            field = dicList(i)

140:            If field.PK_FK <> "" Then
150:                If InStr(field.PK_FK, strCalculatedTAG) = 0 And InStr(field.PK_FK, strCompositeTAG) = 0 Then
160:                    Dim listOfPK_FK As Object = Split(field.PK_FK, "|")

170:                    If dicPK_FK.Contains(listOfPK_FK(0)) = False Then
180:                        dicPK_FK.Add(listOfPK_FK(0), CStr(listOfPK_FK(0)))
190:
                        End If

200:                    If UBound(listOfPK_FK) = 1 Then
210:                        If dicPK_FK.Contains(listOfPK_FK(1)) = False Then
220:                            dicPK_FK.Add(listOfPK_FK(1), CStr(listOfPK_FK(1)))
230:
                            End If
                        End If
                    End If
                End If
            Next
        End If

        Exit Sub

L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.GetPK_FK")
    End Sub


    ''' <summary>
    ''' Each stored expression has "." replaced by "].[" and ":" replaced by "]=[", and is then
    ''' wrapped in brackets; the expressions are joined with " and ". For example, "A.x:B.y" becomes
    ''' "[A].[x]=[B].[y]". When dicPK_FK is empty the result is "", so FromString adds no WHERE.
    ''' </summary>
    Public Function Joins() As String
        On Error GoTo L0

        Dim PK_FK As Integer
        Dim sPK_FK As String = ""
        Dim field As String = ""

100:    If dicPK_FK.Count > 0 Then
110:        For PK_FK = 1 To dicPK_FK.Count
120:            field = CStr(dicPK_FK.Item(PK_FK))

140:            If sPK_FK <> "" Then
150:                sPK_FK = sPK_FK & " and [" & Replace(Replace(field, ".", "].["), ":", "]=[") & "]"
160:
                Else
170:                sPK_FK = "[" & Replace(Replace(field, ".", "].["), ":", "]=[") & "]"
                End If

            Next
        End If

200:    Return sPK_FK

L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.Joins")
    End Function

    ''' <summary>
    ''' Brackets each table name and joins the names with commas; for example, Orders and Customers
    ''' give "[Orders],[Customers]". SQL treats this as a cross join that the WHERE from Joins
    ''' narrows.
    ''' </summary>
    Public Function Tables() As String
        On Error GoTo L0
        Dim i As Integer
        Dim table As String = ""
        Dim sTable As String = ""

100:    If dicTables.Count > 0 Then
110:        For i = 1 To dicTables.Count
120:            table = CStr(dicTables.Item(i))
130:            If sTable <> "" Then
140:                sTable = sTable & ",[" & table & "]"
                Else
160:                sTable = "[" & table & "]"
                End If
            Next
        End If

180:    Return sTable
L0:
250:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "cSelectedFields.Tables")
    End Function
End Class

''' <summary>
''' Holds the display settings of one view field, written by ToText as four semicolon-separated
''' values and read back by FromText.
''' </summary>
Public Class cViewField
    Public DisplayName As String
    Public IsColumnField As Boolean
    Public IndexNumber As Integer
    Public MeasurePosition As Integer

    Public Function ToText() As String
        On Error GoTo L0

        ' Negating the Boolean turns True into 1 and False into 0, so the output looks like
        ' "Sales;1;2;0".
        Dim strField As String
100:    strField = DisplayName & ";" & -IsColumnField & ";" & IndexNumber & ";" & MeasurePosition

        Return strField

L0:
        subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ViewField.ToText")
    End Function

    ''' <summary>
    ''' Reverses ToText. The second value converts to Boolean implicitly, so any nonzero number
    ''' reads as True. With fewer than four parts the error goes to L0, and the members already
    ''' assigned keep their new values.
    ''' </summary>
    Public Sub FromText(ByVal strField As String)
        On Error GoTo L0

        Dim value As Object
100:
110:    value = Split(strField, ";")

        With Me
120:        .DisplayName = value(0)
130:        .IsColumnField = value(1)
140:        .IndexNumber = value(2)
150:        .MeasurePosition = value(3)
        End With
        Exit Sub
L0:
170:    subGlobalErrorHandler(Err.Description, Err.Number, Erl, "ViewField.FromText")
    End Sub
End Class


Public Class cViewFields
    Public dicList As New Collection
End Class

''' <summary>
''' Holds one parsed field row, filled column by column by FromString.
''' </summary>
Public Class cSelectedField
    Public FieldName As String
    Public FieldCaption As String
    Public FieldTable As String
    Public FieldType As String
    ''' <summary>
    ''' Holds either a join pair separated by "|" or a value carrying the calculated or composite
    ''' tag. For a calculated value, the part before "|" without the tag becomes the select
    ''' expression; for a composite value, the part after "|" lists comma-separated expressions.
    ''' </summary>
    Public PK_FK As String
    Public IndexField As Integer
    Public FunctionName As String
    ''' <summary>
    ''' Holds comma-separated table names, each of which is added to the FROM list.
    ''' </summary>
    Public AllRelatedTables As String
End Class
