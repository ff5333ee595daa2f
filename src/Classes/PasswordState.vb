Namespace PasswordState

    Public Module Common

        ' Runs the SQL with the values as its parameters @p0, @p1, ... and returns what it selects.
        Public Function Query(sql As String, ParamArray values() As Object) As DataTable
            ' The values bind by position to @p0, @p1 and so on, so the SQL must use those names
            ' in the order given; a statement that selects nothing returns an empty table.
            Dim command As New NpgsqlCommand(sql, New NpgsqlConnection(ConfigurationManager.ConnectionStrings("PasswordState").ConnectionString))
            For i = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, values(i))
            Next
            Dim table As New DataTable
            Using adapter As New NpgsqlDataAdapter(command)
                ' Fill opens the closed connection for this call and closes it again afterwards,
                ' as DbDataAdapter does.
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Public Function CurrentUserName() As String
            ' Gives Nothing when the session holds no UserName, and QuerySessionStatus takes that
            ' to mean signed out.
            Return HttpContext.Current.Session("UserName")
        End Function

        ' Sends a browser that holds no signed-in session to the sign-in page, which returns to path.
        Public Sub QuerySessionStatus(path As String)
            If CurrentUserName() Is Nothing Then
                ' Redirect with True ends the response, so the rest of the page's code does not
                ' run for a signed-out browser; the path is URL-encoded so it survives as one
                ' ReturnUrl value.
                HttpContext.Current.Response.Redirect("/signin.ashx?ReturnUrl=" & HttpUtility.UrlEncode(path), True)
            End If
        End Sub

        Public Function ReturnCSSStyling() As String
            Return "<style type=""text/css"">.BaseColor { background-color: #1ba1e2; color: #ffffff; }</style>"
        End Function

        ' Writes the datatable as a CSV download to strWriter: a header row of column names, then a line for
        ' each row, leaving out excludedColumns; endResponse ends the response after the last row.
        Public Sub CreateCSVfile(usePaths As Boolean, dt As DataTable, exportResult As String, ds As Object, fileName As String,
                                 columnList1 As String, columnList2 As String, columnList3 As String, columnList4 As String,
                                 columnTitlesList1 As String, columnTitlesList2 As String, columnTitlesList3 As String, columnTitlesList4 As String,
                                 strWriter As IO.TextWriter, endResponse As Boolean, excludedColumns As String())
            Dim response = HttpContext.Current.Response
            response.Clear()
            response.ContentType = "text/csv"
            ' In VB, Nothing <> "" is False, so both Nothing and "" fall back to the table name;
            ' spaces are removed, so "Bad Passwords" becomes "BadPasswords.csv".
            response.AddHeader("Content-Disposition", "attachment; filename=" & If(fileName <> "", fileName, dt.TableName).Replace(" ", "") & ".csv")
            ' excludedColumns must not be Nothing, and the kept columns stay in the table's order;
            ' the header and each row use this same list, so every line has the same number of
            ' fields.
            Dim columns = dt.Columns.Cast(Of DataColumn).Where(Function(column) Not excludedColumns.Contains(column.ColumnName)).ToList()
            strWriter.Write(String.Join(",", columns.Select(Function(column) CSVField(column.ColumnName))) & vbCrLf)
            For Each row As DataRow In dt.Rows
                ' ToString turns a DBNull cell into an empty field.
                strWriter.Write(String.Join(",", columns.Select(Function(column) CSVField(row(column).ToString()))) & vbCrLf)
            Next
            ' Ending the response here stops the page from writing its HTML after the CSV.
            If endResponse Then response.End()
        End Sub

        Private Function CSVField(value As String) As String
            ' A field is quoted only when it holds a comma, a quote or a line break, and inner
            ' quotes are doubled: with "q", x becomes "with ""q"", x".
            If value.IndexOfAny({","c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return value
            Return """" & value.Replace("""", """""") & """"
        End Function

    End Module

    Public Class GridSetting

        ' Applies the user's saved page size for this grid and screen resolution; 0 means no paging.
        Public Shared Sub LoadGridSettings(gridName As String, screenResolution As String, grid As RadGrid)
            ' Settings are kept for each user, grid and screen resolution, so the same user at
            ' another resolution gets a different saved size.
            Dim table = Query("SELECT pagesize FROM gridsettings WHERE username = @p0 AND gridname = @p1 AND screenresolution = @p2",
                              CurrentUserName(), gridName, screenResolution)
            ' Without a saved row, the grid keeps the paging it was declared with.
            If table.Rows.Count = 0 Then Exit Sub
            ' A saved 0 turns paging off and shows every row; a saved 20 turns paging on with 20
            ' rows a page.
            grid.AllowPaging = table.Rows(0)("pagesize") <> 0
            If grid.AllowPaging Then grid.PageSize = table.Rows(0)("pagesize")
        End Sub

        Public Shared Sub SaveGridSettings(gridName As String, screenResolution As String, grid As RadGrid, pageSize As Integer)
            ' This is an upsert that depends on a unique key over (username, gridname,
            ' screenresolution): a second save for the same three values replaces pagesize instead
            ' of adding a row.
            Query("INSERT INTO gridsettings (username, gridname, screenresolution, pagesize) VALUES (@p0, @p1, @p2, @p3) " &
                  "ON CONFLICT (username, gridname, screenresolution) DO UPDATE SET pagesize = excluded.pagesize",
                  CurrentUserName(), gridName, screenResolution, pageSize)
        End Sub

    End Class

    Public Class SecurityAdmin

        Public Shared Function QueryIfSecurityAdminRole(roleName As String) As Boolean
            ' True only when a row exists for both the signed-in user and this role; without a
            ' session the user name is null, which matches no row.
            Return Query("SELECT 1 FROM securityadminroles WHERE username = @p0 AND rolename = @p1", CurrentUserName(), roleName).Rows.Count > 0
        End Function

    End Class

End Namespace
