' Provides shared helpers for ADO.NET tables and rows, plus name constants for the database tables
' they describe. One group compares and copies row or schema data. It also builds SQL text from
' row values: UPDATE-style SET fragments from changed fields, and INSERT fragments via
' InsertFdValExpe, which calls InsertFdNames and then InsertFdValues. A second group builds
' Wj1-style tables: Wj1Table_new starts from Wj1BaseTable and adds one column per sx_zd entry of a
' definition view, and Wj1CreateStr builds the matching CREATE TABLE statement. Across the file,
' columns starting with Tmp_ or ending in _tmp stay in memory only, and the WJ1_C, WJ1_I and WJ1_T
' prefixes decide a column's type. With Option Strict Off, Object values from rows are compared
' and converted late-bound.
Option Strict Off
Imports System.Data.SqlServerCe
Imports dllCommon_cj
''' <summary>
''' All methods are Shared and work only on the tables, rows and strings passed in, so the class
''' keeps no state between calls.
''' </summary>
Public Class DataBase
    Public Const conEqual As Integer = 121

    ''' <summary>
    ''' Reads columns from oModRow's table and checks them against oRow. A column is listed when
    ''' oRow's table lacks it or when oRow holds DBNull for it. Tmp_ and _tmp columns are never
    ''' listed. The result is a ", "-joined list, or empty when nothing qualifies. Example: oModRow
    ''' has A, Tmp_x, B_tmp and C, and oRow has A=1 and no C; the result is "C".
    ''' </summary>
    Shared Function RowDataComp(ByVal oRow As DataRow, ByVal oModRow As DataRow) As String
        Dim cFieldsList As String = ""
        Dim cFieldName As String

        Dim oTable As DataTable
        Dim nColCount As Integer

        oTable = oModRow.Table
        nColCount = oTable.Columns.Count
        Dim i As Integer
        For i = 0 To nColCount - 1
            cFieldName = oTable.Columns(i).ColumnName
            ' The empty Then and ElseIf branches act as skip filters. The name tests run first,
            ' and OrElse ensures oRow.Item is only read once the column is known to exist in
            ' oRow's table.
            If cFieldName.StartsWith("Tmp_", StringComparison.CurrentCultureIgnoreCase) Then
            ElseIf cFieldName.Length > 4 AndAlso cFieldName.Substring(cFieldName.Length - 4).ToLower = "_tmp" Then
            ElseIf Not oRow.Table.Columns.Contains(cFieldName) OrElse oRow.Item(cFieldName) Is DBNull.Value Then
                ' The first name is stored bare and later names get a ", " prefix, so there is no
                ' trailing separator to strip.
                If cFieldsList = "" Then
                    cFieldsList = cFieldName
                Else
                    cFieldsList = cFieldsList & ", " & cFieldName
                End If
            End If
        Next i

        Return cFieldsList
    End Function

    ''' <summary>
    ''' Works at schema level only. It lists each column of oModTable, other than Tmp_ and _tmp
    ''' columns, that oTable does not contain, in oModTable's column order. Example: oModTable has
    ''' bmc, WJ1_C01 and Tmp_a, and oTable has only bmc; the result is "WJ1_C01".
    ''' </summary>
    Shared Function RowDataComp(ByVal oTable As DataTable, ByVal oModTable As DataTable) As String
        Dim cFieldsList As String = ""
        Dim cFieldName As String
        Dim nColCount As Integer
        Dim i As Integer

        nColCount = oModTable.Columns.Count
        For i = 0 To nColCount - 1
            cFieldName = oModTable.Columns(i).ColumnName
            If cFieldName.StartsWith("Tmp_", StringComparison.CurrentCultureIgnoreCase) Then
            ElseIf cFieldName.Length > 4 AndAlso cFieldName.Substring(cFieldName.Length - 4).ToLower = "_tmp" Then
            ElseIf Not oTable.Columns.Contains(cFieldName) Then
                If cFieldsList = "" Then
                    cFieldsList = cFieldName
                Else
                    cFieldsList = cFieldsList & ", " & cFieldName
                End If
            End If
        Next i

        Return cFieldsList
    End Function

    ''' <summary>
    ''' Copies values from oModRow into oRow column by column, following oRow's own columns. A
    ''' column is skipped when oModRow lacks it or holds DBNull there, so nulls in the source never
    ''' overwrite. It is also skipped when the exclusion text contains it. That test is a
    ''' case-insensitive substring search for the name followed by a comma, so every excluded name
    ''' needs a trailing comma: "bmc,wjfl," excludes both names, while "bmc,wjfl" excludes only bmc.
    ''' An empty exclusion string copies every eligible column.
    ''' </summary>
    Shared Sub RowDataCopy(ByVal oRow As DataRow, ByVal oModRow As DataRow, ByVal cFieldNames As String)
        Dim cFieldName As String = ""
        Dim oTable As DataTable
        Dim nColCount As Integer
        Dim i As Integer

        oTable = oRow.Table
        nColCount = oTable.Columns.Count
        For i = 0 To nColCount - 1
            cFieldName = oTable.Columns(i).ColumnName
            If cFieldNames.Length = 0 OrElse cFieldNames.ToUpper.IndexOf(cFieldName.ToUpper & ",") < 0 Then
                If oModRow.Table.Columns.Contains(cFieldName) AndAlso oModRow.Item(cFieldName) IsNot DBNull.Value Then
                    ' The write happens only when the target is DBNull or the late-bound <>
                    ' comparison finds a difference, so equal values are left untouched.
                    If oRow.Item(cFieldName) Is DBNull.Value OrElse oRow.Item(cFieldName) <> oModRow.Item(cFieldName) Then
                        oRow.Item(cFieldName) = oModRow.Item(cFieldName)
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Unwraps the view to its DataRow and forwards to the row overload.
    ''' </summary>
    Shared Function NewRowView(ByVal oRowV As DataRowView) As DataRowView
        Return NewRowView(oRowV.Row)
    End Function

    ''' <summary>
    ''' Gets a standalone copy from NewRow and returns it through the DefaultView of the copy's new
    ''' table. That table holds exactly one row, so item 0 is the copy. Any exception is swallowed
    ''' and Nothing is returned, so callers have to test the result.
    ''' </summary>
    Shared Function NewRowView(ByVal oRow As DataRow) As DataRowView
        Dim oRowView As DataRowView = Nothing
        Try
            Dim oRow2 As DataRow = NewRow(oRow)
            oRowView = oRow2.Table.DefaultView.Item(0)
        Catch ex As Exception

        End Try

        Return oRowView
    End Function

    ''' <summary>
    ''' Builds a new DataTable that repeats only the column names and data types of the source
    ''' table, without keys, constraints or expressions. It copies every value into one row and
    ''' returns that row. Edits to the copy never reach oRow.
    ''' </summary>
    Shared Function NewRow(ByVal oRow As DataRow) As DataRow
        Dim oRow2 As DataRow = Nothing
        Dim oDataTb As New DataTable
        Dim oDataFd As DataColumn
        Dim oDataFd2 As DataColumn

        For Each oDataFd2 In oRow.Table.Columns
            oDataFd = New DataColumn(oDataFd2.ColumnName, oDataFd2.DataType)
            oDataTb.Columns.Add(oDataFd)
        Next

        ' Values are set while the row is still detached, then the row is added in one step.
        oRow2 = oDataTb.NewRow
        For Each oDataFd2 In oRow.Table.Columns
            oRow2.Item(oDataFd2.ColumnName) = oRow(oDataFd2.ColumnName)
        Next
        oDataTb.Rows.Add(oRow2)

        ' AcceptChanges marks the copy as Unchanged, with Original equal to the copied values.
        ' UpdateFdValExpe can then report later edits to the copy as changes.
        oDataTb.AcceptChanges()
        Return oRow2
    End Function

    ''' <summary>
    ''' Trims every String cell in place and then calls AcceptChanges. The trimming, and any pending
    ''' edits already in the table, are committed, so they no longer appear as changes against the
    ''' Original version.
    ''' </summary>
    Shared Sub TableTrim(ByVal oTable As DataTable)
        Dim oRow As DataRow
        Dim i As Integer
        For Each oRow In oTable.Rows
            For i = 0 To oTable.Columns.Count - 1
                ' The test uses the runtime type of the stored value rather than the column type.
                ' DBNull cells report TypeCode.DBNull, so they are left alone and .Trim is never
                ' called on them.
                If Type.GetTypeCode(oRow(i).GetType) = TypeCode.String Then
                    oRow(i) = oRow(i).Trim
                End If
            Next
        Next

        oTable.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Builds a "col=value, col=value" fragment for an SQL UPDATE from the columns whose Current
    ''' value differs from their Original value. The row must have an Original version, as it does
    ''' after a fill or AcceptChanges; reading it on a newly added row throws. Excluded names are
    ''' matched as ",name," inside cOutFdNames, case-insensitively, so the list must start and end
    ''' with commas, e.g. ",rqsj,bmc,". Columns whose Original value is DBNull are skipped. A
    ''' Nothing row returns "".
    ''' </summary>
    Shared Function UpdateFdValExpe(ByVal oRow As DataRow, ByVal cOutFdNames As String) As String
        Dim cAllFdValExpe As String = ""
        Dim cFieldName As String
        Dim oTable As DataTable
        Dim nColCount As Integer
        Dim i As Integer

        If oRow Is Nothing Then
            Return ""
        End If

        ' EndEdit commits any edit still open, for example from a bound control, so the Current
        ' version holds the edited values before the comparison.
        oRow.EndEdit()

        oTable = oRow.Table
        nColCount = oTable.Columns.Count
        For i = 0 To nColCount - 1
            cFieldName = oTable.Columns(i).ColumnName
            If cOutFdNames.IndexOf("," & cFieldName & ",", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
            ElseIf cFieldName.StartsWith("Tmp_", StringComparison.CurrentCultureIgnoreCase) Then
            ElseIf cFieldName.Length > 4 AndAlso cFieldName.Substring(cFieldName.Length - 4).ToLower = "_tmp" Then
            ElseIf oRow.Item(cFieldName, DataRowVersion.Original) IsNot DBNull.Value _
            AndAlso oRow.Item(cFieldName) <> oRow.Item(cFieldName, DataRowVersion.Original) Then
                ' The format follows the runtime type of the current value. Strings are trimmed,
                ' have single quotes doubled and are quoted. Dates go through DateToStr_s and are
                ' quoted. Booleans become 1 or 0, and anything else uses ToString unquoted.
                ' Example: wjfl changes from "a" to "b'c" and wjdj from 0 to 3; the result is
                ' "wjfl='b''c', wjdj=3", in column order.
                If Type.GetTypeCode(oRow(cFieldName).GetType) = TypeCode.String Then
                    cAllFdValExpe = cAllFdValExpe & cFieldName & "='" & oRow.Item(cFieldName).Trim.Replace("'", "''") & "', "

                ElseIf Type.GetTypeCode(oRow(cFieldName).GetType) = TypeCode.DateTime Then
                    cAllFdValExpe = cAllFdValExpe & cFieldName & "='" & DateToStr_s(oRow.Item(cFieldName)) & "', "

                ElseIf Type.GetTypeCode(oRow(cFieldName).GetType) = TypeCode.Boolean Then
                    If oRow.Item(cFieldName) Then
                        cAllFdValExpe = cAllFdValExpe & cFieldName & "=1" & ", "
                    Else
                        cAllFdValExpe = cAllFdValExpe & cFieldName & "=0" & ", "
                    End If

                Else
                    cAllFdValExpe = cAllFdValExpe & cFieldName & "=" & oRow.Item(cFieldName).ToString & ", "
                End If
            End If
        Next i

        ' Removes the final ", " (two characters) left by the last appended pair.
        If cAllFdValExpe <> "" Then
            cAllFdValExpe = cAllFdValExpe.Substring(0, cAllFdValExpe.Length - 2)
        End If
        Return cAllFdValExpe
    End Function

    ''' <summary>
    ''' Produces "(names) Values (values)" to follow INSERT INTO &lt;table&gt;. InsertFdValues walks
    ''' the exact name list that InsertFdNames returned, so names and values line up by position.
    ''' When every column is excluded, the result is "", and InsertFdValues is not called with an
    ''' empty list.
    ''' </summary>
    Shared Function InsertFdValExpe(ByVal oRow As DataRow, ByVal cOutFdNames As String) As String
        Dim cAllFdValExpe As String = ""
        Dim cInsertFdNames As String
        Dim cInsertFdVals As String

        cInsertFdNames = InsertFdNames(oRow.Table, cOutFdNames)
        If cInsertFdNames <> "" Then
            cInsertFdVals = InsertFdValues(cInsertFdNames, oRow)
            cAllFdValExpe = "(" & cInsertFdNames & ") Values (" & cInsertFdVals & ")"
        End If
        Return cAllFdValExpe
    End Function

    ''' <summary>
    ''' Lists oTable's columns in order, each followed by ", ". It drops names found as ",name," in
    ''' cOutFdNames and the Tmp_ and _tmp columns, then strips the trailing separator. Example:
    ''' columns bmc, rqsj and Tmp_a with cOutFdNames ",rqsj," give "bmc".
    ''' </summary>
    Shared Function InsertFdNames(ByVal oTable As DataTable, ByVal cOutFdNames As String) As String
        Dim cFieldsList As String = ""
        Dim cFieldName As String
        Dim nColCount As Integer
        Dim i As Integer

        nColCount = oTable.Columns.Count
        For i = 0 To nColCount - 1
            cFieldName = oTable.Columns(i).ColumnName
            If cOutFdNames.IndexOf("," & cFieldName & ",", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
            ElseIf cFieldName.StartsWith("Tmp_", StringComparison.CurrentCultureIgnoreCase) Then
            ElseIf cFieldName.Length > 4 AndAlso cFieldName.Substring(cFieldName.Length - 4).ToLower = "_tmp" Then
            Else
                cFieldsList = cFieldsList & cFieldName & ", "
            End If
        Next i

        If cFieldsList <> "" Then
            cFieldsList = cFieldsList.Substring(0, cFieldsList.Length - 2)
        End If
        Return cFieldsList
    End Function

    ''' <summary>
    ''' Splits the name list on exactly ", ", the separator InsertFdNames uses, and emits one SQL
    ''' literal per name in the same order. Each name must be a column of oRow's table. Unlike
    ''' UpdateFdValExpe, the format follows the column's DataType, and DBNull is replaced: '' for
    ''' strings, '1900-01-01' for dates, 0 for booleans and all other types. Example: bmc is null,
    ''' wjdj is 5 and wjml is True; the result is "'', 5, 1".
    ''' </summary>
    Shared Function InsertFdValues(ByVal cInsertFdNames As String, ByVal oRow As DataRow) As String
        Dim cInsertFdValues As String = ""
        Dim cFieldNamesTmp As String
        Dim cSeparator As String
        Dim cFieldName As String
        Dim nSeparatorInd As Integer

        cFieldNamesTmp = cInsertFdNames
        cSeparator = ", "
        oRow.EndEdit()

        Do
            nSeparatorInd = cFieldNamesTmp.IndexOf(cSeparator)
            If nSeparatorInd >= 0 Then
                cFieldName = cFieldNamesTmp.Substring(0, nSeparatorInd)
                cFieldNamesTmp = cFieldNamesTmp.Substring(nSeparatorInd + cSeparator.Length)
            Else
                cFieldName = cFieldNamesTmp
                cFieldNamesTmp = ""
            End If

            If Type.GetTypeCode(oRow.Table.Columns(cFieldName).DataType) = TypeCode.String Then
                If oRow.Item(cFieldName) Is DBNull.Value Then
                    cInsertFdValues = cInsertFdValues & "'', "
                Else
                    cInsertFdValues = cInsertFdValues & "'" & oRow.Item(cFieldName).Trim.Replace("'", "''") & "', "
                End If

            ElseIf Type.GetTypeCode(oRow.Table.Columns(cFieldName).DataType) = TypeCode.DateTime Then
                If oRow.Item(cFieldName) Is DBNull.Value Then
                    cInsertFdValues = cInsertFdValues & "'1900-01-01', "
                Else
                    cInsertFdValues = cInsertFdValues & "'" & DateToStr_s(oRow.Item(cFieldName)) & "', "
                End If

            ElseIf Type.GetTypeCode(oRow.Table.Columns(cFieldName).DataType) = TypeCode.Boolean Then
                If oRow.Item(cFieldName) Is DBNull.Value Then
                    cInsertFdValues = cInsertFdValues & "0, "
                ElseIf oRow.Item(cFieldName) Then
                    cInsertFdValues = cInsertFdValues & "1, "
                Else
                    cInsertFdValues = cInsertFdValues & "0, "
                End If

            Else
                If oRow.Item(cFieldName) Is DBNull.Value Then
                    cInsertFdValues = cInsertFdValues & "0, "
                Else
                    cInsertFdValues = cInsertFdValues & oRow.Item(cFieldName).ToString & ", "
                End If
            End If

            ' The loop exits only after the last name, the one without a following separator, has
            ' been emitted.
            If cFieldNamesTmp = "" Then
                Exit Do
            End If
        Loop

        If cInsertFdValues <> "" Then
            cInsertFdValues = cInsertFdValues.Substring(0, cInsertFdValues.Length - 2)
        End If
        Return cInsertFdValues
    End Function

    ''' <summary>
    ''' Builds a DataTable.Select filter cZdmc='value', doubling single quotes in the value, and
    ''' returns True when at least one row matches. cZdmc is inserted as-is, so it must already be a
    ''' valid column reference in the filter syntax.
    ''' </summary>
    Shared Function z_FdValueExist(ByVal oTable As DataTable, ByVal cZdmc As String, ByVal cValue As String) As Boolean
        Dim aDataRows As DataRow()
        Dim cFiltExpress As String

        cFiltExpress = cZdmc & "='" & Replace(cValue, "'", "''") & "'"
        aDataRows = oTable.Select(cFiltExpress)
        If aDataRows Is Nothing OrElse aDataRows.Length = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the fixed part of an in-memory Wj1 table with rqsj as primary key. Every row added
    ''' must therefore have a unique, non-null rqsj. The prefixed dynamic columns are added
    ''' afterwards by Wj1Table_new.
    ''' </summary>
    Shared Function Wj1BaseTable() As DataTable
        Dim oWj1Table As New DataTable
        Dim oColumn As DataColumn

        oColumn = New DataColumn("bmc", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wjfl", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("rqsj", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("rqsj_p", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wjdj", GetType(Integer))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("rowfcolor", GetType(Integer))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("ljrj", GetType(Integer))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wjml", GetType(Boolean))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wjxz", GetType(Boolean))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wjzy", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("filenames", GetType(String))
        oWj1Table.Columns.Add(oColumn)
        oColumn = New DataColumn("wj1mtime", GetType(DateTime))
        oWj1Table.Columns.Add(oColumn)

        oWj1Table.PrimaryKey = New DataColumn() {oWj1Table.Columns("rqsj")}

        ' wjzy already exists at this point, so the call only adds Tmp_ChiXm here.
        Wj1TempFd_add(oWj1Table)

        Return oWj1Table
    End Function

    ''' <summary>
    ''' Reads sx_zd from each row of the definition view, trims it, and adds one column per new
    ''' name. WJ1_C makes a String column, WJ1_I a Double and WJ1_T a DateTime, matched
    ''' case-insensitively. Names already in the table, such as repeats in the view, are skipped
    ''' silently. Any other prefix shows a message box and is skipped. Example: view entries
    ''' WJ1_C01, WJ1_I02, WJ1_C01 and XYZ add two columns and show one message.
    ''' </summary>
    Shared Function Wj1Table_new(ByVal oWj1bView As DataView) As DataTable
        Dim cFieldName As String
        Dim oWj1Table As DataTable
        Dim oColumn As DataColumn
        Dim oDataViewRow As DataRowView

        oWj1Table = Wj1BaseTable()
        For Each oDataViewRow In oWj1bView
            cFieldName = oDataViewRow.Item("sx_zd").Trim
            If Not oWj1Table.Columns.Contains(cFieldName) Then
                If cFieldName.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) Then
                    oColumn = New DataColumn(cFieldName, GetType(String))
                ElseIf cFieldName.StartsWith("WJ1_I", StringComparison.CurrentCultureIgnoreCase) Then
                    oColumn = New DataColumn(cFieldName, GetType(Double))
                ElseIf cFieldName.StartsWith("WJ1_T", StringComparison.CurrentCultureIgnoreCase) Then
                    oColumn = New DataColumn(cFieldName, GetType(DateTime))
                Else
                    MessageBox.Show(cFieldName & " --" & "添加新字段有误！", "DataBase.Wj1Table_new --报错")
                    Continue For
                End If
                oWj1Table.Columns.Add(oColumn)
            End If
        Next

        Return oWj1Table
    End Function

    ''' <summary>
    ''' Creates a row with default values for every known column and adds it to the table, so it
    ''' comes back attached with RowState Added. bmc, wjfl, rqsj, rqsj_p, wjdj, rowfcolor, wjzy and
    ''' filenames are set unconditionally and must exist. ljrj, wjml, wjxz and wj1mtime are set only
    ''' when present.
    ''' </summary>
    Shared Function Wj1NewRow(ByVal oWj1Table As DataTable, ByVal cYhName As String) As DataRow
        Dim cFieldName As String
        Dim nColCount As Integer
        Dim oDataRow As DataRow

        oDataRow = oWj1Table.NewRow
        oDataRow.Item("bmc") = ""
        oDataRow.Item("wjfl") = ""
        ' "_a" is a placeholder key. In a table from Wj1BaseTable, rqsj is the primary key, so a
        ' second new row with the same placeholder fails at Rows.Add unless the first row's rqsj
        ' has been changed.
        oDataRow.Item("rqsj") = "_a"
        oDataRow.Item("rqsj_p") = ""
        oDataRow.Item("wjdj") = 0
        oDataRow.Item("rowfcolor") = 0
        If oWj1Table.Columns.Contains("ljrj") Then
            oDataRow.Item("ljrj") = 0
        End If
        If oWj1Table.Columns.Contains("wjml") Then
            oDataRow.Item("wjml") = False
        End If
        If oWj1Table.Columns.Contains("wjxz") Then
            oDataRow.Item("wjxz") = False
        End If
        oDataRow.Item("wjzy") = ""
        oDataRow.Item("filenames") = ""
        If oWj1Table.Columns.Contains("wj1mtime") Then
            oDataRow.Item("wj1mtime") = Now
        End If

        nColCount = oWj1Table.Columns.Count
        Dim i As Integer
        For i = 0 To nColCount - 1
            cFieldName = oWj1Table.Columns(i).ColumnName
            ' WJ1_C columns are filled with cYhName when GetEnuValue("", name) reports
            ' enuAutoValueSx.yhmc, and with "" otherwise. WJ1_I columns get 0. WJ1_T columns get
            ' Now unless GetEnuValue reports noAuto, in which case they get 1900-01-01, the same
            ' date InsertFdValues writes for a null date.
            If cFieldName.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) Then
                If GetEnuValue("", cFieldName) = enuAutoValueSx.yhmc Then
                    oDataRow.Item(cFieldName) = cYhName
                Else
                    oDataRow.Item(cFieldName) = ""
                End If
            ElseIf cFieldName.StartsWith("WJ1_I", StringComparison.CurrentCultureIgnoreCase) Then
                oDataRow.Item(cFieldName) = 0
            ElseIf cFieldName.StartsWith("WJ1_T", StringComparison.CurrentCultureIgnoreCase) Then
                If GetEnuValue("", cFieldName) <> enuAutoValueSx.noAuto Then
                    oDataRow.Item(cFieldName) = Now
                Else
                    oDataRow.Item(cFieldName) = New DateTime(1900, 1, 1)
                End If
            End If
        Next
        oWj1Table.Rows.Add(oDataRow)
        Return oDataRow
    End Function

    ''' <summary>
    ''' Builds a column list for a SELECT statement. It starts with eight fixed base columns and
    ''' appends each trimmed sx_zd name from the view that is not already listed and is not a Tmp_
    ''' or _tmp name. The fixed part leaves out ljrj, wjml, wjxz and wjzy, which Wj1BaseTable does
    ''' define. Example: view entries WJ1_C01, WJ1_C01 and Tmp_a add only ", WJ1_C01".
    ''' </summary>
    Shared Function Wj1FieldList(ByVal oWj1bView As DataView) As String
        Dim cFieldList As String = "bmc, wjfl, rqsj, rqsj_p, wjdj, rowfcolor, wj1mtime, filenames"
        Dim cFieldName As String
        Dim oDataViewRow As DataRowView
        For Each oDataViewRow In oWj1bView
            cFieldName = oDataViewRow.Item("sx_zd").Trim
            ' Appending "," to the list lets the last name also match as "name,". The check is
            ' case-insensitive.
            If (cFieldList & ",").IndexOf(cFieldName & ",", StringComparison.CurrentCultureIgnoreCase) >= 0 Then
            ElseIf cFieldName.StartsWith("Tmp_", StringComparison.CurrentCultureIgnoreCase) Then
            ElseIf cFieldName.Length > 4 AndAlso cFieldName.Substring(cFieldName.Length - 4).ToLower = "_tmp" Then
            Else
                cFieldList &= ", " & cFieldName
            End If
        Next

        Return cFieldList
    End Function

    ''' <summary>
    ''' Adds wjzy as String and Tmp_ChiXm as a column holding DataView objects, each only if
    ''' missing, so repeated calls are harmless. The Tmp_ prefix keeps Tmp_ChiXm out of the
    ''' comparisons and SQL built in this class.
    ''' </summary>
    Shared Sub Wj1TempFd_add(ByVal oWj1Table As DataTable)
        Dim oColumn As DataColumn
        Dim cFieldName As String

        cFieldName = "wjzy"
        If Not oWj1Table.Columns.Contains(cFieldName) Then
            oColumn = New DataColumn(cFieldName, GetType(String))
            oWj1Table.Columns.Add(oColumn)
        End If

        cFieldName = "Tmp_ChiXm"
        If Not oWj1Table.Columns.Contains(cFieldName) Then
            oColumn = New DataColumn(cFieldName, GetType(DataView))
            oWj1Table.Columns.Add(oColumn)
        End If
    End Sub

    ''' <summary>
    ''' Joins the trimmed, non-empty WJ1_C values in table column order. At most four values are
    ''' taken: when a fifth non-empty value is found, ", ..." is appended and the loop stops.
    ''' Example: values A, B, C, D and E give "A, B, C, D, ...".
    ''' </summary>
    Shared Function Wj1Title(ByVal oWj1Row As DataRow) As String
        Dim sRowTitle As String = ""
        Dim cFieldName As String

        Dim nColCount As Integer
        Dim oWj1Table As DataTable
        Dim i As Integer

        oWj1Table = oWj1Row.Table
        nColCount = 0
        For i = 0 To oWj1Table.Columns.Count - 1
            cFieldName = oWj1Table.Columns(i).ColumnName
            If cFieldName.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) AndAlso oWj1Row.Item(cFieldName).ToString.Trim <> "" Then
                nColCount += 1
                If nColCount >= 5 Then
                    sRowTitle &= ", ..."
                    Exit For
                Else
                    If sRowTitle = "" Then
                        sRowTitle = oWj1Row.Item(cFieldName).ToString.Trim
                    Else
                        sRowTitle = sRowTitle & ", " & oWj1Row.Item(cFieldName).ToString.Trim
                    End If
                    ' The length limit counts bytes under Encoding.Default, so characters that
                    ' encode to several bytes use up the 84-byte budget faster than ASCII. When
                    ' the limit is passed, the text is cut with TextCut to 81 and "... " is added.
                    If System.Text.Encoding.Default.GetByteCount(sRowTitle) > 84 Then
                        sRowTitle = TextCut(sRowTitle, 81)
                        sRowTitle &= "... "
                        Exit For
                    End If
                End If
            End If
        Next

        Return sRowTitle
    End Function

    ''' <summary>
    ''' Builds the title in definition-view order rather than column order. It uses only entries
    ''' with sx_yh False, sx_tp below 2, a WJ1_ prefix (so WJ1_I and WJ1_T values also count), a
    ''' matching column in the row's table and a non-empty value. Dates are formatted with
    ''' DateToStr_s. It keeps the same four-value and 84-byte limits as the one-argument overload.
    ''' </summary>
    Shared Function Wj1Title(ByVal oWj1Row As DataRow, ByVal oWj1bView As DataView) As String

        ' Each empty branch falls through to the one-argument overload at the end. That covers a
        ' missing or empty view and a view lacking sx_zd, sx_yh or sx_tp, which is the case for
        ' any view from z_CreaWj1bView.
        If oWj1bView Is Nothing OrElse oWj1bView.Count <= 0 Then
        ElseIf Not oWj1bView.Table.Columns.Contains("sx_zd") Then
        ElseIf Not oWj1bView.Table.Columns.Contains("sx_yh") Then
        ElseIf Not oWj1bView.Table.Columns.Contains("sx_tp") Then
        Else
            Dim cRowTitle As String = ""
            Dim cFieldName As String
            Dim oDataTable As DataTable
            Dim nFdCount As Integer = 0

            oDataTable = oWj1Row.Table
            For Each oRowView As DataRowView In oWj1bView
                cFieldName = oRowView.Item("sx_zd").Trim
                If oRowView.Item("sx_yh") = False AndAlso oRowView.Item("sx_tp") < 2 _
                AndAlso oDataTable.Columns.Contains(cFieldName) _
                AndAlso oWj1Row.Item(cFieldName).ToString.Trim <> "" _
                AndAlso cFieldName.StartsWith("WJ1_", StringComparison.CurrentCultureIgnoreCase) Then
                    nFdCount += 1
                    If nFdCount >= 5 Then
                        cRowTitle &= ", ..."
                        Exit For
                    Else
                        If cFieldName.StartsWith("WJ1_T", StringComparison.CurrentCultureIgnoreCase) Then
                            If cRowTitle = "" Then
                                cRowTitle = DateToStr_s(oWj1Row.Item(cFieldName))
                            Else
                                cRowTitle = cRowTitle & ", " & DateToStr_s(oWj1Row.Item(cFieldName))
                            End If
                        Else
                            If cRowTitle = "" Then
                                cRowTitle = oWj1Row.Item(cFieldName).ToString.Trim
                            Else
                                cRowTitle = cRowTitle & ", " & oWj1Row.Item(cFieldName).ToString.Trim
                            End If
                        End If

                        If System.Text.Encoding.Default.GetByteCount(cRowTitle) > 84 Then
                            cRowTitle = TextCut(cRowTitle, 81)
                            cRowTitle &= "... "
                            Exit For
                        End If
                    End If
                End If
            Next

            Return cRowTitle
        End If

        Return Wj1Title(oWj1Row)
    End Function

    ''' <summary>
    ''' Turns a field name and its sx_cd value into an SQL column definition. sx_cd is a length for
    ''' WJ1_C fields and a number of decimal places for WJ1_I fields. Examples: ("WJ1_C05", 20)
    ''' gives "WJ1_C05 nVarChar(20)", ("WJ1_I02", 0) gives "WJ1_I02 Integer" and ("WJ1_I02", 2)
    ''' gives "WJ1_I02 Numeric(18,2)". Any other prefix, not only WJ1_T, gives DateTime.
    ''' </summary>
    Shared Function Wj1FNameType(ByVal cSxzd As String, ByVal nSxcd As Integer) As String
        Dim cFNameType As String = ""
        Dim cSxtype As String

        If cSxzd.StartsWith("WJ1_C", StringComparison.CurrentCultureIgnoreCase) Then
            cSxtype = " nVarChar(" & nSxcd.ToString & ")"
        ElseIf cSxzd.StartsWith("WJ1_I", StringComparison.CurrentCultureIgnoreCase) Then
            If nSxcd <= 0 Then
                cSxtype = " Integer"
            Else
                cSxtype = " Numeric(18," & nSxcd.ToString & ")"
            End If
        Else
            cSxtype = " DateTime"
        End If

        cFNameType = cSxzd & cSxtype
        Return cFNameType
    End Function

    ''' <summary>
    ''' Builds an in-memory definition table with five Wj1b columns: sx_mc, sx_zd, sx_cd, sx_kd and
    ''' sx_sx. It has no sx_yh, sx_tp, sx_bz, bmc or uniquekey.
    ''' </summary>
    Shared Function z_CreaWj1bTable() As DataTable
        Dim oTable As New DataTable
        Dim oColumn As DataColumn

        oColumn = New DataColumn("sx_mc", GetType(String))
        oTable.Columns.Add(oColumn)
        oColumn = New DataColumn("sx_zd", GetType(String))
        oTable.Columns.Add(oColumn)
        oColumn = New DataColumn("sx_cd", GetType(Integer))
        oTable.Columns.Add(oColumn)
        oColumn = New DataColumn("sx_kd", GetType(Integer))
        oTable.Columns.Add(oColumn)
        oColumn = New DataColumn("sx_sx", GetType(Double))
        oTable.Columns.Add(oColumn)

        Return oTable

    End Function

    ''' <summary>
    ''' Builds one definition row per first-dimension index of the array. Column 0 holds sx_mc,
    ''' column 1 holds sx_zd and column 2 holds the length text, which Val parses (non-numeric text
    ''' gives 0, "12abc" gives 12). sx_sx is set to i + 1 so the sorted view keeps the array order.
    ''' </summary>
    Shared Function z_CreaWj1bView(ByVal aSxZdmc As String(,)) As DataView
        Dim oWj1bTable As DataTable
        Dim oDataRow As DataRow

        oWj1bTable = z_CreaWj1bTable()
        For i As Integer = 0 To aSxZdmc.GetLength(0) - 1
            oDataRow = oWj1bTable.NewRow
            oDataRow.Item("sx_mc") = aSxZdmc(i, 0)
            oDataRow.Item("sx_zd") = aSxZdmc(i, 1)
            oDataRow.Item("sx_cd") = Val(aSxZdmc(i, 2))
            ' sx_kd follows from the length: up to 4 gives 36, up to 40 gives length*7+10, and
            ' anything larger gives 300. Examples: 4 gives 36, 5 gives 45, 40 gives 290 and 41
            ' gives 300.
            If oDataRow.Item("sx_cd") <= 4 Then
                oDataRow.Item("sx_kd") = 36
            ElseIf oDataRow.Item("sx_cd") <= 40 Then
                oDataRow.Item("sx_kd") = oDataRow.Item("sx_cd") * 7 + 10
            Else
                oDataRow.Item("sx_kd") = 300
            End If
            oDataRow.Item("sx_sx") = i + 1
            oWj1bTable.Rows.Add(oDataRow)
        Next

        ' Has no filter, sorts by sx_sx and shows current rows, so the view lists the entries in
        ' array order.
        Dim oDataView As New DataView(oWj1bTable, "", "sx_sx", DataViewRowState.CurrentRows)
        Return oDataView
    End Function

    ''' <summary>
    ''' Builds the in-memory form of the columns in Wj1c_CreateStr, using lower-case names, with
    ''' uniquekey as primary key.
    ''' </summary>
    Shared Function Wj1cTable() As DataTable
        Dim oWj1cTable As New DataTable
        Dim oColumn As DataColumn

        oColumn = New DataColumn("rqsj_1c", GetType(String))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("wjmc_1c", GetType(String))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("wjcc_1c", GetType(Integer))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("xgrq_1c", GetType(DateTime))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("wbnr_1c", GetType(String))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("wbnr_sy", GetType(String))
        oWj1cTable.Columns.Add(oColumn)
        oColumn = New DataColumn("uniquekey", GetType(String))
        oWj1cTable.Columns.Add(oColumn)

        oWj1cTable.PrimaryKey = New DataColumn() {oWj1cTable.Columns("uniquekey")}
        Return oWj1cTable
    End Function

    ''' <summary>
    ''' Each call builds a new Wj1c table and returns a detached row created from it. The row
    ''' belongs to that table, which the caller reaches through the row's Table property.
    ''' </summary>
    Shared Function Wj1cNewRow() As DataRow

        Dim oWj1cTable As DataTable = Wj1cTable()
        Return oWj1cTable.NewRow
    End Function

    ''' <summary>
    ''' Returns seven operator labels in one fixed order. An nFlag of 0 gives long labels and any
    ''' other value gives short ones. Index 6 is the range option, shown as &lt;=...=&lt; in the
    ''' long form. Items 2 use a full-width equals sign, unlike JsgxArr2.
    ''' </summary>
    Shared Function JsgxArr1(ByVal nFlag As Integer) As String()
        ' An upper bound of 6 gives seven elements, indices 0 to 6.
        Dim cJsgxArr(6) As String
        If nFlag = 0 Then
            cJsgxArr(0) = "大于等于 （>=）"
            cJsgxArr(1) = "小于等于 （<=）"
            cJsgxArr(2) = "等于     （＝）"
            cJsgxArr(3) = "不等     （<>）"
            cJsgxArr(4) = "大于     （> ）"
            cJsgxArr(5) = "小于     （< ）"
            cJsgxArr(6) = "之间（<=...=<）"
        Else
            cJsgxArr(0) = " >="
            cJsgxArr(1) = " <="
            cJsgxArr(2) = " ＝"
            cJsgxArr(3) = " <>"
            cJsgxArr(4) = " >"
            cJsgxArr(5) = " <"
            cJsgxArr(6) = "之间"
        End If

        Return cJsgxArr
    End Function

    ''' <summary>
    ''' Holds ASCII operators in the same index order as JsgxArr1, so an index picked from a
    ''' JsgxArr1 list maps to the operator at the same position here. Index 6 is the range marker.
    ''' </summary>
    Shared Function JsgxArr2() As String()

        Dim cJsgxArr(6) As String
        cJsgxArr(0) = ">="
        cJsgxArr(1) = "<="
        cJsgxArr(2) = "="
        cJsgxArr(3) = "<>"
        cJsgxArr(4) = ">"
        cJsgxArr(5) = "<"
        cJsgxArr(6) = "～"
        Return cJsgxArr
    End Function

    ''' <summary>
    ''' Builds CREATE TABLE Wj1_&lt;cBmc&gt; with the fixed columns, then one definition per row of
    ''' oWj1bfiltTb from Wj1FNameType, with rqsj as primary key. The dynamic columns get no NOT NULL
    ''' or DEFAULT clause. The fixed list includes bmc_p, which Wj1BaseTable does not create in
    ''' memory. Example: cBmc "101" and one row (WJ1_C01, 20) give "... filenames nText NOT NULL
    ''' DEFAULT '', WJ1_C01 nVarChar(20), PRIMARY KEY (rqsj))".
    ''' </summary>
    Shared Function Wj1CreateStr(ByVal oWj1bfiltTb As DataTable, ByVal cBmc As String) As String
        Dim cSqlText As String = ""
        Dim cSxType As String = ""
        Dim cTableName As String
        Dim cSxzd As String
        Dim cSxcd As String
        Dim oWj1b As DataRow

        For Each oWj1b In oWj1bfiltTb.Rows
            cSxzd = oWj1b("sx_zd").Trim
            ' sx_cd is read into a String and passed to the Integer parameter of Wj1FNameType,
            ' which relies on Option Strict Off conversions.
            cSxcd = oWj1b("sx_cd")
            cSxType = DataBase.Wj1FNameType(cSxzd, cSxcd)
            ' The ", " prefix lets each definition append directly after the filenames column in
            ' the fixed list.
            cSxType = ", " & cSxType
            cSqlText = cSqlText & cSxType
        Next

        cTableName = "Wj1_" & cBmc
        cSqlText = "CREATE TABLE " & cTableName & " (bmc nVarChar(3) NOT NULL DEFAULT '', bmc_p nVarChar(3) NOT NULL DEFAULT '', wjfl nVarChar(62) NOT NULL DEFAULT '', rqsj nVarChar(18) NOT NULL DEFAULT '', rqsj_p nVarChar(18) NOT NULL DEFAULT '', wjml bit NOT NULL DEFAULT 0, wjxz bit NOT NULL DEFAULT 0, ljrj Int NOT NULL DEFAULT 0, wjdj Int NOT NULL DEFAULT 0, rowfcolor Int NOT NULL DEFAULT 0, wj1mtime DateTime NOT NULL DEFAULT '', wjzy nText NOT NULL DEFAULT '', filenames nText NOT NULL DEFAULT ''" & cSqlText & ", PRIMARY KEY (rqsj))"
        Return cSqlText
    End Function

    ''' <summary>
    ''' Builds CREATE TABLE Wj1_&lt;cBmc&gt;c with the same seven columns as Wj1cTable, written in
    ''' upper case, and UNIQUEKEY as primary key.
    ''' </summary>
    Shared Function Wj1c_CreateStr(ByVal cBmc As String) As String
        Dim cSqlText As String = ""
        Dim cTableName As String = "Wj1_" & cBmc & "c"

        cSqlText = "CREATE TABLE " & cTableName & " (RQSJ_1C nVarChar(18) NOT NULL DEFAULT '', XGRQ_1C DateTime NOT NULL DEFAULT '', WBNR_1C nText NOT NULL DEFAULT '', WJCC_1C Int NOT NULL DEFAULT 0, UNIQUEKEY nVarChar(18) NOT NULL DEFAULT '', WJMC_1C nVarChar(129) NOT NULL DEFAULT '', WBNR_SY nVarChar(99) NOT NULL DEFAULT '', PRIMARY KEY (UNIQUEKEY))"
        Return cSqlText
    End Function


    ''' <summary>
    ''' Maps a table name, compared case-insensitively, to its fixed CREATE TABLE text, and returns
    ''' "" for any name it does not know. The per-bmc tables are built by Wj1CreateStr and
    ''' Wj1c_CreateStr instead.
    ''' </summary>
    Shared Function GetCreaTbStr(ByVal cTbName As String) As String
        If cTbName.ToUpper = "XxkModiLog".ToUpper Then
            Return XxkModiLog_CreateStr()
        ElseIf cTbName.ToUpper = "AccessLog".ToUpper Then
            Return AccessLog_CreateStr()
        ElseIf cTbName.ToUpper = "WJ1B" Then
            Return Wj1b_CreateStr()
        ElseIf cTbName.ToUpper = "WJ1D" Then
            Return Wj1d_CreateStr()
        ElseIf cTbName.ToUpper = "WJ2" Then
            Return Wj2_CreateStr()
        ElseIf cTbName.ToUpper = "WJ5" Then
            Return Wj5_CreateStr()
        ElseIf cTbName.ToUpper = "WJ6" Then
            Return Wj6_CreateStr()
        ElseIf cTbName.ToUpper = "YhzFwqx".ToUpper Then
            Return YhzFwqx_CreateStr()
        ElseIf cTbName.ToUpper = "YhzCode".ToUpper Then
            Return YhzCode_CreateStr()
        ElseIf cTbName.ToUpper = "YhCode".ToUpper Then
            Return YhCode_CreateStr()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Has the same layout as AccessLog plus a RowNumber_i column.
    ''' </summary>
    Private Shared Function XxkModiLog_CreateStr() As String
        Return "CREATE TABLE XxkModiLog (YhName_c nVarChar(40) NOT NULL DEFAULT '', Detail_i Int NOT NULL DEFAULT 0, CommStr_m nText NOT NULL DEFAULT '', Content_m nText NOT NULL DEFAULT '', CreaTime_t DateTime NOT NULL DEFAULT '', RowNumber_i Int NOT NULL DEFAULT 0, UniqueKey nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (UniqueKey))"
    End Function

    Private Shared Function AccessLog_CreateStr() As String
        Return "CREATE TABLE AccessLog (YhName_c nVarChar(40) NOT NULL DEFAULT '', Detail_i Int NOT NULL DEFAULT 0, CommStr_m nText NOT NULL DEFAULT '', Content_m nText NOT NULL DEFAULT '', CreaTime_t DateTime NOT NULL DEFAULT '', UniqueKey nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (UniqueKey))"
    End Function

    ''' <summary>
    ''' Defines the stored form of the definitions read by Wj1Table_new, Wj1FieldList and the
    ''' view-based Wj1Title. sx_zd is nVarChar(8), which fits eight-character names such as
    ''' WJ1_Tsta.
    ''' </summary>
    Private Shared Function Wj1b_CreateStr() As String
        Return "CREATE TABLE Wj1b (sx_mc nVarChar(40) NOT NULL DEFAULT '', sx_cd Int NOT NULL DEFAULT 0, sx_zd nVarChar(8) NOT NULL DEFAULT '', sx_sx Numeric(18,1) NOT NULL DEFAULT 0, sx_kd Int NOT NULL DEFAULT 0, sx_bz nText NOT NULL DEFAULT '', sx_yh Bit NOT NULL DEFAULT 0, UNIQUEKEY nVarChar(18) NOT NULL DEFAULT '', bmc nVarChar(3) NOT NULL DEFAULT '', sx_tp Int NOT NULL DEFAULT 0, PRIMARY KEY (UNIQUEKEY))"
    End Function

    Private Shared Function Wj1d_CreateStr() As String
        Return "CREATE TABLE Wj1d (bmc nVarChar(3) NOT NULL DEFAULT '', ybbh Int NOT NULL DEFAULT 0, ybmc nVarChar(40) NOT NULL DEFAULT '', ybgs nText NOT NULL DEFAULT '', uniquekey nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (uniquekey))"
    End Function

    Private Shared Function Wj2_CreateStr() As String
        Return "CREATE TABLE Wj2 (wjfl nVarChar(18) NOT NULL DEFAULT '', flsm nVarChar(46) NOT NULL DEFAULT '', bkey nVarChar(18) NOT NULL DEFAULT '', flsx nVarChar(18) NOT NULL DEFAULT '', bmc nVarChar(3) NOT NULL DEFAULT '', PRIMARY KEY (bkey))"
    End Function

    Private Shared Function Wj5_CreateStr() As String
        Return "CREATE TABLE Wj5 (BMC nVarChar(3) NOT NULL DEFAULT '', BMC_C nVarChar(3) NOT NULL DEFAULT '', BXM nVarChar(36) NOT NULL DEFAULT '', BZX Int NOT NULL DEFAULT 0, BKEY nVarChar(18) NOT NULL DEFAULT '', BZGD Int NOT NULL DEFAULT 0, CKPL Int NOT NULL DEFAULT 0, XMSX Numeric(18,1) NOT NULL DEFAULT 0, BPXZD nVarChar(14) NOT NULL DEFAULT '', BYLMS Int NOT NULL DEFAULT 0, PRIMARY KEY (BKEY))"
    End Function

    Private Shared Function Wj6_CreateStr() As String
        Return "CREATE TABLE Wj6 (ZM nVarChar(60) NOT NULL DEFAULT '', BH Int NOT NULL DEFAULT 0, XMMC nVarChar(14) NOT NULL DEFAULT '', WJFL nVarChar(14) NOT NULL DEFAULT '', SynchroBack Int NOT NULL DEFAULT 0, AcceClearTime DateTime NOT NULL DEFAULT '', AcceKeepDays Int NOT NULL DEFAULT 0, ModiClearTime DateTime NOT NULL DEFAULT '', ModiKeepDays Int NOT NULL DEFAULT 0, Purpose Int NOT NULL DEFAULT 0, PRIMARY KEY (BH))"
    End Function

    Private Shared Function YhCode_CreateStr() As String
        Return "CREATE TABLE YhCode (YhName nVarChar(24) NOT NULL DEFAULT '', AccessMm nVarChar(37) NOT NULL DEFAULT '', GroupId nVarChar(18) NOT NULL DEFAULT '', IsForbid_i Int NOT NULL DEFAULT 0, yhcan_i Int NOT NULL DEFAULT 0, MmNote nText NOT NULL DEFAULT '', uniquekey nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (uniquekey))"
    End Function

    Private Shared Function YhzCode_CreateStr() As String
        Return "CREATE TABLE YhzCode (GroupName nVarChar(36) NOT NULL DEFAULT '', GroupNote nText NOT NULL DEFAULT '', GroupId nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (GroupId))"
    End Function

    Private Shared Function YhzFwqx_CreateStr() As String
        Return "CREATE TABLE YhzFwqx (bmc nVarChar(3) NOT NULL DEFAULT '', GroupId nVarChar(18) NOT NULL DEFAULT '', XmQx_i Int NOT NULL DEFAULT 0, WjdjAllow_i Int NOT NULL DEFAULT 0, Yhfw_i Int NOT NULL DEFAULT 0, Yhfw_m nText NOT NULL DEFAULT '', Zdfw_i Int NOT NULL DEFAULT 0, Zdfw_m nText NOT NULL DEFAULT '', Fjgl_i Int default 0 NOT NULL, Flfw_i Int NOT NULL DEFAULT 0, Flfw_m nText NOT NULL DEFAULT '', Wjnr_i Int default 0 NOT NULL, uniquekey nVarChar(18) NOT NULL DEFAULT '', PRIMARY KEY (uniquekey))"
    End Function

    '----------------------------------------------------
    Public Structure Wj1
        ''' <summary>
        ''' A Structure must declare at least one instance member, and constants do not count. This
        ''' private field satisfies that rule here and in each structure below.
        ''' </summary>
        Private note As String
        ''' <summary>
        ''' Mirrors Wj1BaseTable's column names plus bmc_p, TxStart and TxEnd. TxStart and TxEnd
        ''' begin with WJ1_T, so Wj1Table_new types them as DateTime and Wj1FNameType writes
        ''' DateTime for them.
        ''' </summary>
        Public Const bmc As String = "bmc"
        Public Const wjfl As String = "wjfl"
        Public Const rqsj As String = "rqsj"
        Public Const rqsj_p As String = "rqsj_p"
        Public Const wjdj As String = "wjdj"
        Public Const rowfcolor As String = "rowfcolor"
        Public Const ljrj As String = "ljrj"
        Public Const wjml As String = "wjml"
        Public Const wjxz As String = "wjxz"
        Public Const wjzy As String = "wjzy"
        Public Const filenames As String = "filenames"
        Public Const wj1mtime As String = "wj1mtime"
        Public Const TxStart As String = "WJ1_Tsta"
        Public Const TxEnd As String = "WJ1_Tend"
        Public Const bmc_p As String = "bmc_p"
    End Structure

    Public Structure Wj1_Auto
        Private note As String
        ''' <summary>
        ''' Each value's prefix fixes its column type through the prefix rules above. SoftZchm and
        ''' SoftZchTime use the Wj1_ casing, which still matches because every prefix test is
        ''' case-insensitive.
        ''' </summary>
        Public Const yhmc As String = "WJ1_C99"
        Public Const wjcc As String = "WJ1_I01"
        Public Const zdbh As String = "WJ1_I99"
        Public Const scrq As String = "WJ1_T01"
        Public Const xgrq As String = "WJ1_T02"
        Public Const addtime As String = "WJ1_Tad"
        Public Const SoftZchm As String = "Wj1_Czcm"
        Public Const SoftZchTime As String = "Wj1_Tzc"
    End Structure
    Public Structure Wj1_001
        Private note As String
        Public Const WJ1_Cbxm As String = "WJ1_Cbxm"
    End Structure
    Public Structure Lh_RegiInfo
        Private note As String
        ''' <summary>
        ''' Every name here starts with WJ1_C except WJ1_IFor, so these become String columns, and
        ''' WJ1_IFor a numeric one, through the prefix rules.
        ''' </summary>
        Public Const cRegiMc_0 As String = "WJ1_CReg"
        Public Const cMima_1 As String = "WJ1_CMim"
        Public Const cStat_2 As String = "WJ1_CSta"
        Public Const cCity_3 As String = "WJ1_CCit"
        Public Const cMyName_4 As String = "WJ1_CMyn"
        Public Const cEmail_5 As String = "WJ1_CEma"
        Public Const cProf_6 As String = "WJ1_CPro"
        Public Const cNj_7 As String = "WJ1_CNj"
        Public Const cKm_8 As String = "WJ1_CKm"
        Public Const cPhone_9 As String = "WJ1_CPho"
        Public Const WJ1_CGro As String = "WJ1_CGro"
        Public Const WJ1_IFor As String = "WJ1_IFor"
        Public Const WJ1_COut As String = "WJ1_COut"
    End Structure

    Public Structure Lh_RegiInf2
        Private note As String
        Public Const WJ1_CEma As String = "WJ1_CEma"
        Public Const WJ1_Csbm As String = "WJ1_Csbm"
        Public Const WJ1_Czcm As String = "WJ1_Czcm"
        Public Const WJ1_Tzc As String = "WJ1_Tzc"
    End Structure

    Public Structure SearRecno
        Private note As String
        Public Const UniqueKey As String = "UniqueKey"
        Public Const xxkbh As String = "xxkbh"
        Public Const bmc As String = "bmc"
        Public Const wjfl As String = "wjfl"
        Public Const jstjms As String = "jstjms"
        Public Const CreaDate As String = "CreaDate"
        Public Const sortzd As String = "sortzd"
        Public Const jsfwms As String = "jsfwms"
        Public Const bmc_c As String = "bmc_c"
        Public Const Unique_c As String = "Unique_c"

    End Structure


    Public Structure SCondi
        Private note As String
        Public Const bh As String = "bh"
        Public Const jstj As String = "jstj"
        Public Const jszd As String = "jszd"
        Public Const jsgx As String = "jsgx"
        Public Const jsnr1 As String = "jsnr1"
        Public Const jsnr2 As String = "jsnr2"
        Public Const PareKey As String = "PareKey"
        Public Const UniqueKey As String = "UniqueKey"

    End Structure

    Public Structure Wj1b
        Private note As String
        Public Const bmc As String = "bmc"
        ''' <summary>
        ''' Matches the columns of Wj1b_CreateStr. uniquekey differs in case from the SQL UNIQUEKEY,
        ''' and DataTable column lookups by name ignore case when the name is unambiguous.
        ''' </summary>
        Public Const sx_zd As String = "sx_zd"
        Public Const sx_mc As String = "sx_mc"
        Public Const sx_cd As String = "sx_cd"
        Public Const sx_sx As String = "sx_sx"
        Public Const sx_kd As String = "sx_kd"
        Public Const sx_bz As String = "sx_bz"
        Public Const sx_yh As String = "sx_yh"
        Public Const sx_tp As String = "sx_tp"
        Public Const uniquekey As String = "uniquekey"
    End Structure

    Public Structure Wj1c
        Private note As String
        Public Const rqsj_1c As String = "rqsj_1c"
        Public Const wjmc_1c As String = "wjmc_1c"
        Public Const wjcc_1c As String = "wjcc_1c"
        Public Const xgrq_1c As String = "xgrq_1c"
        Public Const wbnr_1c As String = "wbnr_1c"
        Public Const wbnr_sy As String = "wbnr_sy"
        Public Const uniquekey As String = "uniquekey"
    End Structure

    Public Structure Wj1d
        Private note As String
        ''' <summary>
        ''' Matches the columns of Wj1d_CreateStr.
        ''' </summary>
        Public Const bmc As String = "bmc"
        Public Const ybmc As String = "ybmc"
        Public Const ybbh As String = "ybbh"
        Public Const ybgs As String = "ybgs"
        Public Const uniquekey As String = "uniquekey"
    End Structure

    Public Structure Wj2
        Private note As String
        Public Const bmc As String = "bmc"
        Public Const wjfl As String = "wjfl"
        Public Const flsm As String = "flsm"
        Public Const flsx As String = "flsx"
        Public Const bkey As String = "bkey"
    End Structure

    Public Structure Wj5
        Private note As String
        Public Const bmc As String = "bmc"
        Public Const bmc_c As String = "bmc_c"
        Public Const bxm As String = "bxm"
        Public Const xmsx As String = "xmsx"
        Public Const bkey As String = "bkey"
        Public Const bpxzd As String = "bpxzd"
        Public Const ckpl As String = "ckpl"
        Public Const bzgd As String = "bzgd"
        Public Const bylms As String = "bylms"
        Public Const bzx As String = "bzx"
    End Structure

    Public Structure Wj6
        Private note As String
        Public Const bh As String = "bh"
        Public Const zm As String = "zm"
        Public Const xmmc As String = "xmmc"
        Public Const wjfl As String = "wjfl"
        Public Const purpose As String = "purpose"
        ''' <summary>
        ''' Names starting with Tmp_ are skipped by every comparison and SQL builder in this class.
        ''' </summary>
        Public Const Tmp_nXxkQx As String = "Tmp_nXxkQx"
        Public Const Tmp_nYhcan As String = "Tmp_nYhcan"
        Public Const Tmp_nXxkIsFull As String = "Tmp_nXxkIsFull"
        Public Const Tmp_cOutputQx As String = "Tmp_cOutputQx"
        Public Const SynchroBack As String = "SynchroBack"
        Public Const AcceClearTime As String = "AcceClearTime"
        Public Const AcceKeepDays As String = "AcceKeepDays"
        Public Const ModiClearTime As String = "ModiClearTime"
        Public Const ModiKeepDays As String = "ModiKeepDays"
    End Structure

    Public Structure YhCode
        Private note As String

        ''' <summary>
        ''' The value is lower-case "yhname" while the SQL column is YhName. It still finds the
        ''' column through DataTable's case-insensitive name lookup.
        ''' </summary>
        Public Const YhName As String = "yhname"
        Public Const AccessMm As String = "AccessMm"
        Public Const UniqueKey As String = "UniqueKey"
        Public Const MmNote As String = "MmNote"
        Public Const GroupId As String = "GroupId"
        Public Const yhcan_i As String = "yhcan_i"
        Public Const IsForbid_i As String = "IsForbid_i"
    End Structure

    Public Structure YhzCode
        Private note As String

        Public Const GroupName As String = "GroupName"
        Public Const GroupId As String = "GroupId"
        Public Const GroupNote As String = "GroupNote"
    End Structure

    Public Structure YhzFwqx
        Private note As String

        Public Const Bmc As String = "Bmc"
        Public Const GroupId As String = "GroupId"
        Public Const UniqueKey As String = "UniqueKey"
        Public Const WjdjAllow_i As String = "WjdjAllow_i"
        Public Const XmQx_i As String = "XmQx_i"
        Public Const Yhfw_i As String = "Yhfw_i"
        Public Const Yhfw_m As String = "Yhfw_m"
        Public Const Zdfw_i As String = "Zdfw_i"
        Public Const Zdfw_m As String = "Zdfw_m"
        Public Const Fjgl_i As String = "Fjgl_i"
        Public Const Flfw_i As String = "Flfw_i"
        Public Const Flfw_m As String = "Flfw_m"
        Public Const Wjnr_i As String = "Wjnr_i"
    End Structure

    Public Structure Bmc
        Private note As String
        ''' <summary>
        ''' Three-character codes, sized for the nVarChar(3) bmc columns in the CREATE TABLE
        ''' statements above.
        ''' </summary>
        Public Const AllXm As String = "001"
        Public Const ExamInfo As String = "403"
        Public Const ChiBmc_mod As String = "900"
        Public Const ChiBmc903 As String = "903"
        Public Const Operalog As String = "997"
        Public Const Bookmark As String = "998"
    End Structure

    Public Structure OpenFj
        Private note As String
        Public Const xxkbh As String = "xxkbh"
        Public Const bmc As String = "bmc"
        Public Const rqsj As String = "rqsj"
        Public Const wjmc As String = "wjmc"
        Public Const wjcc As String = "wjcc"
        Public Const xgrq As String = "xgrq"
        Public Const uniquekey As String = "uniquekey"
        Public Const rectime As String = "rectime"

    End Structure
    Public Structure Wjtransfer
        Private note As String
        Public Const bh As String = "bh"
        Public Const bmc As String = "bmc"
        Public Const rqsj As String = "rqsj"
        Public Const wjname As String = "wjname"
        Public Const datein As String = "datein"
        Public Const wjContent As String = "wjContent"

    End Structure

    Public Structure Wj8
        Private note As String
        Public Const xxkmc As String = "xxkmc"
        Public Const xxklj As String = "xxklj"
        Public Const YhName As String = "yhname"
        Public Const AccessMm As String = "AccessMm"
        Public Const xxksx As String = "xxksx"
        Public Const xxkbh As String = "xxkbh"
        Public Const UniqueKey As String = "UniqueKey"
        Public Const bfrq As String = "bfrq"
        Public Const bfklj As String = "bfklj"
        Public Const zdbf As String = "zdbf"
        Public Const ConnState_n As String = "ConnState_n"
        Public Const bfkId As String = "bfkId"
        Public Const DaType_n As String = "DaType_n"
        ''' <summary>
        ''' These Tmp_ names are skipped by the comparison and SQL-building helpers above, so their
        ''' values stay in memory only.
        ''' </summary>
        Public Const Tmp_nConn As String = "Tmp_nConn"
        Public Const Tmp_cXxkRelaPath As String = "Tmp_cXxkRelaPath"
        Public Const Tmp_nXxkFull As String = "Tmp_nXxkFull"
        Public Const Tmp_nAcceKeepDays As String = "Tmp_nAcceKeepDays"
        Public Const PageRecNu_n As String = "PageRecNu_n"
        Public Const DaServer As String = "DaServer"
        Public Const Sjkname As String = "Sjkname"
        Public Const SqlLogName As String = "SqlLogName"
        Public Const SqlLogMm As String = "SqlLogMm"
    End Structure

    Public Structure WJTSXX
        Private note As String
        Public Const TSBH As String = "TSBH"
        Public Const TSXX As String = "TSXX"
        Public Const TSCHK1 As String = "TSCHK1"
        Public Const TSCHK2 As String = "TSCHK2"
        Public Const TSCHK2OK As String = "TSCHK2OK"
    End Structure
End Class
